/*
 * Writes switchinputtxt.html, a self-contained page whose script draws eight clickable value
 * buttons and eight index labels on canvases inside a jQuery UI dialog. CreateSwitchInputTxt
 * writes the page line by line, but only into a directory that already exists. The page script
 * reads its settings object from the parent window's jQuery data on #divSwitchInputTxt.
 * initSwitchInputTxt builds the buttons on its first call and afterwards only refreshes them, and
 * setSizeSwitchInputTxt scales them to the dialog size. Pressing a value button passes its index
 * 0–7 to the settings object's setPV and closes the dialog.
 */
using System;
using System.IO;
using System.Windows.Forms;
using Microsoft.VisualBasic;

namespace ValvoTra
{
    static partial class ModHTML
    {
        // =======================================================================
        // SwitchInputTxt HTML
        // =======================================================================

        static void CreateSwitchInputTxt(string path)
        {
            // The writer is declared outside the try so the finally block can close it even when a
            // WriteLine throws partway through.
            StreamWriter tmpFile = null;
            string tmpFN = null;

            try
            {
                // A null or nonexistent directory writes nothing and returns silently; the
                // directory is not created here.
                if (path != null && Directory.Exists(path))
                {
                    tmpFN = Path.Combine(path, "switchinputtxt.html");
                    // The append flag is false, so an existing switchinputtxt.html is overwritten
                    // in full on every call, written as UTF-8.
                    tmpFile = new StreamWriter(tmpFN, false, System.Text.Encoding.UTF8);

                    tmpFile.WriteLine("<!DOCTYPE html>");
                    tmpFile.WriteLine("<html>");
                    tmpFile.WriteLine("<head>");
                    tmpFile.WriteLine("      <title>SwitchInput</title>");
                    tmpFile.WriteLine("</head>");
                    tmpFile.WriteLine();
                    // Everything up to the closing script tag is JavaScript; it must stay valid
                    // inside C# string literals, so its double quotes need escaping and single
                    // quotes are used throughout.
                    tmpFile.WriteLine("<script type=\"text/javascript\">");
                    tmpFile.WriteLine();
                    // Both arrays are indexed 0–7 and filled once by initSwitchInputTxt;
                    // setSizeSwitchInputTxt and later init calls reach the existing buttons
                    // through them.
                    tmpFile.WriteLine("    var pvButtonsTxt = new Array();");
                    tmpFile.WriteLine("    var lblButtonsTxt = new Array();");
                    // obj holds the settings object taken from the parent window, and btnPressed
                    // calls setPV on it.
                    tmpFile.WriteLine("    var obj = null;");
                    // minFontSize and ftName are recomputed from obj.font on every init, and
                    // ftFactor is the last scale set by setSizeSwitchInputTxt. Together they build
                    // each value button's font, so a refresh after a resize keeps the scaled size.
                    tmpFile.WriteLine("    var minFontSize = 8;");
                    tmpFile.WriteLine("    var ftName = 'sans-serif';");
                    tmpFile.WriteLine("    var ftFactor = 1;");
                    // This is a string flag rather than a boolean; it switches init from building
                    // the canvases to refreshing them, so reopening the dialog does not append a
                    // second set.
                    tmpFile.WriteLine("    var switchInputTxtInitialized = 'false';");
                    tmpFile.WriteLine();
                    // The button object wraps one canvas. Its flags (enabled, transparent,
                    // mouseDown) are the strings 'true' and 'false' and are compared as strings,
                    // so assigning a real boolean would never match the checks in draw.
                    tmpFile.WriteLine("    var pvTxtButton = function(canvas){");
                    tmpFile.WriteLine("        var canv;");
                    tmpFile.WriteLine("        var that = this;");
                    tmpFile.WriteLine("        this.text = '';");
                    tmpFile.WriteLine("        this.font = '12pt sans-serif';");
                    tmpFile.WriteLine("        this.enabled = 'false'");
                    tmpFile.WriteLine("        this.bg_color = '#000000';");
                    tmpFile.WriteLine("        this.fg_color = '#000000';");
                    tmpFile.WriteLine("        this.transparent = 'false';");
                    tmpFile.WriteLine("        this.effekt = 'none';");
                    tmpFile.WriteLine("        this.anzeige = '';");
                    tmpFile.WriteLine("        this.pvWert = 0;");
                    // mouseDown records whether a press started on this button. A release counts
                    // as a click only while it is 'true', and leaving the canvas resets it.
                    tmpFile.WriteLine("        this.mouseDown = 'false';");
                    tmpFile.WriteLine();
                    tmpFile.WriteLine("        function constr(){");
                    tmpFile.WriteLine("            canv = canvas;");
                    tmpFile.WriteLine("        };constr();");
                    tmpFile.WriteLine();
                    // Each draw redraws the canvas from scratch: clear, optional background,
                    // centred text, then a border that depends on the pressed state.
                    tmpFile.WriteLine("        this.draw = function(){");
                    tmpFile.WriteLine("            var context = canv.getContext('2d');");
                    tmpFile.WriteLine("            var txtOffset = 0;");
                    tmpFile.WriteLine("            var effectOffset = 0;");
                    tmpFile.WriteLine();
                    tmpFile.WriteLine("            context.clearRect(0, 0, canv.width, canv.height);");
                    tmpFile.WriteLine();
                    // Disabled buttons, which is how the index labels are built, skip the
                    // background and border and show only their text on the cleared canvas.
                    tmpFile.WriteLine("            if (this.enabled == 'true'){");
                    // While pressed, the text is shifted 2.5px right and down, so the caption
                    // appears to sink into the button.
                    tmpFile.WriteLine("                if (this.mouseDown == 'true'){");
                    tmpFile.WriteLine("                    txtOffset = 2.5;");
                    tmpFile.WriteLine("                    effectOffset = 5;");
                    tmpFile.WriteLine("                }");
                    tmpFile.WriteLine();
                    // A transparent button leaves the cleared canvas showing through. Otherwise
                    // effekt 'none' fills with bg_color, and any other effekt value is passed with
                    // both colours to drawEffect.
                    tmpFile.WriteLine("                if (this.transparent == 'false'){");
                    tmpFile.WriteLine("                    if (this.effekt == 'none'){");
                    tmpFile.WriteLine("                        context.fillStyle = this.bg_color;");
                    tmpFile.WriteLine("                        context.fillRect(0,0,canv.width,canv.height);");
                    tmpFile.WriteLine("                    }else{");
                    tmpFile.WriteLine("                        drawEffect(context, this.effekt, 0, 0, canv.width, canv.height, this.bg_color, this.fg_color);");
                    tmpFile.WriteLine("                    }");
                    tmpFile.WriteLine("                }");
                    tmpFile.WriteLine("            }");
                    tmpFile.WriteLine();
                    // Text is drawn only for a non-empty anzeige, centred on the canvas midpoint
                    // plus the press offset. For example, a 100×16 canvas pressed puts the text
                    // centre at (52.5, 10.5).
                    tmpFile.WriteLine("            if (this.anzeige != null && this.anzeige.length > 0){");
                    tmpFile.WriteLine("                context.fillStyle = this.fg_color;");
                    tmpFile.WriteLine("                context.textAlign = 'center';");
                    tmpFile.WriteLine("                context.textBaseline = 'middle';");
                    tmpFile.WriteLine("                context.font = this.font;");
                    tmpFile.WriteLine("                context.fillText(this.anzeige, (canv.width / 2) + txtOffset, (canv.height / 2) + txtOffset);");
                    tmpFile.WriteLine("            }");
                    tmpFile.WriteLine();
                    // drawBorder is given 'false' while pressed and 'true' otherwise, so the
                    // border switches appearance between the two states.
                    tmpFile.WriteLine("            if (this.enabled == 'true'){");
                    tmpFile.WriteLine("                if (this.mouseDown == 'true')");
                    tmpFile.WriteLine("                    drawBorder(context, 'false', canvas.width, canvas.height);");
                    tmpFile.WriteLine("                else");
                    tmpFile.WriteLine("                    drawBorder(context, 'true', canvas.width, canvas.height);");
                    tmpFile.WriteLine("            }");
                    tmpFile.WriteLine("        }");
                    tmpFile.WriteLine();
                    // All pointer input funnels through here and uses that rather than this. The
                    // DOM calls the handlers with the canvas as this, so that keeps the button
                    // object reachable.
                    tmpFile.WriteLine("        function mouseEvent(e, type){");
                    tmpFile.WriteLine("            switch(type){");
                    tmpFile.WriteLine("                case 'down':");
                    tmpFile.WriteLine("                    that.mouseDown = 'true';");
                    tmpFile.WriteLine("                    that.draw();");
                    tmpFile.WriteLine("                    break;");
                    // A release fires btnPressed only if the press began on this canvas; a mouseup
                    // after dragging in from elsewhere is ignored.
                    tmpFile.WriteLine("                case 'up':");
                    tmpFile.WriteLine("                    if (that.mouseDown == 'true'){");
                    tmpFile.WriteLine("                        that.mouseDown = 'false';");
                    tmpFile.WriteLine("                        that.btnPressed();");
                    tmpFile.WriteLine("                        that.draw();");
                    tmpFile.WriteLine("                    }");
                    tmpFile.WriteLine("                    break;");
                    // Leaving the canvas while pressed cancels the press without a click, and the
                    // button is redrawn unpressed.
                    tmpFile.WriteLine("                case 'out':");
                    tmpFile.WriteLine("                    if (that.mouseDown == 'true'){");
                    tmpFile.WriteLine("                        that.mouseDown = 'false';");
                    tmpFile.WriteLine("                        that.draw();");
                    tmpFile.WriteLine("                    }");
                    tmpFile.WriteLine("                    break;");
                    // preventDefault on touchstart keeps the browser from also treating the touch
                    // as scrolling or emulated mouse input, which could otherwise trigger a second
                    // press.
                    tmpFile.WriteLine("                case 'touchdown':");
                    tmpFile.WriteLine("                    e.preventDefault();");
                    tmpFile.WriteLine("                    that.mouseDown = 'true';");
                    tmpFile.WriteLine("                    that.draw();");
                    tmpFile.WriteLine("                    break;");
                    tmpFile.WriteLine("                case 'touchup':");
                    tmpFile.WriteLine("                    if (that.mouseDown == 'true'){");
                    tmpFile.WriteLine("                        that.mouseDown = 'false';");
                    tmpFile.WriteLine("                        that.btnPressed();");
                    tmpFile.WriteLine("                        that.draw();");
                    tmpFile.WriteLine("                    }");
                    tmpFile.WriteLine("                    break;");
                    tmpFile.WriteLine("            }");
                    tmpFile.WriteLine("        }");
                    tmpFile.WriteLine();
                    // pvWert is the button's row index 0–7, set in init. It goes to the settings
                    // object's setPV, and then the dialog held in switchInputTxt is closed.
                    tmpFile.WriteLine("        this.btnPressed = function(){");
                    tmpFile.WriteLine("            obj.setPV(this.pvWert);");
                    tmpFile.WriteLine("            switchInputTxt.dialog('close');");
                    tmpFile.WriteLine();
                    tmpFile.WriteLine("            return false;");
                    tmpFile.WriteLine("        }");
                    tmpFile.WriteLine();
                    // A zero or negative size is ignored. Setting canvas width or height clears
                    // the canvas, so the redraw here is required to keep the button visible.
                    tmpFile.WriteLine("        this.resize = function(w, h, ft){");
                    tmpFile.WriteLine("            if (w > 0 && h > 0){");
                    tmpFile.WriteLine("                canv.width = w;");
                    tmpFile.WriteLine("                canv.height = h;");
                    tmpFile.WriteLine("                this.font = ft;");
                    tmpFile.WriteLine("                this.draw();");
                    tmpFile.WriteLine("            }");
                    tmpFile.WriteLine("        }");
                    tmpFile.WriteLine();
                    // These closures are what addMouseEventHandler attaches. Each forwards to the
                    // private mouseEvent with its event type.
                    tmpFile.WriteLine("        this.mousedown = function(e){mouseEvent(e,'down')};");
                    tmpFile.WriteLine("        this.mouseup = function(e){mouseEvent(e,'up')};");
                    tmpFile.WriteLine("        this.mouseout = function(e){mouseEvent(e,'out')};");
                    tmpFile.WriteLine("        this.touchdown = function(e){mouseEvent(e,'touchdown')};");
                    tmpFile.WriteLine("        this.touchup = function(e){mouseEvent(e,'touchup')};");
                    tmpFile.WriteLine();
                    tmpFile.WriteLine("    };");
                    tmpFile.WriteLine();
                    // Mouse handlers are assigned as on-properties, so they replace any earlier
                    // ones, while touch handlers are added as listeners. Only value buttons get
                    // handlers, so the labels cannot be clicked.
                    tmpFile.WriteLine("    pvTxtButton.prototype.addMouseEventHandler = function(canv){");
                    tmpFile.WriteLine("        canv.onmousedown = this.mousedown;");
                    tmpFile.WriteLine("        canv.onmouseup = this.mouseup;");
                    tmpFile.WriteLine("        canv.onmouseout = this.mouseout;");
                    tmpFile.WriteLine("        canv.addEventListener('touchstart', this.touchdown, false);");
                    tmpFile.WriteLine("        canv.addEventListener('touchend', this.touchup, false);");
                    tmpFile.WriteLine("    }");
                    tmpFile.WriteLine();
                    // This must run after the page's divs exist and after the parent has stored
                    // the settings object in the data of #divSwitchInputTxt. The object must
                    // supply font, anzeige, effekt, transparent, bg_colors, fg_colors and setPV.
                    tmpFile.WriteLine("    function initSwitchInputTxt(){");
                    tmpFile.WriteLine("        var lblX = 0;");
                    tmpFile.WriteLine("        var pvX = 0;");
                    tmpFile.WriteLine("        var lblWidth = 12;");
                    tmpFile.WriteLine("        var pvWidth = 100;");
                    tmpFile.WriteLine("        var btnY = 0;");
                    tmpFile.WriteLine("        var btnHeight = 16;");
                    tmpFile.WriteLine("        var space = 4;");
                    tmpFile.WriteLine("        var canvas = null;");
                    tmpFile.WriteLine("        var btn = null;");
                    tmpFile.WriteLine();
                    tmpFile.WriteLine("        obj = window.parent.$('#divSwitchInputTxt').data('obj');");
                    tmpFile.WriteLine();
                    // The font metrics are recomputed on every call, so a changed font in the
                    // settings object takes effect on the next init, whether it builds or
                    // refreshes.
                    tmpFile.WriteLine("        minFontSize = getMinFontSize(obj.font);");
                    tmpFile.WriteLine("        ftName = getFontName(obj.font);");
                    tmpFile.WriteLine();
                    tmpFile.WriteLine("        if (switchInputTxtInitialized == 'false'){");
                    tmpFile.WriteLine("            switchInputTxtInitialized = 'true';");
                    tmpFile.WriteLine();
                    // The parent's stored factor is reset to 1 only on the first build; refreshes
                    // leave it as it is.
                    tmpFile.WriteLine("            window.parent.$('#divSwitchInputTxt').data('factor', 1);");
                    tmpFile.WriteLine();
                    // Rows are stacked 16px high with a 4px gap, so btnY runs 0, 20, …, 140. Each
                    // row has a 12px label at x 0 and a 100px value button at x 12.
                    tmpFile.WriteLine("            for (var i=0; i<8; i++){");
                    tmpFile.WriteLine("                var divLabel = document.getElementById('labeltxt_' + i);");
                    tmpFile.WriteLine("                var divPV = document.getElementById('pvtxt_' + i);");
                    tmpFile.WriteLine();
                    tmpFile.WriteLine("                divLabel.style.left = lblX + 'px';");
                    tmpFile.WriteLine("                divLabel.style.top = btnY + 'px';");
                    tmpFile.WriteLine("                divLabel.style.width = lblWidth + 'px';");
                    tmpFile.WriteLine("                divLabel.style.height = btnHeight + 'px';");
                    tmpFile.WriteLine();
                    tmpFile.WriteLine("                divPV.style.left = lblX + lblWidth + 'px';");
                    tmpFile.WriteLine("                divPV.style.top = btnY + 'px';");
                    tmpFile.WriteLine("                divPV.style.width = pvWidth + 'px';");
                    tmpFile.WriteLine("                divPV.style.height = btnHeight + 'px';");
                    tmpFile.WriteLine();
                    // The value button for row i takes its text and colours from element i of the
                    // settings arrays, and its visual style from the shared effekt and transparent
                    // settings.
                    tmpFile.WriteLine("                canvas = document.createElement('canvas');");
                    tmpFile.WriteLine("                canvas.width = pvWidth;");
                    tmpFile.WriteLine("                canvas.height = btnHeight;");
                    tmpFile.WriteLine("                btn = new pvTxtButton(canvas);");
                    tmpFile.WriteLine("                btn.enabled = 'true';");
                    tmpFile.WriteLine("                btn.anzeige = obj.anzeige[i];");
                    tmpFile.WriteLine("                btn.effekt = obj.effekt;");
                    tmpFile.WriteLine("                btn.transparent = obj.transparent;");
                    tmpFile.WriteLine("                btn.pvWert = i;");
                    tmpFile.WriteLine("                btn.bg_color = obj.bg_colors[i];");
                    tmpFile.WriteLine("                btn.fg_color = obj.fg_colors[i];");
                    // The font size is the fitted minimum multiplied by the current scale; at the
                    // start ftFactor is 1, so the fitted size is used unchanged.
                    tmpFile.WriteLine("                btn.font = (minFontSize * ftFactor) + 'px' + ftName;");
                    tmpFile.WriteLine("                btn.draw();");
                    tmpFile.WriteLine("                btn.addMouseEventHandler(canvas);");
                    tmpFile.WriteLine("                pvButtonsTxt[i] = btn;");
                    tmpFile.WriteLine();
                    tmpFile.WriteLine("                divPV.appendChild(canvas);");
                    tmpFile.WriteLine();
                    // The label canvas is a disabled button that shows only the row number i in
                    // black; it gets no mouse handlers.
                    tmpFile.WriteLine("                canvas = document.createElement('canvas');");
                    tmpFile.WriteLine("                canvas.width = lblWidth;");
                    tmpFile.WriteLine("                canvas.height = btnHeight;");
                    tmpFile.WriteLine("                btn = new pvTxtButton(canvas);");
                    tmpFile.WriteLine("                btn.enabled = 'false';");
                    tmpFile.WriteLine("                btn.anzeige = '' + i;");
                    tmpFile.WriteLine("                btn.bg_color = '#FFFFFF';");
                    tmpFile.WriteLine("                btn.fg_color = '#000000';");
                    tmpFile.WriteLine("                btn.draw();");
                    tmpFile.WriteLine("                lblButtonsTxt[i] = btn;");
                    tmpFile.WriteLine();
                    tmpFile.WriteLine("                divLabel.appendChild(canvas);");
                    tmpFile.WriteLine();
                    tmpFile.WriteLine("                btnY += btnHeight + space;");
                    tmpFile.WriteLine();
                    tmpFile.WriteLine("            }");
                    // On later calls, only the properties of the existing value buttons are
                    // updated and redrawn. The label canvases and the positions of all divs are
                    // left untouched.
                    tmpFile.WriteLine("        }else{");
                    tmpFile.WriteLine("            for (var i=0; i<8;i++){");
                    tmpFile.WriteLine("                pvButtonsTxt[i].anzeigeAls = obj.anzeigeAls;");
                    tmpFile.WriteLine("                pvButtonsTxt[i].anzeige = obj.anzeige[i];");
                    tmpFile.WriteLine("                pvButtonsTxt[i].effekt = obj.effekt;");
                    tmpFile.WriteLine("                pvButtonsTxt[i].transparent = obj.transparent;");
                    tmpFile.WriteLine("                pvButtonsTxt[i].bg_color = obj.bg_colors[i];");
                    tmpFile.WriteLine("                pvButtonsTxt[i].fg_color = obj.fg_colors[i];");
                    tmpFile.WriteLine("                pvButtonsTxt[i].font = (minFontSize * ftFactor) + 'px' + ftName;");
                    tmpFile.WriteLine("                pvButtonsTxt[i].draw();");
                    tmpFile.WriteLine("            }");
                    tmpFile.WriteLine("        }");
                    tmpFile.WriteLine();
                    tmpFile.WriteLine("    }");
                    tmpFile.WriteLine();
                    // The base sizes here must match those used in initSwitchInputTxt. The scale
                    // is the smaller of the horizontal and vertical fit of the dialog's content
                    // area.
                    tmpFile.WriteLine("    function setSizeSwitchInputTxt(w, h){");
                    tmpFile.WriteLine("        var lblWidth = 12;");
                    tmpFile.WriteLine("        var pvWidth = 100;");
                    tmpFile.WriteLine("        var btnHeight = 16;");
                    tmpFile.WriteLine("        var space = 4;");
                    // Padding, title bar and resize handle heights are read from the jQuery UI
                    // dialog's current CSS, so the fit follows the active theme.
                    tmpFile.WriteLine("        var paddingleft = parseFloat($('.ui-dialog-content').css('padding-left'));");
                    tmpFile.WriteLine("        var paddingtop = parseFloat($('.ui-dialog-content').css('padding-top'));");
                    tmpFile.WriteLine("        var titlebarheight = parseFloat($('.ui-dialog-titlebar').css('height'));");
                    tmpFile.WriteLine("        var resizebuttonheight = parseFloat($('.ui-resizable-se').css('height'));");
                    // xFactor divides the usable width by 116 (100+12+4), and yFactor divides the
                    // usable height by 160 (eight rows of 16+4). For example, w=248 with 16px
                    // padding gives 2, and a usable height of 340 gives 2.125, so the factor is 2.
                    tmpFile.WriteLine("        var xFactor = (w - paddingleft) / (pvWidth + lblWidth + space);");
                    tmpFile.WriteLine("        var yFactor = (h - paddingtop - titlebarheight - resizebuttonheight) / ((8 * btnHeight) + (8 * space));");
                    tmpFile.WriteLine();
                    // Clamping to at least 1 means the buttons never shrink below their base size
                    // when the dialog is made smaller.
                    tmpFile.WriteLine("        var factor = Math.max(1, Math.min(xFactor, yFactor));");
                    tmpFile.WriteLine();
                    tmpFile.WriteLine("        if (factor >= 1){");
                    // The accepted width and height are stored on the parent's #divSwitchInputTxt
                    // data for the parent page to read.
                    tmpFile.WriteLine("            window.parent.$('#divSwitchInputTxt').data('newWidth', w);");
                    tmpFile.WriteLine("            window.parent.$('#divSwitchInputTxt').data('newHeight', h);");
                    tmpFile.WriteLine("            ftFactor = factor;");
                    tmpFile.WriteLine();
                    tmpFile.WriteLine("            for (var i=0; i<8; i++){");
                    tmpFile.WriteLine("                div = document.getElementById('labeltxt_' + i);");
                    tmpFile.WriteLine("                div.style.left = '0px';");
                    // Row tops scale along with the gap: with factor 2, row 3 sits at (16+4)×3×2 =
                    // 120px.
                    tmpFile.WriteLine("                div.style.top = ((btnHeight + space) * i * factor) + 'px';");
                    tmpFile.WriteLine("                div.style.width = lblWidth * factor + 'px';");
                    tmpFile.WriteLine("                div.style.height = btnHeight * factor + 'px';");
                    tmpFile.WriteLine();
                    tmpFile.WriteLine("                div = document.getElementById('pvtxt_' + i);");
                    tmpFile.WriteLine("                div.style.left = (lblWidth * factor) + 'px';");
                    tmpFile.WriteLine("                div.style.top = ((btnHeight + space) * i * factor) + 'px';");
                    tmpFile.WriteLine("                div.style.width = pvWidth * factor + 'px';");
                    tmpFile.WriteLine("                div.style.height = btnHeight * factor + 'px';");
                    tmpFile.WriteLine();
                    // Labels scale a fixed 12pt sans-serif font, while value buttons scale the
                    // fitted pixel size in the settings font family. Resizing the canvases also
                    // redraws them.
                    tmpFile.WriteLine("                lblButtonsTxt[i].resize(lblWidth * factor, btnHeight * factor, 12 * factor + 'pt sans-serif');");
                    tmpFile.WriteLine("                pvButtonsTxt[i].resize(pvWidth * factor, btnHeight * factor, minFontSize * factor + 'px ' + ftName);");
                    tmpFile.WriteLine("            }");
                    tmpFile.WriteLine("        }");
                    tmpFile.WriteLine("    }");
                    tmpFile.WriteLine();
                    tmpFile.WriteLine();
                    // This finds the font size that fits a 16px button. The family is the text
                    // after 'pt' in the settings font; for '10pt Arial' that is ' Arial'. The size
                    // is found by measuring a sample of digits and capitals at growing pixel
                    // sizes.
                    tmpFile.WriteLine("    function getMinFontSize(ft){");
                    tmpFile.WriteLine("        if (ft != null && ft.length > 0){");
                    tmpFile.WriteLine("            var txt = '1234567890ABCDEFGHIJKLMOPQRSTUVWXYZ';");
                    tmpFile.WriteLine("            var btnHeight = 16;");
                    tmpFile.WriteLine("            var idx = ft.indexOf('pt');");
                    tmpFile.WriteLine("            var ftName = '';");
                    tmpFile.WriteLine("            var ftSize = 1;");
                    tmpFile.WriteLine("            if (ft.length > idx + 2){");
                    tmpFile.WriteLine("                ftName = ft.substring(idx + 2);");
                    // The loop stops at the first size whose measured height exceeds 12px (button
                    // height 16 minus 4), and that size is returned. It depends on getTextHeight
                    // eventually returning more than 12.
                    tmpFile.WriteLine("                while (getTextHeight(txt, ftSize + 'px ' + ftName) <= btnHeight - 4){");
                    tmpFile.WriteLine("                    ftSize += 1;");
                    tmpFile.WriteLine("                }");
                    tmpFile.WriteLine("                return ftSize;");
                    tmpFile.WriteLine("            }");
                    tmpFile.WriteLine("        }");
                    // The result is 8 when the settings font is empty, null or has nothing after
                    // 'pt'.
                    tmpFile.WriteLine("        return 8;");
                    tmpFile.WriteLine("    }");
                    tmpFile.WriteLine();
                    // This returns the text after 'pt' in the settings font, leading space
                    // included, or 'sans-serif' when the font is empty or ends at 'pt'.
                    tmpFile.WriteLine("    function getFontName(ft){");
                    tmpFile.WriteLine("        if (ft != null && ft.length > 0){");
                    tmpFile.WriteLine("            var idx = ft.indexOf('pt');");
                    tmpFile.WriteLine("            var ftName = '';");
                    tmpFile.WriteLine("            if (ft.length > idx + 2)");
                    tmpFile.WriteLine("                return ft.substring(idx + 2);");
                    tmpFile.WriteLine("        }");
                    tmpFile.WriteLine("        return 'sans-serif';");
                    tmpFile.WriteLine("    }");
                    tmpFile.WriteLine();
                    tmpFile.WriteLine("</script>");
                    tmpFile.WriteLine();
                    // The absolute-positioned divs give the script fixed anchors. Init and resize
                    // look them up by these ids, and their canvases are appended inside them.
                    tmpFile.WriteLine("<body>");
                    tmpFile.WriteLine("    <div id=\"mainswitchinputtxtdiv\" style=\"position:absolute;\">");
                    // The ids labeltxt_0 to labeltxt_7 and pvtxt_0 to pvtxt_7 must match the 0–7
                    // loops in the script; changing the row count needs the divs, the loops and
                    // the yFactor divisor changed together.
                    tmpFile.WriteLine("    <div id=\"labeltxt_0\" style=\"position:absolute;\"></div>");
                    tmpFile.WriteLine("    <div id=\"labeltxt_1\" style=\"position:absolute;\"></div>");
                    tmpFile.WriteLine("    <div id=\"labeltxt_2\" style=\"position:absolute;\"></div>");
                    tmpFile.WriteLine("    <div id=\"labeltxt_3\" style=\"position:absolute;\"></div>");
                    tmpFile.WriteLine("    <div id=\"labeltxt_4\" style=\"position:absolute;\"></div>");
                    tmpFile.WriteLine("    <div id=\"labeltxt_5\" style=\"position:absolute;\"></div>");
                    tmpFile.WriteLine("    <div id=\"labeltxt_6\" style=\"position:absolute;\"></div>");
                    tmpFile.WriteLine("    <div id=\"labeltxt_7\" style=\"position:absolute;\"></div>");
                    tmpFile.WriteLine("    <div id=\"pvtxt_0\" style=\"position:absolute;\"></div>");
                    tmpFile.WriteLine("    <div id=\"pvtxt_1\" style=\"position:absolute;\"></div>");
                    tmpFile.WriteLine("    <div id=\"pvtxt_2\" style=\"position:absolute;\"></div>");
                    tmpFile.WriteLine("    <div id=\"pvtxt_3\" style=\"position:absolute;\"></div>");
                    tmpFile.WriteLine("    <div id=\"pvtxt_4\" style=\"position:absolute;\"></div>");
                    tmpFile.WriteLine("    <div id=\"pvtxt_5\" style=\"position:absolute;\"></div>");
                    tmpFile.WriteLine("    <div id=\"pvtxt_6\" style=\"position:absolute;\"></div>");
                    tmpFile.WriteLine("    <div id=\"pvtxt_7\" style=\"position:absolute;\"></div>");
                    tmpFile.WriteLine("    </div>");
                    tmpFile.WriteLine("</body>");
                    tmpFile.WriteLine("</html>");
                }
            }
            catch (Exception e)
            {
                // Any exception while writing is discarded after clearing the Visual Basic Err
                // state, so the caller gets no sign that the file is missing or partial.
                Microsoft.VisualBasic.Information.Err().Clear();
            }
            finally
            {
                tmpFN = null;
                // The writer is null when the directory check failed or the constructor threw, so
                // the page is closed only if it was actually opened.
                if (tmpFile != null)
                {
                    tmpFile.Close();
                    tmpFile.Dispose();
                    tmpFile = null;
                }
            }
        }
    }
}
