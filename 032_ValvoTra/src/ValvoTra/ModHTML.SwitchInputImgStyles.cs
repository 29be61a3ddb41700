/*
 * Writes static web-client files into an existing directory: a canvas-based picker page with eight
 * image buttons, a login script that talks to a WebSocket server, a one-function
 * character-transform script, and three stylesheets copied from embedded resources. Every method
 * follows the same pattern. It checks that the path is non-null and exists, opens a StreamWriter
 * that overwrites the target in UTF-8, writes the content, and closes the writer in a finally
 * block. Exceptions are swallowed, so a failed write can leave a partial file and the caller is
 * not told. The generated login.js calls Ex, and among these outputs only rc.js defines it.
 */
using System;
using System.IO;

namespace ValvoTra
{
    internal static partial class ModHTML
    {
        /// <summary>
        /// Writes switchinputimg.html, replacing any existing file. At runtime the page reads its
        /// data from window.parent.$('#divSwitchInputImg').data('obj'). That object needs anzeige,
        /// bg_colors and fg_colors arrays with at least eight entries, plus effekt, transparent and
        /// a setPV method. The page also relies on drawEffect, drawBorder and switchInputImg being
        /// global names when its handlers run.
        /// </summary>
        private static void CreateSwitchInputImg(string path)
        {
            // Declared outside the try so the finally block can close the stream even when a write
            // throws halfway through.
            StreamWriter writer = null;

            string fullpath = null;

            try
            {
                // The cast to object makes this a plain reference check against null. A null path
                // or a directory that does not exist (Directory.Exists also returns false when
                // access is denied) writes nothing and raises nothing.
                if ((object)path != null && Directory.Exists(path))
                {
                    fullpath = Path.Combine(path, "switchinputimg.html");
                    // Passing false for append truncates an existing file. Encoding.UTF8 writes a
                    // byte order mark at the start.
                    writer = new StreamWriter(fullpath, false, System.Text.Encoding.UTF8);

                    // Only an alias of writer. Setting it to null at the end does not close
                    // anything; the finally block closes writer.
                    StreamWriter local_sw = writer;

                    local_sw.WriteLine("<!DOCTYPE html>");
                    local_sw.WriteLine("<html>");
                    local_sw.WriteLine("<head>");
                    local_sw.WriteLine("      <title>SwitchInput</title>");
                    local_sw.WriteLine("</head>");
                    local_sw.WriteLine();
                    local_sw.WriteLine("<script type=\"text/javascript\">");
                    local_sw.WriteLine();
                    // pvButtonsImg holds the eight selectable buttons and lblButtonsImg the eight
                    // index labels, both filled once by initSwitchInputImg. obj is re-read from
                    // the parent on every init call. The initialized flag is the string 'false' or
                    // 'true', not a boolean.
                    local_sw.WriteLine("    var pvButtonsImg = new Array();");
                    local_sw.WriteLine("    var lblButtonsImg = new Array();");
                    local_sw.WriteLine("    var obj = null;");
                    local_sw.WriteLine("    var minFontSize = 8;");
                    local_sw.WriteLine("    var ftName = 'sans-serif';");
                    local_sw.WriteLine("    var ftFactor = 1;");
                    local_sw.WriteLine("    var switchInputImgInitialized = 'false';");
                    local_sw.WriteLine();
                    // Button constructor. Its state flags (enabled, transparent, mouseDown) are
                    // the strings 'true' and 'false', and the code compares them with ==. Because
                    // true == 'true' is false in JavaScript, assigning a real boolean silently
                    // counts as not set.
                    local_sw.WriteLine("    var pvImgButton = function(canvas){");
                    local_sw.WriteLine("        var canv;");
                    local_sw.WriteLine("        var that = this;");
                    local_sw.WriteLine("        this.enabled = 'false'");
                    local_sw.WriteLine("        this.font = '12pt sans-serif';");
                    local_sw.WriteLine("        this.bg_color = '#000000';");
                    local_sw.WriteLine("        this.fg_color = '#000000';");
                    local_sw.WriteLine("        this.transparent = 'false';");
                    local_sw.WriteLine("        this.effekt = 'none';");
                    local_sw.WriteLine("        this.anzeige = '';");
                    local_sw.WriteLine("        this.pvWert = 0;");
                    local_sw.WriteLine("        this.mouseDown = 'false';");
                    local_sw.WriteLine("        this.img = null;");
                    local_sw.WriteLine();
                    // constr stores the canvas in the private canv. 'that' keeps the button
                    // reachable from mouseEvent, which runs as a canvas event handler where 'this'
                    // is the canvas.
                    local_sw.WriteLine("        function constr(){");
                    local_sw.WriteLine("            canv = canvas;");
                    local_sw.WriteLine("        };constr();");
                    local_sw.WriteLine();
                    // Redraws from scratch on every call by clearing the whole canvas first.
                    // Enabled buttons paint a background and then the image. Disabled ones paint
                    // anzeige as centered text. The border is drawn last so it overlays whatever
                    // is underneath.
                    local_sw.WriteLine("        this.draw = function(){");
                    local_sw.WriteLine("            var context = canv.getContext('2d');");
                    local_sw.WriteLine("            var txtOffset = 0;");
                    local_sw.WriteLine("            var effectOffset = 0;");
                    local_sw.WriteLine();
                    local_sw.WriteLine("            context.clearRect(0, 0, canv.width, canv.height);");
                    local_sw.WriteLine();
                    local_sw.WriteLine("            if (this.enabled == 'true'){");
                    local_sw.WriteLine("                if (this.mouseDown == 'true')");
                    local_sw.WriteLine("                    effectOffset = 5;");
                    local_sw.WriteLine();
                    // The background is painted only when transparent is 'false'. Effect 'none'
                    // gives a solid bg_color fill; any other effekt value is handed to drawEffect
                    // together with both colors.
                    local_sw.WriteLine("                if (this.transparent == 'false'){");
                    local_sw.WriteLine("                    if (this.effekt == 'none'){");
                    local_sw.WriteLine("                        context.fillStyle = this.bg_color;");
                    local_sw.WriteLine("                        context.fillRect(0,0,canv.width,canv.height);");
                    local_sw.WriteLine("                    }else{");
                    local_sw.WriteLine("                        drawEffect(context, this.effekt, 0, 0, canv.width, canv.height, this.bg_color, this.fg_color);");
                    local_sw.WriteLine("                    }");
                    local_sw.WriteLine("                }");
                    local_sw.WriteLine();
                    // The width and height checks skip an image that has not loaded yet, because
                    // its size is 0 until then. The empty catch swallows drawImage errors from a
                    // broken image, so the border below is still drawn.
                    local_sw.WriteLine("                try{");
                    local_sw.WriteLine("                    if (this.img != null && this.img.width > 0 && this.img.height > 0){");
                    // A square image is stretched into the canvas with a 2px margin on every side.
                    // For example, on a 32x32 canvas it is drawn at (2,2) with size 28x28.
                    local_sw.WriteLine("                        if (this.img.width == this.img.height){");
                    local_sw.WriteLine("                            context.drawImage(this.img, 2, 2, canv.width - 4, canv.height - 4);");
                    local_sw.WriteLine("                        }else{");
                    local_sw.WriteLine("                            var fact = 0;");
                    local_sw.WriteLine("                            var imgX = 0;");
                    local_sw.WriteLine("                            var imgY = 0;");
                    local_sw.WriteLine("                            var imgWidth = 0;");
                    local_sw.WriteLine("                            var imgHeight = 0;");
                    local_sw.WriteLine();
                    // A non-square image keeps its aspect ratio. It fills the longer axis minus
                    // the margins and is centered on the other axis. Wide example: a 100x50 image
                    // on 32x32 gives fact 0.5, width 28, height 14, x 2, y 16-7=9. Tall example: a
                    // 50x100 image gives height 28, width 14, x 9, y 2.
                    local_sw.WriteLine("                            if (this.img.width > this.img.height){");
                    local_sw.WriteLine("                                fact = this.img.height / this.img.width;");
                    local_sw.WriteLine("                                imgWidth = canv.width - 4;");
                    local_sw.WriteLine("                                imgHeight = imgWidth * fact;");
                    local_sw.WriteLine("                                imgX = 2;");
                    local_sw.WriteLine("                                imgY = (canv.height / 2) - (imgHeight / 2);");
                    local_sw.WriteLine("                            }else{");
                    local_sw.WriteLine("                                fact = this.img.width / this.img.height;");
                    local_sw.WriteLine("                                imgHeight = canv.height - 4;");
                    local_sw.WriteLine("                                imgWidth = imgHeight * fact;");
                    local_sw.WriteLine("                                imgX = (canv.width / 2) - (imgWidth / 2);");
                    local_sw.WriteLine("                                imgY = 2;");
                    local_sw.WriteLine("                            }");
                    local_sw.WriteLine();
                    local_sw.WriteLine("                            context.drawImage(this.img, imgX, imgY, imgWidth, imgHeight);");
                    local_sw.WriteLine("                        }");
                    local_sw.WriteLine("                    }");
                    local_sw.WriteLine("                }catch (ex){}");
                    local_sw.WriteLine();
                    // The non-enabled path draws anzeige as text in fg_color, centered on the
                    // canvas. The index labels use this path to show their digit. Nothing is drawn
                    // when anzeige is empty or null.
                    local_sw.WriteLine("            }else{");
                    local_sw.WriteLine("                if (this.anzeige != null && this.anzeige.length > 0){");
                    local_sw.WriteLine("                    context.fillStyle = this.fg_color;");
                    local_sw.WriteLine("                    context.textAlign = 'center';");
                    local_sw.WriteLine("                    context.textBaseline = 'middle';");
                    local_sw.WriteLine("                    context.font = this.font;");
                    local_sw.WriteLine("                    context.fillText(this.anzeige, (canv.width / 2) + txtOffset, (canv.height / 2) + txtOffset);");
                    local_sw.WriteLine("                }");
                    local_sw.WriteLine("            }");
                    local_sw.WriteLine();
                    local_sw.WriteLine();
                    // The border style flips while pressed ('false' when down, 'true' when up) to
                    // give visual feedback. Only enabled buttons get a border. It uses the
                    // constructor's canvas parameter, which is the same element as canv.
                    local_sw.WriteLine("            if (this.enabled == 'true'){");
                    local_sw.WriteLine("                if (this.mouseDown == 'true')");
                    local_sw.WriteLine("                    drawBorder(context, 'false', canvas.width, canvas.height);");
                    local_sw.WriteLine("                else");
                    local_sw.WriteLine("                    drawBorder(context, 'true', canvas.width, canvas.height);");
                    local_sw.WriteLine("            }");
                    local_sw.WriteLine("        }");
                    local_sw.WriteLine();
                    // Press state machine. 'down' marks the button pressed. 'up' selects only if a
                    // press began on this same canvas, so releasing over it after pressing
                    // elsewhere does nothing. 'out' cancels a press without selecting. Touch cases
                    // mirror the mouse cases; preventDefault on touchstart stops the browser from
                    // also emitting emulated mouse events, which would otherwise fire a second
                    // selection.
                    local_sw.WriteLine("        function mouseEvent(e, type){");
                    local_sw.WriteLine("            switch(type){");
                    local_sw.WriteLine("                case 'down':");
                    local_sw.WriteLine("                    that.mouseDown = 'true';");
                    local_sw.WriteLine("                    that.draw();");
                    local_sw.WriteLine("                    break;");
                    local_sw.WriteLine("                case 'up':");
                    local_sw.WriteLine("                    if (that.mouseDown == 'true'){");
                    local_sw.WriteLine("                        that.mouseDown = 'false';");
                    local_sw.WriteLine("                        that.btnPressed();");
                    local_sw.WriteLine("                        that.draw();");
                    local_sw.WriteLine("                    }");
                    local_sw.WriteLine("                    break;");
                    local_sw.WriteLine("                case 'out':");
                    local_sw.WriteLine("                    if (that.mouseDown == 'true'){");
                    local_sw.WriteLine("                        that.mouseDown = 'false';");
                    local_sw.WriteLine("                        that.draw();");
                    local_sw.WriteLine("                    }");
                    local_sw.WriteLine("                    break;");
                    local_sw.WriteLine("                case 'touchdown':");
                    local_sw.WriteLine("                    e.preventDefault();");
                    local_sw.WriteLine("                    that.mouseDown = 'true';");
                    local_sw.WriteLine("                    that.draw();");
                    local_sw.WriteLine("                    break;");
                    local_sw.WriteLine("                case 'touchup':");
                    local_sw.WriteLine("                    if (that.mouseDown == 'true'){");
                    local_sw.WriteLine("                        that.mouseDown = 'false';");
                    local_sw.WriteLine("                        that.btnPressed();");
                    local_sw.WriteLine("                        that.draw();");
                    local_sw.WriteLine("                    }");
                    local_sw.WriteLine("                    break;");
                    local_sw.WriteLine("            }");
                    local_sw.WriteLine("        }");
                    local_sw.WriteLine();
                    // Sends this button's index (pvWert, 0 to 7) to the parent object's setPV,
                    // then closes the switchInputImg dialog. A selection therefore always ends the
                    // dialog.
                    local_sw.WriteLine("        this.btnPressed = function(){");
                    local_sw.WriteLine("            obj.setPV(this.pvWert);");
                    local_sw.WriteLine("            switchInputImg.dialog('close');");
                    local_sw.WriteLine();
                    local_sw.WriteLine("            return false;");
                    local_sw.WriteLine("        }");
                    local_sw.WriteLine();
                    // Ignores zero or negative sizes. Setting a canvas width or height clears its
                    // bitmap, so draw must follow immediately or the button would show blank.
                    local_sw.WriteLine("        this.resize = function(w, h, ft){");
                    local_sw.WriteLine("            if (w > 0 && h > 0){");
                    local_sw.WriteLine("                canv.width = w;");
                    local_sw.WriteLine("                canv.height = h;");
                    local_sw.WriteLine("                this.font = ft;");
                    local_sw.WriteLine("                this.draw();");
                    local_sw.WriteLine("            }");
                    local_sw.WriteLine("        }");
                    local_sw.WriteLine();
                    // For enabled buttons, anzeige is used as the image URL. One Image object is
                    // created per button and reused. Its onload redraws the button, so each call
                    // only reassigns src and the picture appears asynchronously once it arrives.
                    local_sw.WriteLine("        this.loadImage = function(){");
                    local_sw.WriteLine("            if (this.img == null){");
                    local_sw.WriteLine("                this.img = new Image();");
                    local_sw.WriteLine("                this.img.onload = function(){");
                    local_sw.WriteLine("                    that.draw();");
                    local_sw.WriteLine("                };");
                    local_sw.WriteLine("            }");
                    local_sw.WriteLine();
                    local_sw.WriteLine("           this.img.src = this.anzeige;");
                    local_sw.WriteLine("        }");
                    local_sw.WriteLine();
                    // These are closures over mouseEvent, so they work no matter what 'this' the
                    // browser binds when it calls them from the canvas.
                    local_sw.WriteLine("        this.mousedown = function(e){mouseEvent(e,'down')};");
                    local_sw.WriteLine("        this.mouseup = function(e){mouseEvent(e,'up')};");
                    local_sw.WriteLine("        this.mouseout = function(e){mouseEvent(e,'out')};");
                    local_sw.WriteLine("        this.touchdown = function(e){mouseEvent(e,'touchdown')};");
                    local_sw.WriteLine("        this.touchup = function(e){mouseEvent(e,'touchup')};");
                    local_sw.WriteLine();
                    local_sw.WriteLine("    };");
                    local_sw.WriteLine();
                    // The on* properties replace any earlier mouse handlers, but the touch
                    // listeners are added. initSwitchInputImg calls this once per canvas, only on
                    // the first initialization.
                    local_sw.WriteLine("    pvImgButton.prototype.addMouseEventHandler = function(canv){");
                    local_sw.WriteLine("        canv.onmousedown = this.mousedown;");
                    local_sw.WriteLine("        canv.onmouseup = this.mouseup;");
                    local_sw.WriteLine("        canv.onmouseout = this.mouseout;");
                    local_sw.WriteLine("        canv.addEventListener('touchstart', this.touchdown, false);");
                    local_sw.WriteLine("        canv.addEventListener('touchend', this.touchup, false);");
                    local_sw.WriteLine("    }");
                    local_sw.WriteLine();
                    // On the first call it builds eight slots in two columns of four rows, where
                    // row = i % 4 and column = floor(i / 4). Later calls only refresh the
                    // selectable buttons from the current obj and reload their images. Example for
                    // i=5: btnY = (32+4)*1 = 36 and lblX = (4+32+12)*1 = 48, so the label sits at
                    // left 48 with width 12 and the button at left 60 with width 32.
                    local_sw.WriteLine("    function initSwitchInputImg(){");
                    local_sw.WriteLine("        var lblX = 0;");
                    local_sw.WriteLine("        var pvX = 0;");
                    local_sw.WriteLine("        var lblWidth = 12;");
                    local_sw.WriteLine("        var pvWidth = 32;");
                    local_sw.WriteLine("        var btnY = 0;");
                    local_sw.WriteLine("        var btnHeight = 32;");
                    local_sw.WriteLine("        var space = 4;");
                    local_sw.WriteLine("        var canvas = null;");
                    local_sw.WriteLine("        var btn = null;");
                    local_sw.WriteLine();
                    local_sw.WriteLine("        obj = window.parent.$('#divSwitchInputImg').data('obj');");
                    local_sw.WriteLine();
                    local_sw.WriteLine("        if (switchInputImgInitialized == 'false'){");
                    local_sw.WriteLine("            switchInputImgInitialized = 'true';");
                    local_sw.WriteLine();
                    // Resets the parent's stored scale factor to 1 on first build, because the
                    // canvases are created at base size.
                    local_sw.WriteLine("            window.parent.$('#divSwitchInputImg').data('factor', 1);");
                    local_sw.WriteLine();
                    local_sw.WriteLine("            for (var i=0; i<8; i++){");
                    local_sw.WriteLine("                btnY = (btnHeight + space)  * (i % 4);");
                    local_sw.WriteLine("                lblX = (space + pvWidth + lblWidth) * Math.floor(i / 4);");
                    local_sw.WriteLine();
                    local_sw.WriteLine("                var divLabel = document.getElementById('labelimg_' + i);");
                    local_sw.WriteLine("                var divPV = document.getElementById('pvimg_' + i);");
                    local_sw.WriteLine();
                    local_sw.WriteLine("                divLabel.style.left = lblX + 'px';");
                    local_sw.WriteLine("                divLabel.style.top = btnY + 'px';");
                    local_sw.WriteLine("                divLabel.style.width = lblWidth + 'px';");
                    local_sw.WriteLine("                divLabel.style.height = btnHeight + 'px';");
                    local_sw.WriteLine();
                    local_sw.WriteLine("                divPV.style.left = lblX + lblWidth + 'px';");
                    local_sw.WriteLine("                divPV.style.top = btnY + 'px';");
                    local_sw.WriteLine("                divPV.style.width = pvWidth + 'px';");
                    local_sw.WriteLine("                divPV.style.height = btnHeight + 'px';");
                    local_sw.WriteLine();
                    // Each selectable canvas starts at 32x32. pvWert = i ties the slot position to
                    // the value passed to setPV, and colors and display value come from index i of
                    // the parent's arrays.
                    local_sw.WriteLine("                canvas = document.createElement('canvas');");
                    local_sw.WriteLine("                canvas.width = pvWidth;");
                    local_sw.WriteLine("                canvas.height = btnHeight;");
                    local_sw.WriteLine("                btn = new pvImgButton(canvas);");
                    local_sw.WriteLine("                btn.enabled = 'true';");
                    local_sw.WriteLine("                btn.anzeige = obj.anzeige[i];");
                    local_sw.WriteLine("                btn.effekt = obj.effekt;");
                    local_sw.WriteLine("                btn.transparent = obj.transparent;");
                    local_sw.WriteLine("                btn.pvWert = i;");
                    local_sw.WriteLine("                btn.bg_color = obj.bg_colors[i];");
                    local_sw.WriteLine("                btn.fg_color = obj.fg_colors[i];");
                    local_sw.WriteLine("                btn.font = (minFontSize * ftFactor) + 'px' + ftName;");
                    // No explicit draw is needed here: the image's onload draws the button once it
                    // has loaded.
                    local_sw.WriteLine("                btn.loadImage()");
                    local_sw.WriteLine("                btn.addMouseEventHandler(canvas);");
                    local_sw.WriteLine("                pvButtonsImg[i] = btn;");
                    local_sw.WriteLine();
                    local_sw.WriteLine("                divPV.appendChild(canvas);");
                    local_sw.WriteLine();
                    // The label canvas is 12x32 and disabled, so it shows the digit i as text with
                    // fixed black-on-white colors. It has no image, so it is drawn immediately.
                    local_sw.WriteLine("                canvas = document.createElement('canvas');");
                    local_sw.WriteLine("                canvas.width = lblWidth;");
                    local_sw.WriteLine("                canvas.height = btnHeight;");
                    local_sw.WriteLine("                btn = new pvImgButton(canvas);");
                    local_sw.WriteLine("                btn.enabled = 'false';");
                    local_sw.WriteLine("                btn.anzeige = '' + i;");
                    local_sw.WriteLine("                btn.bg_color = '#FFFFFF';");
                    local_sw.WriteLine("                btn.fg_color = '#000000';");
                    local_sw.WriteLine("                btn.draw();");
                    local_sw.WriteLine("                lblButtonsImg[i] = btn;");
                    local_sw.WriteLine();
                    local_sw.WriteLine("                divLabel.appendChild(canvas);");
                    local_sw.WriteLine();
                    local_sw.WriteLine("            }");
                    local_sw.WriteLine("        }else{");
                    // Re-initialization leaves the labels, positions, sizes and pvWert untouched
                    // and only swaps in new display data from obj.
                    local_sw.WriteLine("            for (var i=0; i<8;i++){");
                    local_sw.WriteLine("                pvButtonsImg[i].anzeigeAls = obj.anzeigeAls;");
                    local_sw.WriteLine("                pvButtonsImg[i].anzeige = obj.anzeige[i];");
                    local_sw.WriteLine("                pvButtonsImg[i].effekt = obj.effekt;");
                    local_sw.WriteLine("                pvButtonsImg[i].transparent = obj.transparent;");
                    local_sw.WriteLine("                pvButtonsImg[i].bg_color = obj.bg_colors[i];");
                    local_sw.WriteLine("                pvButtonsImg[i].fg_color = obj.fg_colors[i];");
                    local_sw.WriteLine("                pvButtonsImg[i].font = (minFontSize * ftFactor) + 'px' + ftName;");
                    local_sw.WriteLine("                pvButtonsImg[i].loadImage();");
                    local_sw.WriteLine("            }");
                    local_sw.WriteLine("        }");
                    local_sw.WriteLine();
                    local_sw.WriteLine("    }");
                    local_sw.WriteLine();
                    // Computes one uniform scale from the dialog size. The base content is
                    // 2*(32+12+4) = 96 wide and 4*32+4*4 = 144 high. Padding, title bar and
                    // resize-handle heights are subtracted first. Example: w=200 with padding 8
                    // gives 192/96 = 2. h=300 with 8+30+12 subtracted gives 250/144 ≈ 1.74. The
                    // smaller value, 1.74, wins.
                    local_sw.WriteLine("    function setSizeSwitchInputImg(w, h){");
                    local_sw.WriteLine("        var lblWidth = 12;");
                    local_sw.WriteLine("        var pvWidth = 32;");
                    local_sw.WriteLine("        var btnHeight = 32;");
                    local_sw.WriteLine("        var space = 4;");
                    local_sw.WriteLine("        var paddingleft = parseFloat($('.ui-dialog-content').css('padding-left'));");
                    local_sw.WriteLine("        var paddingtop = parseFloat($('.ui-dialog-content').css('padding-top'));");
                    local_sw.WriteLine("        var titlebarheight = parseFloat($('.ui-dialog-titlebar').css('height'));");
                    local_sw.WriteLine("        var resizebuttonheight = parseFloat($('.ui-resizable-se').css('height'));");
                    local_sw.WriteLine("        var xFactor = (w - paddingleft) / (2 * (pvWidth + lblWidth + space));");
                    local_sw.WriteLine("        var yFactor = (h - paddingtop - titlebarheight - resizebuttonheight) / ((4 * btnHeight) + (4 * space));");
                    local_sw.WriteLine();
                    local_sw.WriteLine();
                    // Clamped to at least 1, so the layout never shrinks below its base size. If a
                    // CSS value fails to parse, parseFloat yields NaN, factor becomes NaN, the
                    // test below is false, and nothing is resized.
                    local_sw.WriteLine("        var factor = Math.max(1, Math.min(xFactor, yFactor));");
                    local_sw.WriteLine();
                    local_sw.WriteLine("        if (factor >= 1){");
                    // The requested outer size is recorded on the parent element's data.
                    local_sw.WriteLine("            window.parent.$('#divSwitchInputImg').data('newWidth', w);");
                    local_sw.WriteLine("            window.parent.$('#divSwitchInputImg').data('newHeight', h);");
                    local_sw.WriteLine();
                    local_sw.WriteLine("            for (var i=0; i<8; i++){");
                    local_sw.WriteLine("                div = document.getElementById('labelimg_' + i);");
                    // Uses the same column and row formulas as initSwitchInputImg, multiplied by
                    // factor, so positions stay proportional to the base layout.
                    local_sw.WriteLine("                div.style.left = ((lblWidth + pvWidth + space) * Math.floor(i / 4) * factor) + 'px';");
                    local_sw.WriteLine("                div.style.top = ((btnHeight + space) * (i % 4) * factor) + 'px';");
                    local_sw.WriteLine("                div.style.width = lblWidth * factor + 'px';");
                    local_sw.WriteLine("                div.style.height = btnHeight * factor + 'px';");
                    local_sw.WriteLine();
                    local_sw.WriteLine("                div = document.getElementById('pvimg_' + i);");
                    local_sw.WriteLine("                div.style.left = (lblWidth * factor) + ((space + pvWidth + lblWidth) * Math.floor(i / 4) * factor) + 'px';");
                    local_sw.WriteLine("                div.style.top = ((btnHeight + space) * (i % 4) * factor) + 'px';");
                    local_sw.WriteLine("                div.style.width = pvWidth * factor + 'px';");
                    local_sw.WriteLine("                div.style.height = btnHeight * factor + 'px';");
                    local_sw.WriteLine();
                    // Resizing each canvas clears and redraws it, including reloading nothing: the
                    // already-loaded image is redrawn at the new size.
                    local_sw.WriteLine("                lblButtonsImg[i].resize(lblWidth * factor, btnHeight * factor, 12 * factor + 'pt sans-serif');");
                    local_sw.WriteLine("                pvButtonsImg[i].resize(pvWidth * factor, btnHeight * factor, minFontSize * factor + 'px ' + ftName);");
                    local_sw.WriteLine("            }");
                    local_sw.WriteLine("        }");
                    local_sw.WriteLine("    }");
                    local_sw.WriteLine();
                    local_sw.WriteLine();
                    local_sw.WriteLine("</script>");
                    local_sw.WriteLine();
                    local_sw.WriteLine("<body>");
                    // Sixteen absolutely positioned containers. Their ids labelimg_0..7 and
                    // pvimg_0..7 must match the 0..7 loops in the script; getElementById returns
                    // null for an absent id, and the style assignment would then throw.
                    local_sw.WriteLine("    <div id=\"mainswitchinputimgdiv\" style=\"position:absolute;\">");
                    local_sw.WriteLine("    <div id=\"labelimg_0\" style=\"position:absolute;\"></div>");
                    local_sw.WriteLine("    <div id=\"labelimg_1\" style=\"position:absolute;\"></div>");
                    local_sw.WriteLine("    <div id=\"labelimg_2\" style=\"position:absolute;\"></div>");
                    local_sw.WriteLine("    <div id=\"labelimg_3\" style=\"position:absolute;\"></div>");
                    local_sw.WriteLine("    <div id=\"labelimg_4\" style=\"position:absolute;\"></div>");
                    local_sw.WriteLine("    <div id=\"labelimg_5\" style=\"position:absolute;\"></div>");
                    local_sw.WriteLine("    <div id=\"labelimg_6\" style=\"position:absolute;\"></div>");
                    local_sw.WriteLine("    <div id=\"labelimg_7\" style=\"position:absolute;\"></div>");
                    local_sw.WriteLine("    <div id=\"pvimg_0\" style=\"position:absolute;\"></div>");
                    local_sw.WriteLine("    <div id=\"pvimg_1\" style=\"position:absolute;\"></div>");
                    local_sw.WriteLine("    <div id=\"pvimg_2\" style=\"position:absolute;\"></div>");
                    local_sw.WriteLine("    <div id=\"pvimg_3\" style=\"position:absolute;\"></div>");
                    local_sw.WriteLine("    <div id=\"pvimg_4\" style=\"position:absolute;\"></div>");
                    local_sw.WriteLine("    <div id=\"pvimg_5\" style=\"position:absolute;\"></div>");
                    local_sw.WriteLine("    <div id=\"pvimg_6\" style=\"position:absolute;\"></div>");
                    local_sw.WriteLine("    <div id=\"pvimg_7\" style=\"position:absolute;\"></div>");
                    local_sw.WriteLine("    </div>");
                    local_sw.WriteLine("</body>");
                    local_sw.WriteLine("</html>");
                    // Clears only the alias; the stream stays open until the finally block.
                    local_sw = null;
                }
            }
            catch (Exception ex)
            {
                // Nothing to do at the moment
            }
            finally
            {
                // Runs on success and after a swallowed exception alike. Close already disposes
                // the writer, so the following Dispose has no further effect, and the null guard
                // covers the case where the path check failed and no file was opened.
                fullpath = null;
                if (writer != null)
                {
                    writer.Close();
                    writer.Dispose();
                    writer = null;
                }
            }
        }

        /// <summary>
        /// Writes login.js with Write rather than WriteLine, so the whole script ends up on one
        /// line. Every fragment therefore has to end in a semicolon or brace to stay valid.
        /// startPicNrString becomes part of the redirect target bild_&lt;n&gt;.html after a
        /// successful login. The server address and port come from the project's web remote
        /// settings at generation time.
        /// </summary>
        private static void CreateLoginJS(string path, string startPicNrString)
        {
            StreamWriter writer = null;

            string fullpath = null;

            try
            {
                if ((object)path != null && Directory.Exists(path))
                {
                    fullpath = Path.Combine(path, "login.js");
                    writer = new StreamWriter(fullpath, false, System.Text.Encoding.UTF8);

                    StreamWriter local_sw = writer;
                    local_sw.Write("var ws;");
                    local_sw.Write("var usr;");
                    local_sw.Write("var pwd;");
                    local_sw.Write("var yy;");
                    local_sw.Write("var msgReceived = false;");
                    // Reads the username and password fields of the form named login and clears
                    // them immediately. It connects only when both values are non-empty and the
                    // browser has WebSocket; it always returns false.
                    local_sw.Write("function verify_user() {");
                    local_sw.Write("usr = login.username.value;");
                    local_sw.Write("pwd = login.password.value;");
                    // yy starts as a fixed key assembled at runtime from the letter T and Er
                    // applied to a literal. It is replaced by the server-supplied key when a
                    // LOGINREQUEST reply arrives.
                    local_sw.Write("yy = " + "\"" + "T" + @"""" + " + Er(" + "\"" + "V" + @">Q<WQJ6P0T" + @":DML>""" + ");");
                    local_sw.Write("login.username.value = " + "\"\";");
                    local_sw.Write("login.password.value = " + "\"\";");
                    local_sw.Write("msgReceived = false;");
                    local_sw.Write("if (usr != \"\" && pwd != \"\"){");
                    local_sw.Write("if (\"WebSocket\" in window){");
                    local_sw.Write("document.getElementById('connecting-bubble').style.visibility = 'visible';");
                    // The server name is trimmed and the port converted to text when the script is
                    // generated, so changing those settings requires regenerating login.js. 'chat'
                    // is passed as the WebSocket subprotocol.
                    local_sw.Write("ws = new WebSocket('ws://" + GlobalFile.glbProject.webRemoteSettings.wsServer.Trim() + ":" + GlobalFile.glbProject.webRemoteSettings.wsPort.ToString() + "', 'chat');");
                    local_sw.Write("ws.onopen = function(evt) { onOpen_WebSocket(evt) };");
                    local_sw.Write("ws.onmessage = function(evt) { onMessage_WebSocket(evt) };");
                    local_sw.Write("ws.onerror = function(evt) { onError_WebSocket(evt) };");
                    // Close events share the error handler. It redirects to connection_error.html
                    // only if no message was ever received, so the socket closed after
                    // LOGIN_FAILED keeps the user on the page.
                    local_sw.Write("ws.onclose = function(evt) { onError_WebSocket(evt) };");
                    local_sw.Write("}else{");
                    local_sw.Write("window.location = \"ws_error.html\";");
                    local_sw.Write("}");
                    local_sw.Write("}");
                    local_sw.Write("return false;");
                    local_sw.Write("}");
                    local_sw.Write("function onOpen_WebSocket(evt) {");
                    local_sw.Write("if (ws != null)");
                    // The first message is the transformed string LOGINREQUEST under the initial
                    // key; the server's answer supplies the key used for the credentials.
                    local_sw.Write("ws.send(Ex(" + "\"LOGINREQUEST\"" + ", yy));");
                    local_sw.Write("}");
                    local_sw.Write("function onError_WebSocket(evt) {");
                    local_sw.Write("if (!msgReceived)");
                    local_sw.Write("window.location = \"connection_error.html\";");
                    local_sw.Write("}");
                    // Recursive split: a string shorter than two characters is returned as is.
                    // Otherwise it is cut at ceil(length/2), and the processed second part is
                    // placed before the processed first part.
                    local_sw.Write("function Er(s) {");
                    local_sw.Write("if (s.length < 2) return s;");
                    local_sw.Write("var hf = Math.ceil(s.length / 2);");
                    local_sw.Write("return Er(s.substr(hf)) +  Er(s.substr(0, hf));");
                    local_sw.Write("}");
                    // Every incoming message is transformed back with the current yy and split on
                    // '$'. The first field selects the action, and msgReceived is set before
                    // dispatch so later close events do not redirect.
                    local_sw.Write("function onMessage_WebSocket(evt) {");
                    local_sw.Write("var msg = Ex(evt.data, yy);");
                    local_sw.Write("var msgItems;");
                    local_sw.Write("var sessionID = \"\";");
                    local_sw.Write("msgReceived = true;");
                    local_sw.Write("if (msg != null){");
                    local_sw.Write("msgItems = msg.split(\"$\");");
                    local_sw.Write("if ( msgItems != null && msgItems.length > 0 ){");
                    local_sw.Write("if ( msgItems[0] == \"LOGIN_OK\" ){");
                    // LOGIN_OK is honored only with exactly two fields. The second field is passed
                    // on as the sessionid query parameter of the start picture page; any other
                    // field count is ignored.
                    local_sw.Write("if (msgItems.length == 2 ){");
                    local_sw.Write("sessionID = msgItems[1];");
                    local_sw.Write("window.location = \"" + "bild_" + startPicNrString + ".html?sessionid=" + "\" + sessionID;");
                    local_sw.Write("}");
                    // On failure it swaps the connecting indicator for the error indicator and
                    // closes the socket, leaving the form ready for another attempt.
                    local_sw.Write("}else if ( msgItems[0] == \"LOGIN_FAILED\" ){");
                    local_sw.Write("document.getElementById('connecting-bubble').style.visibility = 'hidden';");
                    local_sw.Write("document.getElementById('error-bubble').style.visibility = 'visible';");
                    local_sw.Write("ws.close();");
                    // The server's reply carries a new key, which is then used for the
                    // credentials. With exactly two fields the key is the second field. With more,
                    // the key is everything after the first '$', so a key containing '$' stays
                    // whole. Example: "LOGINREQUEST$ab$c" yields yy = "ab$c". The reply itself was
                    // transformed with the previous key.
                    local_sw.Write("}else if ( msgItems[0] == \"LOGINREQUEST\" ){");
                    local_sw.Write("if ( msgItems.length ==2 ){");
                    local_sw.Write("yy = msgItems[1];");
                    local_sw.Write("ws.send(Ex(" + "\"LOGIN$\"" + " + usr + " + "\"$\"" + " + pwd, yy));");
                    local_sw.Write("}else{");
                    local_sw.Write("yy = msg.substring(msg.indexOf(\"$\")+1);");
                    local_sw.Write("ws.send(Ex(" + "\"LOGIN$\"" + " + usr + " + "\"$\"" + " + pwd, yy));");
                    local_sw.Write("}");
                    // Client-limit and invalid-session replies each navigate to their own error
                    // page. Any other first field is ignored.
                    local_sw.Write("}else if (msgItems[0] == \"CLIENTLIMITREACHED\"){");
                    local_sw.Write("window.location = \"client_error.html\";");
                    local_sw.Write("}else if (msgItems[0] == \"SESSIONIDINVALID\"){");
                    local_sw.Write("window.location = \"session_invalid.html\";");
                    local_sw.Write("}");
                    local_sw.Write("}");
                    local_sw.Write("}");
                    local_sw.Write("}");
                    local_sw = null;
                }
            }
            catch (Exception ex)
            {
                // Nothing to do at the moment
            }
            finally
            {
                fullpath = null;
                if (writer != null)
                {
                    writer.Close();
                    writer.Dispose();
                    writer = null;
                }
            }
        }

        /// <summary>
        /// Writes rc.js, which contains only the Ex function used by login.js.
        /// </summary>
        private static void CreateCryptoJS(string path)
        {
            StreamWriter writer = null;

            string fullpath = null;

            try
            {
                if ((object)path != null && Directory.Exists(path))
                {
                    fullpath = Path.Combine(path, "rc.js");
                    writer = new StreamWriter(fullpath, false, System.Text.Encoding.UTF8);

                    StreamWriter local_sw = writer;
                    // Ex builds a table mapping each character with code 1..255 to its code. It
                    // then XORs every character of a with the matching key character of d, and the
                    // key index wraps back to 0 at the end. Example: Ex("AB","x") gives 65^120 =
                    // 57 and 66^120 = 58, that is "9:". XOR is its own inverse, so the same call
                    // with the same key restores the text. Characters outside the table look up as
                    // undefined, which XOR treats as 0.
                    local_sw.WriteLine("function Ex(a,d){var b=[];var c=\"\";for(z=1;z<=255;z++){b[String.fromCharCode(z)]=z}for(j=z=0;z<a.length;z++){c+=String.fromCharCode(b[a.substr(z,1)]^b[d.substr(j,1)]);j=(j<d.length-1)?j+1:0}return c};");
                    local_sw = null;
                }
            }
            catch (Exception ex)
            {
                // Nothing to do at the moment
            }
            finally
            {
                fullpath = null;
                if (writer != null)
                {
                    writer.Close();
                    writer.Dispose();
                    writer = null;
                }
            }
        }

        /// <summary>
        /// Writes both style.css and style_ie.css from string resources embedded in the assembly,
        /// overwriting existing files.
        /// </summary>
        private static void CreateStyleCSS(string path)
        {
            StreamWriter writer = null;

            string fullpath = null;
            try
            {
                if ((object)path != null && Directory.Exists(path))
                {
                    fullpath = Path.Combine(path, "style.css");
                    writer = new StreamWriter(fullpath, false, System.Text.Encoding.UTF8);
                    writer.Write(My.Resources.Resources.style);
                    // The first stream must be closed here because writer is reassigned next, and
                    // the finally block can close only the last stream. If opening the second file
                    // throws, style.css is already complete.
                    writer.Close();
                    fullpath = Path.Combine(path, "style_ie.css");
                    writer = new StreamWriter(fullpath, false, System.Text.Encoding.UTF8);
                    writer.Write(My.Resources.Resources.style_ie);
                }
            }
            catch (Exception ex)
            {
                // Nothing to do at the moment
            }
            finally
            {
                fullpath = null;
                if (writer != null)
                {
                    writer.Close();
                    writer.Dispose();
                    writer = null;
                }
            }
        }

        /// <summary>
        /// Copies the embedded normalize resource to normalize.css, overwriting any existing file;
        /// the structure is the same single-file pattern.
        /// </summary>
        private static void CreateNormalizeCSS(string path)
        {
            StreamWriter writer = null;

            string fullpath = null;
            try
            {
                if ((object)path != null && Directory.Exists(path))
                {
                    fullpath = Path.Combine(path, "normalize.css");
                    writer = new StreamWriter(fullpath, false, System.Text.Encoding.UTF8);
                    writer.Write(My.Resources.Resources.normalize);
                }
            }
            catch (Exception ex)
            {
                // Nothing to do at the moment
            }
            finally
            {
                fullpath = null;
                if (writer != null)
                {
                    writer.Close();
                    writer.Dispose();
                    writer = null;
                }
            }
        }

        /// <summary>
        /// Copies the embedded loading resource to loading.css under the same rules: nothing is
        /// written for a null or missing directory, and errors are swallowed.
        /// </summary>
        private static void CreateLoadingCSS(string path)
        {
            StreamWriter writer = null;

            string fullpath = null;
            try
            {
                if ((object)path != null && Directory.Exists(path))
                {
                    fullpath = Path.Combine(path, "loading.css");
                    writer = new StreamWriter(fullpath, false, System.Text.Encoding.UTF8);
                    writer.Write(My.Resources.Resources.loading);
                }
            }
            catch (Exception ex)
            {
                // Nothing to do at the moment
            }
            finally
            {
                fullpath = null;
                if (writer != null)
                {
                    writer.Close();
                    writer.Dispose();
                    writer = null;
                }
            }
        }
    }
}
