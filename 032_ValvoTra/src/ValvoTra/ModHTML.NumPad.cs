/*
 * Writes a self-contained HTML page, numpad.html, into a given directory; the page holds an
 * on-screen numeric keypad whose embedded JavaScript edits a value handed over by a parent page.
 * The C# side only emits fixed text line by line through a UTF-8 StreamWriter, swallows any
 * exception and closes the writer in finally. In the page, init reads the start value, limits,
 * label texts, mode and divisor from jQuery data on the parent's #divNumpad element. On its first
 * run it builds a text box, two limit labels and sixteen canvas keys; later runs only refresh
 * them. Key presses edit the text box and updateMinMax recolours the limit labels, while
 * setNewValue checks the entry by mode ('date', 'time' or a plain number) before passing it to
 * obj.setPV and closing the dialog; setSize rescales the whole layout.
 */
using System;
using System.IO;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    static partial class ModHTML
    {
        /// <summary>
        /// Writes numpad.html into the directory given by path. When path is null or names no
        /// existing directory, nothing is written and no file is created. The file is rewritten in
        /// full on each call, and the method returns nothing, so a caller cannot tell whether
        /// writing succeeded.
        /// </summary>
        private static void CreateNumPad(string path)
        {
            // Declared before the try so the finally block can close it whether writing finished,
            // failed partway, or never began; in the last case it is still null.
            StreamWriter sw = null;
            // Holds the full path of the target file; it is only used to open the writer and is
            // cleared in finally.
            string fname = null;

            try
            {
                // Both tests are needed: Directory.Exists covers a missing folder, and the null
                // test keeps Path.Combine from receiving a null argument.
                if ((path != null) && Directory.Exists(path))
                {
                    // The file name is fixed, so each call replaces the same numpad.html in that
                    // folder.
                    fname = Path.Combine(path, "numpad.html");

                    // Passing false for append truncates any existing numpad.html rather than
                    // adding to it. Encoding.UTF8 makes the writer put a byte order mark at the
                    // start of the file.
                    sw = new StreamWriter(fname, false, System.Text.Encoding.UTF8);

                    // Everything from here to the closing html tag is written verbatim. The script
                    // relies on jQuery ($, .data, .css) and on jQuery UI key codes ($.ui.keyCode),
                    // and these must be defined when the page runs.
                    sw.WriteLine("<!DOCTYPE html>");
                    sw.WriteLine("<html>");
                    sw.WriteLine("<head>");
                    sw.WriteLine("      <title>Numpad</title>");
                    sw.WriteLine("</head>");
                    sw.WriteLine();
                    // The script block comes before the body, so its top-level code runs before
                    // the key host divs exist; the layout work is therefore inside init, which has
                    // to be called after the body has been parsed.
                    sw.WriteLine("<script type=\"text/javascript\">");
                    sw.WriteLine();
                    // These are parallel arrays: index i pairs a caption with the id of its host
                    // div, in row-major order for a four-column grid. For example, i = 7 is 'CLR'
                    // in row 1, column 3, counting from zero. The caption also acts as the command
                    // that btnPressed switches on, so renaming a caption changes what the key
                    // does.
                    sw.WriteLine("    var buttonTexts = new Array('7', '8', '9', 'BS', '4', '5', '6', 'CLR', '1', '2', '3', 'ESC', '-', '0', '.', 'OK');");
                    sw.WriteLine("    var buttonIDs = new Array('btn_7', 'btn_8', 'btn_9', 'btn_bs', 'btn_4', 'btn_5', 'btn_6', 'btn_clr', 'btn_1', 'btn_2', 'btn_3', 'btn_esc', 'btn_minus', 'btn_0', 'btn_point', 'btn_ok');");
                    // Stores the button objects under the same index as buttonIDs, so that setSize
                    // can resize each key later without searching the DOM again.
                    sw.WriteLine("    var buttons = new Array();");
                    // Page-wide state used by the functions below: init fills val, min, max, obj,
                    // mode, minTxt, maxTxt and divisor from the parent page. The flags firstClick
                    // and initialized, and each button's enabled and mouseDown, hold the strings
                    // 'true' and 'false' instead of booleans, so every test on them must compare
                    // against those strings.
                    sw.WriteLine("    var val = '0';");
                    sw.WriteLine("    var min = '0';");
                    sw.WriteLine("    var max = '0';");
                    sw.WriteLine("    var firstClick = 'true';");
                    sw.WriteLine("    var btnValue = null;");
                    // btnMinValue and btnMaxValue are the two limit labels. Their text is both
                    // shown and parsed, because checkDate, setNewValue and updateMinMax read the
                    // limits back from these labels.
                    sw.WriteLine("    var btnMinValue = null;");
                    sw.WriteLine("    var btnMaxValue = null;");
                    // Points to the key at index 14. init changes its caption between '.' and ':'
                    // by mode, and that caption decides which branch btnPressed takes.
                    sw.WriteLine("    var btnPoint = null;");
                    sw.WriteLine("    var obj = null;");
                    sw.WriteLine("    var mode = '';");
                    // The default of 60 is replaced by the value init reads. In checkTime, 100
                    // selects an hour-times-100 encoding with hours 0–23, and any other value
                    // selects total minutes; newTimeValue keeps the last result that passed
                    // checkTime.
                    sw.WriteLine("    var divisor = 60;");
                    sw.WriteLine("    var newTimeValue = 0;");
                    sw.WriteLine("    var minTxt = '';");
                    sw.WriteLine("    var maxTxt = '';");
                    // Makes init build the DOM only once. After the first call, init only reloads
                    // values into the elements that already exist.
                    sw.WriteLine("    var initialized = 'false';");
                    sw.WriteLine();
                    // Canvas-backed key. The canvas is kept in the closure variable canv, and
                    // 'that' captures the button itself, because the event handlers run with the
                    // canvas as this and still need the button's state. A button with enabled
                    // 'false' is drawn as a flat label, and one with 'true' as a pressable key.
                    sw.WriteLine("    var button = function(canvas){");
                    sw.WriteLine("        var canv;");
                    sw.WriteLine("        var that = this;");
                    sw.WriteLine("        this.text = '';");
                    sw.WriteLine("        this.font = '12pt sans-serif';");
                    sw.WriteLine("        this.enabled = 'false'");
                    sw.WriteLine("        this.bg_color = '#000000';");
                    sw.WriteLine("        this.fg_color = '#000000';");
                    sw.WriteLine("        this.mouseDown = 'false';");
                    sw.WriteLine();
                    // Runs once, right away, to keep the constructor's canvas argument. draw and
                    // resize then work on that canvas.
                    sw.WriteLine("        function constr(){");
                    sw.WriteLine("            canv = canvas;");
                    sw.WriteLine("        };constr();");
                    sw.WriteLine();
                    // Clears and repaints the whole canvas from the button's fields, so changes to
                    // text, colours or font appear only after draw is called. Enabled keys get the
                    // 'metallic_2' effect. While a key is held, its text moves 2.5px right and
                    // down and the effect is drawn 5px taller, which looks like a pressed key.
                    sw.WriteLine("        this.draw = function(){");
                    sw.WriteLine("            var context = canv.getContext('2d');");
                    sw.WriteLine("            var txtOffset = 0;");
                    sw.WriteLine("            var effectOffset = 0;");
                    sw.WriteLine();
                    sw.WriteLine("            context.clearRect(0, 0, canv.width, canv.height);");
                    sw.WriteLine();
                    sw.WriteLine("            if (this.enabled == 'true'){");
                    sw.WriteLine("                if (this.mouseDown == 'true'){");
                    sw.WriteLine("                    txtOffset = 2.5;");
                    sw.WriteLine("                    effectOffset = 5;");
                    sw.WriteLine("                }");
                    sw.WriteLine();
                    sw.WriteLine("                drawEffect(context, 'metallic_2', 0, 0, canv.width, canv.height + effectOffset, this.bg_color, this.bg_color);");
                    // Disabled buttons (the limit labels) get a plain fill in bg_color instead of
                    // the effect. This is why updateMinMax can highlight a label just by swapping
                    // its bg_color and fg_color.
                    sw.WriteLine("            }else{");
                    sw.WriteLine("                context.fillStyle = this.bg_color;");
                    sw.WriteLine("                context.fillRect(0,0,canv.width,canv.height);");
                    sw.WriteLine("            }");
                    sw.WriteLine();
                    // A button with null or empty text shows only its background. This happens,
                    // for example, when minTxt from the parent data is empty.
                    sw.WriteLine("            if (this.text != null &&  this.text.length > 0){");
                    sw.WriteLine("                context.fillStyle = this.fg_color;");
                    sw.WriteLine("                context.textBaseline = 'middle';");
                    sw.WriteLine("                context.font = this.font;");
                    // Key captions are centred and follow the press offset. Label text is
                    // right-aligned 2px from the edge and never moves.
                    sw.WriteLine("                if (this.enabled == 'true'){");
                    sw.WriteLine("                    context.textAlign = 'center';");
                    sw.WriteLine("                    context.fillText(this.text, (canv.width / 2) + txtOffset, (canv.height / 2) + txtOffset);");
                    sw.WriteLine("                }else{");
                    sw.WriteLine("                    context.textAlign = 'right';");
                    sw.WriteLine("                    context.fillText(this.text, canv.width -2, canv.height / 2);");
                    sw.WriteLine("                }");
                    sw.WriteLine("            }");
                    sw.WriteLine();
                    // The border flag is 'false' for labels and for a key being held, and 'true'
                    // for a key at rest. So a held key loses its raised border together with the
                    // shifted text.
                    sw.WriteLine("            if (this.enabled == 'false' || this.mouseDown == 'true')");
                    sw.WriteLine("                drawBorder(context, 'false', canvas.width, canvas.height);");
                    sw.WriteLine("            else");
                    sw.WriteLine("                drawBorder(context, 'true', canvas.width, canvas.height);");
                    sw.WriteLine("        }");
                    sw.WriteLine();
                    // A press counts only when the release follows a press on the same canvas:
                    // 'up' and 'touchup' act only while mouseDown is 'true', and 'out' clears it.
                    // Dragging off a key therefore cancels the press. Each state change redraws
                    // the key so its pressed look stays in step.
                    sw.WriteLine("        function mouseEvent(e, type){");
                    sw.WriteLine("            switch(type){");
                    sw.WriteLine("                case 'down':");
                    sw.WriteLine("                    that.mouseDown = 'true';");
                    sw.WriteLine("                    that.draw();");
                    sw.WriteLine("                    break;");
                    sw.WriteLine("                case 'up':");
                    sw.WriteLine("                    if (that.mouseDown == 'true'){");
                    sw.WriteLine("                        that.mouseDown = 'false';");
                    // The command runs before the redraw, so anything btnPressed does, such as
                    // closing the dialog on ESC or OK, happens while the key still shows as
                    // pressed until draw runs next.
                    sw.WriteLine("                        that.btnPressed();");
                    sw.WriteLine("                        that.draw();");
                    sw.WriteLine("                    }");
                    sw.WriteLine("                    break;");
                    sw.WriteLine("                case 'out':");
                    sw.WriteLine("                    that.mouseDown = 'false';");
                    sw.WriteLine("                    that.draw();");
                    sw.WriteLine("                    break;");
                    // preventDefault on touchstart stops the browser's default touch handling.
                    // Touch input then follows the same press-and-release path as the mouse,
                    // through touchdown and touchup.
                    sw.WriteLine("                case 'touchdown':");
                    sw.WriteLine("                    e.preventDefault();");
                    sw.WriteLine("                    that.mouseDown = 'true';");
                    sw.WriteLine("                    that.draw();");
                    sw.WriteLine("                    break;");
                    sw.WriteLine("                case 'touchup':");
                    sw.WriteLine("                    if (that.mouseDown == 'true'){");
                    sw.WriteLine("                        that.mouseDown = 'false';");
                    sw.WriteLine("                        that.btnPressed();");
                    sw.WriteLine("                        that.draw();");
                    sw.WriteLine("                    }");
                    sw.WriteLine("                    break;");
                    sw.WriteLine("            }");
                    sw.WriteLine("        }");
                    sw.WriteLine();
                    // Carries out the key's command, chosen by its caption. Digits fall through to
                    // default and are inserted as typed text. After every command, OK and ESC
                    // included, updateMinMax recolours the limit labels to match the current text.
                    // Returns false in all cases.
                    sw.WriteLine("        this.btnPressed = function(){");
                    sw.WriteLine("            if (that.text != null && that.text.length > 0){");
                    sw.WriteLine("                switch(that.text){");
                    sw.WriteLine("                    case 'OK':");
                    // OK commits only after setNewValue's checks pass. If they fail, the dialog
                    // stays open and the highlighted limit labels show which bound was broken.
                    sw.WriteLine("                        setNewValue();");
                    sw.WriteLine("                        break;");
                    sw.WriteLine("                    case 'ESC':");
                    sw.WriteLine("                        numpad.dialog('close');");
                    sw.WriteLine("                        break;");
                    // Resets the entry to '0' and selects that single character, so the next digit
                    // replaces it. For example, after CLR, pressing 5 gives '5' and not '05'.
                    sw.WriteLine("                    case 'CLR':");
                    sw.WriteLine("                        firstClick = 'true';");
                    sw.WriteLine("                        var txtBox = document.getElementById(\"txtValue\");");
                    sw.WriteLine("                        if (txtBox != null){");
                    sw.WriteLine("                            txtBox.value = '0';");
                    sw.WriteLine("                            txtBox.selectionStart = 0;");
                    sw.WriteLine("                            txtBox.selectionEnd = 1;");
                    sw.WriteLine("                        }");
                    sw.WriteLine("                        firstClick = 'true';");
                    sw.WriteLine("                        break;");
                    // Backspace. With no selection, it deletes the character before the caret:
                    // '123' with the caret at 3 becomes '12' with the caret at 2. With a
                    // selection, it deletes the selected range: '1234' with 1..3 selected becomes
                    // '14' with the caret at 1. With the caret at 0 and no selection, nothing
                    // changes.
                    sw.WriteLine("                    case 'BS':");
                    sw.WriteLine("                        var txtBox = document.getElementById(\"txtValue\");");
                    sw.WriteLine("                        var selStart = txtBox.selectionStart;");
                    sw.WriteLine("                        var selEnd = txtBox.selectionEnd;");
                    sw.WriteLine("                        var tmp = '';");
                    sw.WriteLine();
                    sw.WriteLine("                        if (selStart == selEnd){");
                    sw.WriteLine("                            if (selStart > 0){");
                    sw.WriteLine("                                var str1 = txtBox.value.substring(0, selStart - 1);");
                    sw.WriteLine("                                var str2 = txtBox.value.substring(selStart);");
                    sw.WriteLine("                                tmp = str1 + str2;");
                    sw.WriteLine("                                txtBox.value = tmp;");
                    sw.WriteLine();
                    sw.WriteLine("                                txtBox.selectionStart = selStart - 1;");
                    sw.WriteLine("                                txtBox.selectionEnd = selStart - 1;");
                    sw.WriteLine("                            }");
                    sw.WriteLine("                        }else if (selStart < selEnd){");
                    sw.WriteLine("                            var str1 = txtBox.value.substring(0, selStart);");
                    sw.WriteLine("                            var str2 = txtBox.value.substring(selEnd);");
                    sw.WriteLine("                            tmp = str1 + str2;");
                    sw.WriteLine("                            txtBox.value = tmp;");
                    sw.WriteLine();
                    sw.WriteLine("                            txtBox.selectionStart = selStart;");
                    sw.WriteLine("                            txtBox.selectionEnd = selStart;");
                    sw.WriteLine("                        }");
                    sw.WriteLine("                        if (txtBox.value.length == 0)");
                    sw.WriteLine("                            firstClick = 'true';");
                    sw.WriteLine("                        break;");
                    // The '-' key flips a leading minus sign and '.' appends a decimal point. The
                    // ':' case can only be reached after init has relabelled the point key in time
                    // mode.
                    sw.WriteLine("                    case '-':");
                    sw.WriteLine("                        toggleSign();");
                    sw.WriteLine("                        break;");
                    sw.WriteLine("                    case '.':");
                    sw.WriteLine("                        setDecimalSeparator();");
                    sw.WriteLine("                        break;");
                    sw.WriteLine("                    case ':':");
                    sw.WriteLine("                        setColon();");
                    sw.WriteLine("                        break;");
                    // Inserts the caption at the caret, or replaces the selection with it, then
                    // places the caret just after it. For example, '12' with the caret at 1 and
                    // key 5 pressed gives '152' with the caret at 2. The caret moves by exactly
                    // one because every digit caption is a single character.
                    sw.WriteLine("                    default:");
                    sw.WriteLine("                        var txtBox = document.getElementById(\"txtValue\");");
                    sw.WriteLine("                        if (txtBox != null){");
                    sw.WriteLine("                            var selStart = txtBox.selectionStart;");
                    sw.WriteLine("                            var selEnd = txtBox.selectionEnd;");
                    sw.WriteLine("                            var tmp = '';");
                    sw.WriteLine();
                    sw.WriteLine("                            if (selStart == selEnd){");
                    sw.WriteLine("                                var str1 = txtBox.value.substring(0, selStart);");
                    sw.WriteLine("                                var str2 = txtBox.value.substring(selStart);");
                    sw.WriteLine("                                tmp = str1 + that.text + str2;");
                    sw.WriteLine("                                txtBox.value = tmp;");
                    sw.WriteLine("                            }else if (selStart < selEnd){");
                    sw.WriteLine("                                var str1 = txtBox.value.substring(0, selStart);");
                    sw.WriteLine("                                var str2 = txtBox.value.substring(selEnd);");
                    sw.WriteLine("                                tmp = str1 + that.text + str2;");
                    sw.WriteLine("                                txtBox.value = tmp;");
                    sw.WriteLine("                            }");
                    sw.WriteLine("                            txtBox.selectionStart = selStart + 1;");
                    sw.WriteLine("                            txtBox.selectionEnd = selStart + 1;");
                    sw.WriteLine("                            firstClick = 'false';");
                    sw.WriteLine("                        }");
                    sw.WriteLine("                        break;");
                    sw.WriteLine("                }");
                    sw.WriteLine();
                    // Runs after every key, so the limit labels always reflect the text as it is
                    // after this press.
                    sw.WriteLine("                updateMinMax();");
                    sw.WriteLine();
                    sw.WriteLine("            }");
                    sw.WriteLine("            return false;");
                    sw.WriteLine("        }");
                    sw.WriteLine();
                    sw.WriteLine();
                    // Sizes of zero or less are ignored and the button is left as it was. Setting
                    // a canvas's width or height clears its bitmap, which is why draw runs right
                    // after the new size and font are set.
                    sw.WriteLine("        this.resize = function(w, h, ft){");
                    sw.WriteLine("            if (w > 0 && h > 0){");
                    sw.WriteLine("                canv.width = w;");
                    sw.WriteLine("                canv.height = h;");
                    sw.WriteLine("                this.font = ft;");
                    sw.WriteLine("                this.draw();");
                    sw.WriteLine("            }");
                    sw.WriteLine("        }");
                    sw.WriteLine();
                    // These thin wrappers give each event type its own handler. mouseEvent uses
                    // 'that' and not this, so it works whichever object the browser passes as
                    // this.
                    sw.WriteLine("        this.mousedown = function(e){mouseEvent(e,'down')};");
                    sw.WriteLine("        this.mouseup = function(e){mouseEvent(e,'up')};");
                    sw.WriteLine("        this.mouseout = function(e){mouseEvent(e,'out')};");
                    sw.WriteLine("        this.touchdown = function(e){mouseEvent(e,'touchdown')};");
                    sw.WriteLine("        this.touchup = function(e){mouseEvent(e,'touchup')};");
                    sw.WriteLine();
                    sw.WriteLine("    };");
                    sw.WriteLine();
                    // Mouse events are attached through on* properties, which replace any earlier
                    // handler on that canvas. Touch events use addEventListener, which adds a
                    // handler on top of any existing ones. The canvas passed here should be the
                    // one given to the constructor, because mouseEvent redraws on that canvas and
                    // not on the event target.
                    sw.WriteLine("    button.prototype.addMouseEventHandler = function(canv){");
                    sw.WriteLine("        canv.onmousedown = this.mousedown;");
                    sw.WriteLine("        canv.onmouseup = this.mouseup;");
                    sw.WriteLine("        canv.onmouseout = this.mouseout;");
                    sw.WriteLine("        canv.addEventListener('touchstart', this.touchdown, false);");
                    sw.WriteLine("        canv.addEventListener('touchend', this.touchup, false);");
                    sw.WriteLine("    }");
                    sw.WriteLine();
                    // Prepares the keypad for one use. It reads its inputs from the parent page
                    // each time, so the same page can be reopened with a new value, new limits or
                    // a new mode. The first call builds the elements; later calls only reset their
                    // contents.
                    sw.WriteLine("    function init(){");
                    sw.WriteLine("        var x = 0;");
                    sw.WriteLine("        var y = 0;");
                    sw.WriteLine("        var btnWidth = 40;");
                    sw.WriteLine("        var btnHeight = 30;");
                    sw.WriteLine("        var div = null;");
                    sw.WriteLine("        var canvas = null;");
                    sw.WriteLine("        var btn = null;");
                    sw.WriteLine("        var txtBox = null;");
                    sw.WriteLine();
                    // window.parent means this page runs inside a frame of the page that owns
                    // #divNumpad. The browser allows these calls only when both pages share the
                    // same origin. The leading '' + turns val, min and max into strings.
                    sw.WriteLine("        val = '' + window.parent.$('#divNumpad').data('value');");
                    sw.WriteLine("        min = '' + window.parent.$('#divNumpad').data('minValue');");
                    sw.WriteLine("        max = '' + window.parent.$('#divNumpad').data('maxValue');");
                    sw.WriteLine("        obj = window.parent.$('#divNumpad').data('obj');");
                    sw.WriteLine("        mode = window.parent.$('#divNumpad').data('mode');");
                    sw.WriteLine("        minTxt = window.parent.$('#divNumpad').data('minTxt');");
                    sw.WriteLine("        maxTxt = window.parent.$('#divNumpad').data('maxTxt');");
                    sw.WriteLine("        divisor = window.parent.$('#divNumpad').data('divisor');");
                    sw.WriteLine();
                    // Resets the first-key state each time the pad is opened.
                    sw.WriteLine("        firstClick = 'true';");
                    sw.WriteLine();
                    sw.WriteLine("        if (initialized == 'false'){");
                    sw.WriteLine("            initialized = 'true';");
                    sw.WriteLine();
                    // The value box takes the top 20px across the full 160px, which is four key
                    // widths of 40px. Its input is created here and has the id 'txtValue', which
                    // every other function uses to look it up.
                    sw.WriteLine("            div = document.getElementById(\"btn_value\");");
                    sw.WriteLine("            div.style.left = '0px';");
                    sw.WriteLine("            div.style.top = '0px';");
                    sw.WriteLine("            div.style.width = '160px';");
                    sw.WriteLine("            div.style.height = '20px';");
                    sw.WriteLine("            txtBox = document.createElement('input');");
                    sw.WriteLine("            txtBox.id = 'txtValue';");
                    sw.WriteLine("            txtBox.type = 'text';");
                    sw.WriteLine("            txtBox.style.width = '100%';");
                    sw.WriteLine("            txtBox.style.height = '100%';");
                    sw.WriteLine("            txtBox.style.backgroundColor = '#000000';");
                    sw.WriteLine("            txtBox.style.color = '#00FF00';");
                    sw.WriteLine("            txtBox.style.font = 'bold 10pt sans-serif';");
                    sw.WriteLine("            txtBox.style.textAlign = 'right';");
                    // Filters physical keys in the text box. Main-row digits (codes 48–57) and
                    // numeric-keypad digits (96–105) always pass, and Backspace, Delete, Left,
                    // Right and Enter also pass. Numpad minus and key code 189 toggle the sign,
                    // and Period appends a decimal point; each of these returns false so the key's
                    // own character is not typed. Any other key is blocked.
                    sw.WriteLine("            txtBox.onkeydown = function(e){");
                    sw.WriteLine("                                    if (!((e.keyCode >= 48 && e.keyCode <= 57) || (e.keyCode >= 96 && e.keyCode <= 105))){");
                    sw.WriteLine("                                        switch (e.keyCode){");
                    sw.WriteLine("                                            case $.ui.keyCode.BACKSPACE:");
                    sw.WriteLine("                                                break;");
                    sw.WriteLine("                                            case $.ui.keyCode.DELETE:");
                    sw.WriteLine("                                                break;");
                    sw.WriteLine("                                            case $.ui.keyCode.NUMPAD_SUBTRACT:");
                    sw.WriteLine("                                                toggleSign();");
                    sw.WriteLine("                                                return false;");
                    sw.WriteLine("                                                break;");
                    sw.WriteLine("                                            case 189:");
                    sw.WriteLine("                                                toggleSign();");
                    sw.WriteLine("                                                return false;");
                    sw.WriteLine("                                                break;");
                    sw.WriteLine("                                            case $.ui.keyCode.PERIOD:");
                    sw.WriteLine("                                                setDecimalSeparator();");
                    sw.WriteLine("                                                return false;");
                    sw.WriteLine("                                                break;");
                    sw.WriteLine("                                            case $.ui.keyCode.LEFT:");
                    sw.WriteLine("                                                break;");
                    sw.WriteLine("                                            case $.ui.keyCode.RIGHT:");
                    sw.WriteLine("                                                break;");
                    sw.WriteLine("                                            case $.ui.keyCode.ENTER:");
                    sw.WriteLine("                                                break;");
                    sw.WriteLine("                                            default:");
                    sw.WriteLine("                                                return false;");
                    sw.WriteLine("                                        }");
                    sw.WriteLine("                                    }");
                    sw.WriteLine("                                };");
                    sw.WriteLine("            div.appendChild(txtBox);");
                    sw.WriteLine();
                    // The two limit labels sit side by side under the value box, each 80px wide
                    // (two keys) and 20px high. They are created disabled, so they are drawn as
                    // flat text; the minimum is shown in yellow on the left and the maximum in red
                    // on the right.
                    sw.WriteLine("            div = document.getElementById(\"btn_min\");");
                    sw.WriteLine("            div.style.left = '0px';");
                    sw.WriteLine("            div.style.top = '20px';");
                    sw.WriteLine("            div.style.width = '80px';");
                    sw.WriteLine("            div.style.height = '20px';");
                    sw.WriteLine("            canvas = document.createElement('canvas');");
                    sw.WriteLine("            canvas.width = btnWidth * 2;");
                    sw.WriteLine("            canvas.height = 20;");
                    sw.WriteLine("            btnMinValue = new button(canvas);");
                    sw.WriteLine("            btnMinValue.fg_color = '#FFFF00';");
                    sw.WriteLine("            btnMinValue.font = 'bold 8pt sans-serif';");
                    sw.WriteLine("            btnMinValue.enabled = 'false';");
                    sw.WriteLine("            div.appendChild(canvas);");
                    sw.WriteLine();
                    sw.WriteLine("            div = document.getElementById(\"btn_max\");");
                    sw.WriteLine("            div.style.left = '80px';");
                    sw.WriteLine("            div.style.top = '20px';");
                    sw.WriteLine("            div.style.width = '80px';");
                    sw.WriteLine("            div.style.height = '20px';");
                    sw.WriteLine("            canvas = document.createElement('canvas');");
                    sw.WriteLine("            canvas.width = btnWidth * 2;");
                    sw.WriteLine("            canvas.height = 20;");
                    sw.WriteLine("            btnMaxValue = new button(canvas);");
                    sw.WriteLine("            btnMaxValue.fg_color = '#FF0000';");
                    sw.WriteLine("            btnMaxValue.font = 'bold 8pt sans-serif';");
                    sw.WriteLine("            btnMaxValue.enabled = 'false';");
                    sw.WriteLine("            div.appendChild(canvas);");
                    sw.WriteLine();
                    // Places the sixteen keys in four rows of four below the 40px header. For
                    // example, i = 6 gives x = 2 and y = 1, so the key sits at left 80px and top
                    // 70px. The grid ends at 40 + 4 × 30 = 160px.
                    sw.WriteLine("            for (var i = 0; i < buttonIDs.length; i++){");
                    sw.WriteLine("                x = i % 4;");
                    sw.WriteLine("                y = Math.floor(i / 4);");
                    sw.WriteLine();
                    sw.WriteLine("                div = document.getElementById(buttonIDs[i]);");
                    sw.WriteLine("                div.style.left = (x * btnWidth) + 'px';");
                    sw.WriteLine("                div.style.top = 40 + (y * btnHeight) + 'px';");
                    sw.WriteLine("                div.style.width = btnWidth + 'px';");
                    sw.WriteLine("                div.style.height = btnHeight + 'px';");
                    sw.WriteLine("                canvas = document.createElement('canvas');");
                    sw.WriteLine("                canvas.width = btnWidth;");
                    sw.WriteLine("                canvas.height = btnHeight;");
                    sw.WriteLine("                btn = new button(canvas);");
                    sw.WriteLine("                btn.text = buttonTexts[i];");
                    sw.WriteLine();
                    // The point key is kept so that later calls to init can relabel it without
                    // searching the buttons array again.
                    sw.WriteLine("                if (buttonIDs[i] == 'btn_point')");
                    sw.WriteLine("                    btnPoint = btn;");
                    sw.WriteLine();
                    // Index 7 (CLR) is orange, index 15 (OK) is green, and all other keys share a
                    // light grey. Indices 3, 7, 11 and 15 form the right-hand column (BS, CLR,
                    // ESC, OK), whose longer captions use an 8pt font.
                    sw.WriteLine("                switch (i){");
                    sw.WriteLine("                    case 7:");
                    sw.WriteLine("                        btn.bg_color = '#FFA500';");
                    sw.WriteLine("                        break;");
                    sw.WriteLine("                    case 15:");
                    sw.WriteLine("                        btn.bg_color = '#008000';");
                    sw.WriteLine("                        break;");
                    sw.WriteLine("                    default:");
                    sw.WriteLine("                        btn.bg_color = '#ECE9D8';");
                    sw.WriteLine("                        break;");
                    sw.WriteLine("                }");
                    sw.WriteLine("                if (i == 3 || i == 7 || i == 11 || i == 15)");
                    sw.WriteLine("                    btn.font = '8pt sans-serif';");
                    sw.WriteLine();
                    // A key becomes pressable only when enabled is 'true'. It is drawn once here
                    // so it shows before any event, and it is stored in buttons[i] for setSize.
                    sw.WriteLine("                btn.enabled = 'true';");
                    sw.WriteLine("                btn.draw();");
                    sw.WriteLine("                btn.addMouseEventHandler(canvas);");
                    sw.WriteLine("                div.appendChild(canvas);");
                    sw.WriteLine();
                    sw.WriteLine("                buttons[i] = btn;");
                    sw.WriteLine("            }");
                    // On later calls, only the existing input needs to be found; the other
                    // elements are reached through the page-level button variables.
                    sw.WriteLine("        }else{");
                    sw.WriteLine("            txtBox = document.getElementById(\"txtValue\");");
                    sw.WriteLine("        }");
                    sw.WriteLine();
                    // The caption is set on every call because the mode can change between
                    // openings. Since btnPressed switches on the caption, ':' sends time-mode
                    // presses to setColon, and '.' sends them to setDecimalSeparator.
                    sw.WriteLine("        if (mode == 'time')");
                    sw.WriteLine("            btnPoint.text = ':';");
                    sw.WriteLine("        else");
                    sw.WriteLine("            btnPoint.text = '.';");
                    sw.WriteLine("        btnPoint.draw();");
                    sw.WriteLine();
                    // Loads the value with all of it selected, so the first digit typed or pressed
                    // replaces the whole old value.
                    sw.WriteLine("        if (txtBox != null){");
                    sw.WriteLine("            txtBox.value = val;");
                    sw.WriteLine("            txtBox.selectionStart = 0;");
                    sw.WriteLine("            txtBox.selectionEnd = txtBox.value.length;");
                    sw.WriteLine("        }");
                    // Resets the label texts and their normal colours, which clears any highlight
                    // that updateMinMax left from the last use of the pad.
                    sw.WriteLine("        btnMinValue.text = minTxt;");
                    sw.WriteLine("        btnMaxValue.text = maxTxt;");
                    sw.WriteLine("        btnMinValue.bg_color = '#000000';");
                    sw.WriteLine("        btnMaxValue.bg_color = '#000000';");
                    sw.WriteLine("        btnMinValue.fg_color = '#FFFF00';");
                    sw.WriteLine("        btnMaxValue.fg_color = '#FF0000';");
                    sw.WriteLine("        btnMinValue.draw();");
                    sw.WriteLine("        btnMaxValue.draw();");
                    sw.WriteLine();
                    sw.WriteLine("    }");
                    sw.WriteLine();
                    // Adds a leading '-' or removes it: '12' becomes '-12', and pressing again
                    // gives '12'. It does nothing in date mode or when the box is empty.
                    sw.WriteLine("    function toggleSign(){");
                    sw.WriteLine("                        var txtBox = document.getElementById(\"txtValue\");");
                    sw.WriteLine("                        if (txtBox != null){");
                    sw.WriteLine("                            if (txtBox.value != null && txtBox.value.length > 0 && mode != 'date'){");
                    sw.WriteLine("                                if (txtBox.value[0] == '-')");
                    sw.WriteLine("                                    txtBox.value = txtBox.value.substring(1);");
                    sw.WriteLine("                                else");
                    sw.WriteLine("                                    txtBox.value = '-' + txtBox.value;");
                    sw.WriteLine("                            }");
                    sw.WriteLine("                        }");
                    sw.WriteLine("    }");
                    sw.WriteLine();
                    // Appends '.' at the end of the text, whatever the caret position, and only if
                    // there is no '.' yet. For example, '3' becomes '3.', and further presses
                    // change nothing.
                    sw.WriteLine("    function setDecimalSeparator(){");
                    sw.WriteLine("                        var txtBox = document.getElementById(\"txtValue\");");
                    sw.WriteLine("                        if (txtBox != null){");
                    sw.WriteLine("                            if (txtBox.value != null && txtBox.value.indexOf('.') < 0)");
                    sw.WriteLine("                                txtBox.value = txtBox.value + '.';");
                    sw.WriteLine("                        }");
                    sw.WriteLine("    }");
                    sw.WriteLine();
                    // Works the same way as setDecimalSeparator but with ':', so '1' becomes '1:'
                    // and a second colon is never added.
                    sw.WriteLine("    function setColon(){");
                    sw.WriteLine("                        var txtBox = document.getElementById(\"txtValue\");");
                    sw.WriteLine("                        if (txtBox != null){");
                    sw.WriteLine("                            if (txtBox.value != null && txtBox.value.indexOf(':') < 0)");
                    sw.WriteLine("                                txtBox.value = txtBox.value + ':';");
                    sw.WriteLine("                        }");
                    sw.WriteLine("    }");
                    sw.WriteLine();
                    // Commits the entry if it passes the check for the current mode, then closes
                    // the dialog. It does nothing when the box is empty, and any failed check
                    // leaves the dialog open with the value unchanged. obj comes from the parent's
                    // data and must provide setPV.
                    sw.WriteLine("        function setNewValue(){");
                    sw.WriteLine("            var txtBox;");
                    sw.WriteLine("            txtBox = document.getElementById(\"txtValue\");");
                    sw.WriteLine();
                    sw.WriteLine("            if (txtBox != null && txtBox.value != null && txtBox.value.length > 0){");
                    sw.WriteLine("                        switch (mode){");
                    // Date entries in the form day.month are zero-padded and joined. For example,
                    // '5.3' is sent as '0503', and '12.11' as '1211'.
                    sw.WriteLine("                            case 'date':");
                    sw.WriteLine("                                if (checkDate() == 0){");
                    sw.WriteLine("                                    var day = txtBox.value.substring(0, txtBox.value.indexOf('.'));");
                    sw.WriteLine("                                    var month = txtBox.value.substring(txtBox.value.indexOf('.') + 1);");
                    sw.WriteLine("                                    if (day.length < 2)");
                    sw.WriteLine("                                        day = '0' + day;");
                    sw.WriteLine("                                    if (month.length < 2)");
                    sw.WriteLine("                                        month = '0' + month;");
                    sw.WriteLine("                                    obj.setPV(day + month);");
                    sw.WriteLine("                                    numpad.dialog('close');");
                    sw.WriteLine("                                }");
                    sw.WriteLine("                                break;");
                    sw.WriteLine();
                    // checkTime has already stored the encoded number in newTimeValue, so a number
                    // is passed here, not the text.
                    sw.WriteLine("                            case 'time':");
                    sw.WriteLine("                                if (checkTime() == 0){");
                    sw.WriteLine("                                    obj.setPV(newTimeValue);");
                    sw.WriteLine("                                    numpad.dialog('close');");
                    sw.WriteLine("                                }");
                    sw.WriteLine("                                break;");
                    sw.WriteLine();
                    sw.WriteLine("                            default:");
                    // For plain numbers the range check is inclusive and uses parseFloat on both
                    // the text and the label texts. For example, '12.5' against limits '0' and
                    // '100' passes, and the raw string '12.5' is passed on. If any of the three
                    // values is not a number, the comparisons are false and nothing is committed.
                    sw.WriteLine("                                if ((parseFloat(txtBox.value) >= parseFloat(btnMinValue.text)) && (parseFloat(txtBox.value) <= parseFloat(btnMaxValue.text))){");
                    sw.WriteLine("                                    obj.setPV(txtBox.value);");
                    sw.WriteLine("                                    numpad.dialog('close');");
                    sw.WriteLine("                                }");
                    sw.WriteLine("                                break;");
                    sw.WriteLine("                        }");
                    sw.WriteLine("            }");
                    sw.WriteLine("        }");
                    sw.WriteLine();
                    // Checks a day.month entry. It returns 0 if the entry is valid, -1 if it is
                    // before the minimum, -2 if it is after the maximum, and -3 if it is malformed
                    // or not a real date. Because indexOf('.') > 0 is required, the separator must
                    // be present and must not be the first character. The limits are parsed in the
                    // same format from the two label texts.
                    sw.WriteLine("        function checkDate(){");
                    sw.WriteLine("            var txt = '';");
                    sw.WriteLine("            var day;");
                    sw.WriteLine("            var month;");
                    sw.WriteLine("            var minDay;");
                    sw.WriteLine("            var minMonth;");
                    sw.WriteLine("            var maxDay;");
                    sw.WriteLine("            var maxMonth;");
                    sw.WriteLine("            var txtBox;");
                    sw.WriteLine();
                    sw.WriteLine("            txtBox = document.getElementById(\"txtValue\");");
                    sw.WriteLine();
                    sw.WriteLine("            if (txtBox != null && txtBox.value != null && txtBox.value.length > 0){");
                    sw.WriteLine("                txt = txtBox.value;");
                    sw.WriteLine("                if (txt.indexOf('.') > 0){");
                    sw.WriteLine("                    day = parseInt(txt.substring(0, txt.indexOf('.')));");
                    sw.WriteLine("                    month = parseInt(txt.substring(txt.indexOf('.') + 1));");
                    sw.WriteLine();
                    sw.WriteLine("                    txt = btnMinValue.text;");
                    sw.WriteLine("                    minDay = parseInt(txt.substring(0, txt.indexOf('.')));");
                    sw.WriteLine("                    minMonth = parseInt(txt.substring(txt.indexOf('.') + 1));");
                    sw.WriteLine();
                    sw.WriteLine("                    txt = btnMaxValue.text;");
                    sw.WriteLine("                    maxDay = parseInt(txt.substring(0, txt.indexOf('.')));");
                    sw.WriteLine("                    maxMonth = parseInt(txt.substring(txt.indexOf('.') + 1));");
                    sw.WriteLine();
                    // Checks the day against the month's length, with February allowed up to 29
                    // since no year is known. A month that is NaN matches none of the numbered
                    // cases, so it reaches default, where it is rejected.
                    sw.WriteLine("                    switch (month){");
                    sw.WriteLine("                        case 2:");
                    sw.WriteLine("                            if (day <= 0 || day > 29)");
                    sw.WriteLine("                                return -3;");
                    sw.WriteLine("                            break;");
                    sw.WriteLine("                        case 4:");
                    sw.WriteLine("                        case 6:");
                    sw.WriteLine("                        case 9:");
                    sw.WriteLine("                        case 11:");
                    sw.WriteLine("                            if (day <= 0 || day > 30)");
                    sw.WriteLine("                                return -3;");
                    sw.WriteLine("                            break;");
                    sw.WriteLine("                        default:");
                    sw.WriteLine("                            if (day <= 0 || day > 31 || isNaN(month))");
                    sw.WriteLine("                                return -3;");
                    sw.WriteLine("                            break;");
                    sw.WriteLine("                    }");
                    sw.WriteLine();
                    // The month is compared first and the day only when the months match. For
                    // example, with a minimum of '1.3', the entry '28.2' returns -1 because month
                    // 2 is before month 3.
                    sw.WriteLine("                    if ((month < minMonth) || ((month == minMonth) && (day < minDay)))");
                    sw.WriteLine("                        return -1;");
                    sw.WriteLine("                    if ((month > maxMonth) || ((month == maxMonth) && (day > maxDay)))");
                    sw.WriteLine("                        return -2;");
                    sw.WriteLine();
                    sw.WriteLine("                    return 0;");
                    sw.WriteLine("                }");
                    sw.WriteLine("            }");
                    sw.WriteLine("            return -3;");
                    sw.WriteLine("        }");
                    sw.WriteLine();
                    // Checks an h:mm entry and encodes it, using the same return codes as
                    // checkDate. The sign is handled separately, so '-0:30' works: parseInt gives
                    // -0 for the hour, which is flipped to 0, then 30 is computed and negated to
                    // -30. With divisor 100, '7:05' gives 705 and hours must be 0–23; otherwise
                    // '1:30' gives 90 minutes and hours may be up to 99.
                    sw.WriteLine("        function checkTime(){");
                    sw.WriteLine("            var txt = '';");
                    sw.WriteLine("            var hour;");
                    sw.WriteLine("            var minute;");
                    sw.WriteLine("            var absValue;");
                    sw.WriteLine("            var negative = 'false';");
                    sw.WriteLine("            var txtBox;");
                    sw.WriteLine();
                    sw.WriteLine("            txtBox = document.getElementById(\"txtValue\");");
                    sw.WriteLine();
                    sw.WriteLine("            if (txtBox != null && txtBox.value != null && txtBox.value.length > 0){");
                    sw.WriteLine("                txt = txtBox.value;");
                    sw.WriteLine("                if (txt.indexOf(':') > 0){");
                    sw.WriteLine("                    hour = parseInt(txt.substring(0, txt.indexOf(':')));");
                    sw.WriteLine("                    minute = parseInt(txt.substring(txt.indexOf(':') + 1));");
                    sw.WriteLine();
                    // The hour is made non-negative here so the range tests and the encoding work
                    // on the size of the value; the sign is put back after encoding.
                    sw.WriteLine("                    if (txt[0] == '-'){");
                    sw.WriteLine("                        hour *= -1;");
                    sw.WriteLine("                        negative = 'true';");
                    sw.WriteLine("                    }");
                    sw.WriteLine();
                    sw.WriteLine("                    if (divisor == 100){");
                    sw.WriteLine("                        if (isNaN(minute) || hour < 0 || hour > 23 || minute < 0 || minute > 59)");
                    sw.WriteLine("                            return -3;");
                    sw.WriteLine("                        absValue = hour * 100 + minute;");
                    sw.WriteLine("                    }else{");
                    sw.WriteLine("                        if (isNaN(minute) || hour < - 99 || hour > 99 || minute < 0 || minute > 59)");
                    sw.WriteLine("                            return -3;");
                    sw.WriteLine("                        absValue = hour * 60 + minute;");
                    sw.WriteLine("                    }");
                    sw.WriteLine();
                    sw.WriteLine("                    if (negative == 'true')");
                    sw.WriteLine("                        absValue *= -1;");
                    sw.WriteLine();
                    // min and max are the strings read by init. Comparing a number with a string
                    // in JavaScript converts the string to a number first, so these are numeric
                    // bounds in the same encoding chosen by divisor.
                    sw.WriteLine("                    if (absValue < min)");
                    sw.WriteLine("                        return -1;");
                    sw.WriteLine();
                    sw.WriteLine("                    if (absValue > max)");
                    sw.WriteLine("                        return -2;");
                    sw.WriteLine();
                    // This is set only on success, so setNewValue never sends a value that failed
                    // the check.
                    sw.WriteLine("                    newTimeValue = absValue;");
                    sw.WriteLine();
                    sw.WriteLine("                    return 0;");
                    sw.WriteLine("                }");
                    sw.WriteLine("            }");
                    sw.WriteLine("            return -3;");
                    sw.WriteLine("        }");
                    sw.WriteLine();
                    // Highlights the limit that the current text breaks. A label is inverted (its
                    // colour becomes the background and the text turns black) when the value is
                    // out of range on that side. In date and time modes, the -3 code for malformed
                    // input highlights both labels. Both labels are redrawn at the end so the
                    // change shows at once.
                    sw.WriteLine("        function updateMinMax(){");
                    sw.WriteLine("                switch (mode){");
                    sw.WriteLine("                    case 'date':");
                    sw.WriteLine("                        var result = checkDate();");
                    sw.WriteLine("                        if (result == -3 || result == -1){");
                    sw.WriteLine("                            btnMinValue.bg_color = '#FFFF00';");
                    sw.WriteLine("                            btnMinValue.fg_color = '#000000';");
                    sw.WriteLine("                        }else{");
                    sw.WriteLine("                            btnMinValue.bg_color = '#000000';");
                    sw.WriteLine("                            btnMinValue.fg_color = '#FFFF00';");
                    sw.WriteLine("                        }");
                    sw.WriteLine();
                    sw.WriteLine("                        if (result == -3 || result == -2){");
                    sw.WriteLine("                            btnMaxValue.bg_color = '#FF0000';");
                    sw.WriteLine("                            btnMaxValue.fg_color = '#000000';");
                    sw.WriteLine("                        }else{");
                    sw.WriteLine("                            btnMaxValue.bg_color = '#000000';");
                    sw.WriteLine("                            btnMaxValue.fg_color = '#FF0000';");
                    sw.WriteLine("                        }");
                    sw.WriteLine();
                    sw.WriteLine("                        break;");
                    sw.WriteLine();
                    sw.WriteLine("                    case 'time':");
                    sw.WriteLine("                        var result = checkTime();");
                    sw.WriteLine("                        if (result == -3 || result == -1){");
                    sw.WriteLine("                            btnMinValue.bg_color = '#FFFF00';");
                    sw.WriteLine("                            btnMinValue.fg_color = '#000000';");
                    sw.WriteLine("                        }else{");
                    sw.WriteLine("                            btnMinValue.bg_color = '#000000';");
                    sw.WriteLine("                            btnMinValue.fg_color = '#FFFF00';");
                    sw.WriteLine("                        }");
                    sw.WriteLine();
                    sw.WriteLine("                        if (result == -3 || result == -2){");
                    sw.WriteLine("                            btnMaxValue.bg_color = '#FF0000';");
                    sw.WriteLine("                            btnMaxValue.fg_color = '#000000';");
                    sw.WriteLine("                        }else{");
                    sw.WriteLine("                            btnMaxValue.bg_color = '#000000';");
                    sw.WriteLine("                            btnMaxValue.fg_color = '#FF0000';");
                    sw.WriteLine("                        }");
                    sw.WriteLine();
                    sw.WriteLine("                        break;");
                    sw.WriteLine();
                    // Plain numbers are compared with parseFloat. If either side is NaN, the
                    // comparison is false, so text that cannot be parsed leaves both labels in
                    // their normal colours, unlike date and time modes.
                    sw.WriteLine("                    default:");
                    sw.WriteLine("                        var txtBox;");
                    sw.WriteLine("                        txtBox = document.getElementById(\"txtValue\");");
                    sw.WriteLine();
                    sw.WriteLine("                        if (parseFloat(btnMinValue.text) > parseFloat(txtBox.value)){");
                    sw.WriteLine("                            btnMinValue.bg_color = '#FFFF00';");
                    sw.WriteLine("                            btnMinValue.fg_color = '#000000';");
                    sw.WriteLine("                        }else{");
                    sw.WriteLine("                            btnMinValue.bg_color = '#000000';");
                    sw.WriteLine("                            btnMinValue.fg_color = '#FFFF00';");
                    sw.WriteLine("                        }");
                    sw.WriteLine();
                    sw.WriteLine("                        if (parseFloat(btnMaxValue.text) < parseFloat(txtBox.value)){");
                    sw.WriteLine("                            btnMaxValue.bg_color = '#FF0000';");
                    sw.WriteLine("                            btnMaxValue.fg_color = '#000000';");
                    sw.WriteLine("                        }else{");
                    sw.WriteLine("                            btnMaxValue.bg_color = '#000000';");
                    sw.WriteLine("                            btnMaxValue.fg_color = '#FF0000';");
                    sw.WriteLine("                        }");
                    sw.WriteLine();
                    sw.WriteLine("                        break;");
                    sw.WriteLine("                }");
                    sw.WriteLine();
                    sw.WriteLine("                btnMinValue.draw();");
                    sw.WriteLine("                btnMaxValue.draw();");
                    sw.WriteLine("        }");
                    sw.WriteLine();
                    // Enter anywhere in the page commits through setNewValue, but only while the
                    // dialog reports itself open. The text box's keydown filter lets Enter through
                    // so that this handler receives it.
                    sw.WriteLine("    $(this).keypress(function(e){");
                    sw.WriteLine("        if (e.keyCode == $.ui.keyCode.ENTER){");
                    sw.WriteLine("            if (numpad.dialog('isOpen') == true)");
                    sw.WriteLine("                setNewValue();");
                    sw.WriteLine("        }");
                    sw.WriteLine("    })");
                    sw.WriteLine();
                    // Scales the keypad to fit a w × h dialog. The base layout is 160 × 160 (four
                    // 40px keys wide; two 20px rows plus four 30px rows high), and the dialog
                    // padding, title bar height and resize-handle height are subtracted first. For
                    // example, w = 340 with 20px left padding gives xFactor = 2, and the smaller
                    // of the two factors is used.
                    sw.WriteLine("    function setSize(w, h){");
                    sw.WriteLine("        var btnWidth = 40;");
                    sw.WriteLine("        var btnHeight = 30;");
                    sw.WriteLine("        var paddingleft = parseFloat($('.ui-dialog-content').css('padding-left'));");
                    sw.WriteLine("        var paddingtop = parseFloat($('.ui-dialog-content').css('padding-top'));");
                    sw.WriteLine("        var titlebarheight = parseFloat($('.ui-dialog-titlebar').css('height'));");
                    sw.WriteLine("        var resizebuttonheight = parseFloat($('.ui-resizable-se').css('height'));");
                    sw.WriteLine("        var xFactor = (w - paddingleft) / (4 * btnWidth);");
                    sw.WriteLine("        var yFactor = (h - paddingtop - titlebarheight - resizebuttonheight) / ((2 * 20) + (4 * btnHeight));");
                    // Math.max keeps the factor at 1 or more, so the contents never shrink below
                    // the base size, and the test that follows always passes.
                    sw.WriteLine("        var factor = Math.max(1, Math.min(xFactor, yFactor));");
                    sw.WriteLine();
                    sw.WriteLine("        if (factor >= 1){");
                    // Stores the requested size back on the parent's #divNumpad data, where the
                    // parent page can read it.
                    sw.WriteLine("            window.parent.$('#divNumpad').data('newWidth', w);");
                    sw.WriteLine("            window.parent.$('#divNumpad').data('newHeight', h);");
                    sw.WriteLine();
                    // x, y, div and txtBox are not declared with var inside setSize, so in this
                    // non-strict script the assignments go to page-level variables and not to
                    // locals.
                    sw.WriteLine("            div = document.getElementById(\"btn_value\");");
                    sw.WriteLine("            div.style.width = 4 * btnWidth * factor + 'px';");
                    sw.WriteLine("            div.style.height = 20 * factor + 'px';");
                    sw.WriteLine();
                    sw.WriteLine("            txtBox = document.getElementById(\"txtValue\");");
                    sw.WriteLine("            txtBox.style.font = 'bold ' + 10 * factor + 'pt sans-serif';");
                    sw.WriteLine();
                    sw.WriteLine("            div = document.getElementById(\"btn_min\");");
                    sw.WriteLine("            div.style.top = 20 * factor + 'px';");
                    sw.WriteLine("            div.style.width = 2 * btnWidth * factor + 'px';");
                    sw.WriteLine("            div.style.height = 20 * factor + 'px';");
                    sw.WriteLine();
                    sw.WriteLine("            div = document.getElementById(\"btn_max\");");
                    sw.WriteLine("            div.style.left = 2 * btnWidth * factor + 'px';");
                    sw.WriteLine("            div.style.top = 20 * factor + 'px';");
                    sw.WriteLine("            div.style.width = 2 * btnWidth * factor + 'px';");
                    sw.WriteLine("            div.style.height = 20 * factor + 'px';");
                    sw.WriteLine();
                    // Uses the same grid formula as init, multiplied by factor. For example, with
                    // factor 2, i = 6 gives left 160px, top 80 + 60 = 140px and an 80 × 60 canvas.
                    // Right-column keys keep their smaller 8pt font, and the rest use 12pt, each
                    // scaled by the same factor.
                    sw.WriteLine("            for (var i = 0; i < buttonIDs.length; i++){");
                    sw.WriteLine("                x = i % 4;");
                    sw.WriteLine("                y = Math.floor(i / 4);");
                    sw.WriteLine();
                    sw.WriteLine("                div = document.getElementById(buttonIDs[i]);");
                    sw.WriteLine("                div.style.left = (x * btnWidth * factor) + 'px';");
                    sw.WriteLine("                div.style.top = 40 * factor + (y * btnHeight * factor) + 'px';");
                    sw.WriteLine("                div.style.width = btnWidth * factor + 'px';");
                    sw.WriteLine("                div.style.height = btnHeight * factor + 'px';");
                    sw.WriteLine();
                    sw.WriteLine("                if (i == 3 || i == 7 || i == 11 || i == 15)");
                    sw.WriteLine("                    buttons[i].resize(btnWidth * factor, btnHeight * factor, 8 * factor + 'pt sans-serif');");
                    sw.WriteLine("                else");
                    sw.WriteLine("                    buttons[i].resize(btnWidth * factor, btnHeight * factor, 12 * factor + 'pt sans-serif');");
                    sw.WriteLine("            }");
                    sw.WriteLine();
                    // The limit labels are resized with their bold 8pt font scaled too. resize
                    // redraws them, so their current highlight colours are kept.
                    sw.WriteLine("            btnMinValue.resize(2 * btnWidth * factor, 20 * factor, 'bold ' + 8 * factor + 'pt sans-serif');");
                    sw.WriteLine("            btnMaxValue.resize(2 * btnWidth * factor, 20 * factor, 'bold ' + 8 * factor + 'pt sans-serif');");
                    sw.WriteLine();
                    sw.WriteLine("        }");
                    sw.WriteLine("    }");
                    sw.WriteLine();
                    sw.WriteLine();
                    sw.WriteLine("</script>");
                    sw.WriteLine();
                    // Every id in buttonIDs, plus btn_value, btn_min and btn_max, must exist here,
                    // because init and setSize look each one up and use it without a null check.
                    // The order of the divs does not matter, since each is absolutely positioned
                    // by script.
                    sw.WriteLine("<body>");
                    sw.WriteLine("    <div id=\"mainnumpaddiv\" style=\"position:absolute;\">");
                    sw.WriteLine("    <div id=\"btn_value\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"btn_min\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"btn_max\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"btn_clr\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"btn_bs\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"btn_esc\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"btn_ok\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"btn_minus\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"btn_point\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"btn_0\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"btn_1\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"btn_2\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"btn_3\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"btn_4\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"btn_5\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"btn_6\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"btn_7\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"btn_8\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"btn_9\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    </div>");
                    sw.WriteLine("</body>");
                    sw.WriteLine("</html>");
                }
            }
            catch (Exception ex)
            {
                // These Visual Basic runtime calls record the exception in the Err state and clear
                // it straight away, so the error is dropped. An I/O failure partway through can
                // leave a partly written numpad.html, and the caller is not told.
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
            finally
            {
                // This only resets the local variable; nothing outside the method can see it.
                fname = null;

                // The writer is null when path was rejected or when the constructor threw, for
                // example because the file was locked; in those cases there is nothing to close.
                if (sw != null)
                {
                    // Close writes out any buffered text and releases the file handle. Without it,
                    // the last lines could stay in memory and the file could stay locked. Calling
                    // Dispose after Close is allowed and does nothing more.
                    sw.Close();
                    sw.Dispose();
                    // Clearing the reference is not needed, because the variable goes out of scope
                    // when the method returns.
                    sw = null;
                }
            }
        }
    }
}
