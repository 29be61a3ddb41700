/*
 * Writes ascii.html into a given directory. The page is a browser dialog that shows an on-screen
 * keyboard for editing one text value. The C# side streams fixed lines to a UTF-8 file. It writes
 * nothing when the path is null or the directory does not exist, and it swallows any error. In the
 * page, initASCII reads the value, a target object and a length from jQuery data on the parent
 * window's #divASCII element. It then builds a text box and 51 canvas buttons in rows of 11. OK or
 * Enter passes the text to obj.setPV and closes the dialog, and setSizeASCII rescales the layout
 * when the dialog is resized.
 */
namespace ValvoTra
{
	using System;
	using System.Text;

	using Microsoft.VisualBasic.CompilerServices;

	// this module contains everything needed for the online HTML files
	// -------------------------------------------------------------------------------
	internal static partial class  ModHTML
	{
		// writes the .html-file for the built-in HTML-ASCII-keyboard
		// -------------------------------------------------------------------------------
		private static void  CreateASCII(string path)
		{
			// Declared outside the try block so the finally block can close the stream even when a
			// write throws part-way through.
			System.IO.StreamWriter TS = null;
			string strAsciiFilename = null;
			
			try
			{
				
				// A null path or a directory that does not exist makes the method return without
				// writing anything; the directory is not created here.
				if (path != null && System.IO.Directory.Exists(path))
				{
					// The page loads jquery-ui.css, jquery.min.js, jquery-ui.min.js and
					// field_definitions.js by bare file name, so the browser resolves them
					// relative to wherever ascii.html is served from.
					strAsciiFilename = System.IO.Path.Combine(path, "ascii.html");
					// Passing false for append overwrites any existing ascii.html. UTF-8 is needed
					// because the page text contains non-ASCII characters such as '§' and 'ß'.
					// With Encoding.UTF8, StreamWriter also writes a byte order mark at the start
					// of the file.
					TS = new System.IO.StreamWriter(strAsciiFilename, false, System.Text.Encoding.UTF8);
					// Only an alias for the stream so each line reads like a With block; it owns
					// nothing and is not closed itself.
					System.IO.StreamWriter with_1 = TS;
					with_1.WriteLine("<!DOCTYPE html>");
					with_1.WriteLine("<html>");
					with_1.WriteLine("<head>");
					with_1.WriteLine("      <title>ASCII</title>");
					with_1.WriteLine();
					with_1.WriteLine("<link rel=\"stylesheet\" type=\"text/css\" href=\"jquery-ui.css\">");
					with_1.WriteLine("<script type=\"text/javascript\" src=\"jquery.min.js\"></script>");
					with_1.WriteLine("<script type=\"text/javascript\" src=\"jquery-ui.min.js\"></script>");
					with_1.WriteLine();
					with_1.WriteLine("</head>");
					with_1.WriteLine();
					// Loaded before the inline script, which calls drawEffect and drawBorder
					// without defining them.
					with_1.WriteLine("<script src=\"field_definitions.js\" type=\"text/javascript\"></script>");
					with_1.WriteLine("<script type=\"text/javascript\">");
					with_1.WriteLine();
					// The first of three parallel arrays of 51 entries, all indexed by button
					// position. asciiTexts holds the normal captions, asciiTextsSmall the toggled
					// captions, and asciiIDs the host div of each button. Position i is placed at
					// column i % 11 and row floor(i / 11). That puts BS (10), CLR (21), ESC (32)
					// and OK (43) in the last column. Adding or moving a key means changing all
					// three arrays together with the index constants 10, 21, 32, 43, 49 and 50
					// used below.
					with_1.WriteLine("    var asciiTexts = new Array('1', '2', '3', '4', '5', '6', '7', '8', '9', '0', 'BS', 'A', 'B', 'C', 'D', 'E', 'F', 'G', 'H', 'I', 'J', 'CLR', 'K', 'L', 'M', 'N', 'O', 'P', 'Q', 'R', 'S', 'T', 'ESC', 'U', 'V', 'W', 'X', 'Y', 'Z', '.', '-', '#', '=', 'OK', '!', '?', '/', '<', '>', ' ', '^');");
					// In the toggled set the digit row becomes punctuation and the letters become
					// lower case. BS, CLR, ESC, OK and '^' keep the same caption in both sets, so
					// btnPressed still recognises them after a toggle. The doubled backslashes are
					// C# escapes that emit JavaScript escape sequences, so the single-quoted
					// literals in the page stay valid.
					with_1.WriteLine("    var asciiTextsSmall = new Array('!', '\\\"', '§', '$', '%', '&', '/', '(', ')', '=', 'BS', 'a', 'b', 'c', 'd', 'e', 'f', 'g', 'h', 'i', 'j', 'CLR', 'k', 'l', 'm', 'n', 'o', 'p', 'q', 'r', 's', 't', 'ESC', 'u', 'v', 'w', 'x', 'y', 'z', ':', '_', '\\x27', ',', 'OK', '!', 'ß', '\\\\', '<', '>', ' ', '^');");
					// Each id must match a div written into the body. getElementById returns null
					// for an unknown id, and initASCII would then fail when it sets div.style.
					with_1.WriteLine("    var asciiIDs = new Array('ascii_1', 'ascii_2', 'ascii_3', 'ascii_4', 'ascii_5', 'ascii_6', 'ascii_7', 'ascii_8', 'ascii_9', 'ascii_0', 'ascii_bs', 'ascii_a', 'ascii_b', 'ascii_c', 'ascii_d', 'ascii_e', 'ascii_f', 'ascii_g', 'ascii_h', 'ascii_i', 'ascii_j', 'ascii_clr', 'ascii_k', 'ascii_l', 'ascii_m', 'ascii_n', 'ascii_o', 'ascii_p', 'ascii_q', 'ascii_r', 'ascii_s', 'ascii_t', 'ascii_esc', 'ascii_u', 'ascii_v', 'ascii_w', 'ascii_x', 'ascii_y', 'ascii_z', 'ascii_point', 'ascii_minus', 'ascii_no', 'ascii_equal', 'ascii_ok', 'ascii_exclamation', 'ascii_question', 'ascii_slash', 'ascii_tagopen', 'ascii_tagclose', 'ascii_space', 'ascii_roof');");
					// Filled by initASCII with one asciiButton per index, in the same order as the
					// three arrays above.
					with_1.WriteLine("    var asciiButtons = new Array();");
					with_1.WriteLine("    var val = '';");
					// All flags in this script hold the strings 'true' or 'false' and are compared
					// with ==. Assign only those strings, because a real boolean true would not
					// equal 'true'.
					with_1.WriteLine("    var firstClickASCII = 'true';");
					with_1.WriteLine("    var btnText = null;");
					// The object whose setPV receives the edited text; it is replaced from the
					// parent's #divASCII data on every initASCII call.
					with_1.WriteLine("    var obj = null;");
					// Default only; initASCII overwrites it with the parent's maxChars data.
					with_1.WriteLine("    var maxChars = 512;");
					with_1.WriteLine("    var asciiInitialized = 'false';");
					// Selects which caption array toggleKeys applies; 'true' means
					// asciiTextsSmall.
					with_1.WriteLine("    var smallKeys = 'false';");
					with_1.WriteLine();
					// Wraps one canvas as a drawable key. The canvas is kept in the closure
					// variable canv. Event handlers are attached to the canvas, so inside them
					// this is the canvas; they reach the button through that instead.
					with_1.WriteLine("    var asciiButton = function(canvas){");
					with_1.WriteLine("        var canv;");
					with_1.WriteLine("        var that = this;");
					with_1.WriteLine("        this.text = '';");
					with_1.WriteLine("        this.font = '12pt sans-serif';");
					// A key that is not enabled draws a flat fill with left-aligned text and the
					// other border flag. initASCII sets every key to 'true' before the first draw.
					with_1.WriteLine("        this.enabled = 'false'");
					with_1.WriteLine("        this.bg_color = '#000000';");
					with_1.WriteLine("        this.fg_color = '#000000';");
					with_1.WriteLine("        this.mouseDown = 'false';");
					with_1.WriteLine();
					with_1.WriteLine("        function constr(){");
					with_1.WriteLine("            canv = canvas;");
					with_1.WriteLine("        };constr();");
					with_1.WriteLine();
					// Clears the canvas, then paints the background, the caption and the border in
					// that order, so later layers overwrite earlier ones. While a key is held, the
					// text moves 2.5 px right and down and the effect is drawn 5 px taller. For a
					// 28×28 key the text centre moves from (14, 14) to (16.5, 16.5) and the effect
					// height grows from 28 to 33.
					with_1.WriteLine("        this.draw = function(){");
					with_1.WriteLine("            var context = canv.getContext('2d');");
					with_1.WriteLine("            var txtOffset = 0;");
					with_1.WriteLine("            var effectOffset = 0;");
					with_1.WriteLine();
					with_1.WriteLine("            context.clearRect(0, 0, canv.width, canv.height);");
					with_1.WriteLine();
					with_1.WriteLine("            if (this.enabled == 'true'){");
					with_1.WriteLine("                if (this.mouseDown == 'true'){");
					with_1.WriteLine("                    txtOffset = 2.5;");
					with_1.WriteLine("                    effectOffset = 5;");
					with_1.WriteLine("                }");
					with_1.WriteLine();
					with_1.WriteLine("                drawEffect(context, 'metallic_2', 0, 0, canv.width, canv.height + effectOffset, this.bg_color, this.bg_color);");
					with_1.WriteLine("            }else{");
					with_1.WriteLine("                context.fillStyle = this.bg_color;");
					with_1.WriteLine("                context.fillRect(0,0,canv.width,canv.height);");
					with_1.WriteLine("            }");
					with_1.WriteLine();
					with_1.WriteLine("            if (this.text != null &&  this.text.length > 0){");
					with_1.WriteLine("                context.fillStyle = this.fg_color;");
					with_1.WriteLine("                context.textBaseline = 'middle';");
					with_1.WriteLine("                context.font = this.font;");
					with_1.WriteLine("                if (this.enabled == 'true'){");
					with_1.WriteLine("                    context.textAlign = 'center';");
					with_1.WriteLine("                    context.fillText(this.text, (canv.width / 2) + txtOffset, (canv.height / 2) + txtOffset);");
					with_1.WriteLine("                }else{");
					with_1.WriteLine("                    context.textAlign = 'left';");
					with_1.WriteLine("                    context.fillText(this.text, 2, canv.height / 2);");
					with_1.WriteLine("                }");
					with_1.WriteLine("            }");
					with_1.WriteLine();
					// The border flag is 'false' when the key is disabled or held down and 'true'
					// otherwise, so the border changes as the key is pressed and released. canvas
					// here is the constructor argument, the same element as canv.
					with_1.WriteLine("            if (this.enabled == 'false' || this.mouseDown == 'true')");
					with_1.WriteLine("                drawBorder(context, 'false', canvas.width, canvas.height);");
					with_1.WriteLine("            else");
					with_1.WriteLine("                drawBorder(context, 'true', canvas.width, canvas.height);");
					with_1.WriteLine("        }");
					with_1.WriteLine();
					// A press only marks the key and redraws it. btnPressed fires on release, and
					// only if the press started on this key. Moving the pointer off the key
					// ('out') clears the mark, so pressing, sliding away and releasing types
					// nothing. Touch start calls preventDefault so the browser does not also send
					// emulated mouse events, which would otherwise press the key a second time.
					with_1.WriteLine("        function mouseEvent(e, type){");
					with_1.WriteLine("            switch(type){");
					with_1.WriteLine("                case 'down':");
					with_1.WriteLine("                    that.mouseDown = 'true';");
					with_1.WriteLine("                    that.draw();");
					with_1.WriteLine("                    break;");
					with_1.WriteLine("                case 'up':");
					with_1.WriteLine("                    if (that.mouseDown == 'true'){");
					with_1.WriteLine("                        that.mouseDown = 'false';");
					with_1.WriteLine("                        that.btnPressed();");
					with_1.WriteLine("                        that.draw();");
					with_1.WriteLine("                    }");
					with_1.WriteLine("                    break;");
					with_1.WriteLine("                case 'out':");
					with_1.WriteLine("                    that.mouseDown = 'false';");
					with_1.WriteLine("                    that.draw();");
					with_1.WriteLine("                    break;");
					with_1.WriteLine("                case 'touchdown':");
					with_1.WriteLine("                    e.preventDefault();");
					with_1.WriteLine("                    that.mouseDown = 'true';");
					with_1.WriteLine("                    that.draw();");
					with_1.WriteLine("                    break;");
					with_1.WriteLine("                case 'touchup':");
					with_1.WriteLine("                    if (that.mouseDown == 'true'){");
					with_1.WriteLine("                        that.mouseDown = 'false';");
					with_1.WriteLine("                        that.btnPressed();");
					with_1.WriteLine("                        that.draw();");
					with_1.WriteLine("                    }");
					with_1.WriteLine("                    break;");
					with_1.WriteLine("            }");
					with_1.WriteLine("        }");
					with_1.WriteLine();
					// Dispatches on the key's current caption rather than its index, so after a
					// toggle the same key inserts its toggled character. The function always
					// returns false.
					with_1.WriteLine("        this.btnPressed = function(){");
					with_1.WriteLine("            if (that.text != null && that.text.length > 0){");
					with_1.WriteLine("                switch(that.text){");
					// Passes the text box value to obj.setPV and closes the dialog. If the text
					// box cannot be found, nothing happens and the dialog stays open.
					with_1.WriteLine("                    case 'OK':");
					with_1.WriteLine("                        var txtBox = document.getElementById(\"txtBoxASCII\");");
					with_1.WriteLine();
					with_1.WriteLine("                        if (txtBox != null){");
					with_1.WriteLine("                            obj.setPV(txtBox.value);");
					with_1.WriteLine("                            ascii.dialog('close');");
					with_1.WriteLine("                        }");
					with_1.WriteLine("                        break;");
					// Closes the dialog without calling setPV, so the edited text is discarded.
					with_1.WriteLine("                    case 'ESC':");
					with_1.WriteLine("                        ascii.dialog('close');");
					with_1.WriteLine("                        break;");
					// Empties the text box and resets firstClickASCII to 'true', the same state
					// the dialog has when it opens.
					with_1.WriteLine("                    case 'CLR':");
					with_1.WriteLine("                        firstClickASCII = 'true';");
					with_1.WriteLine("                        var txtBox = document.getElementById(\"txtBoxASCII\");");
					with_1.WriteLine("                        if (txtBox != null)");
					with_1.WriteLine("                            txtBox.value = '';");
					with_1.WriteLine("                        break;");
					// With a bare caret, removes the character before it and moves the caret back
					// one: 'ABCD' with the caret at 2 becomes 'ACD' with the caret at 1. A caret
					// at 0 changes nothing. With a selection, removes the selected range and
					// leaves the caret at its start: 'ABCD' with 1..3 selected becomes 'AD' with
					// the caret at 1.
					with_1.WriteLine("                    case 'BS':");
					with_1.WriteLine("                        var txtBox = document.getElementById(\"txtBoxASCII\");");
					with_1.WriteLine("                        var selStart = txtBox.selectionStart;");
					with_1.WriteLine("                        var selEnd = txtBox.selectionEnd;");
					with_1.WriteLine("                        var tmp = '';");
					with_1.WriteLine();
					with_1.WriteLine("                        if (selStart == selEnd){");
					with_1.WriteLine("                            if (selStart > 0){");
					with_1.WriteLine("                                var str1 = txtBox.value.substring(0, selStart - 1);");
					with_1.WriteLine("                                var str2 = txtBox.value.substring(selStart);");
					with_1.WriteLine("                                tmp = str1 + str2;");
					with_1.WriteLine("                                txtBox.value = tmp;");
					with_1.WriteLine();
					with_1.WriteLine("                                txtBox.selectionStart = selStart - 1;");
					with_1.WriteLine("                                txtBox.selectionEnd = selStart - 1;");
					with_1.WriteLine("                            }");
					with_1.WriteLine("                        }else if (selStart < selEnd){");
					with_1.WriteLine("                            var str1 = txtBox.value.substring(0, selStart);");
					with_1.WriteLine("                            var str2 = txtBox.value.substring(selEnd);");
					with_1.WriteLine("                            tmp = str1 + str2;");
					with_1.WriteLine("                            txtBox.value = tmp;");
					with_1.WriteLine();
					with_1.WriteLine("                            txtBox.selectionStart = selStart;");
					with_1.WriteLine("                            txtBox.selectionEnd = selStart;");
					with_1.WriteLine("                        }");
					// Emptying the box with backspace resets firstClickASCII, just as CLR does.
					with_1.WriteLine("                        if (txtBox.value.length == 0)");
					with_1.WriteLine("                            firstClickASCII = 'true';");
					with_1.WriteLine("                        break;");
					// Works through this because btnPressed is always invoked as
					// that.btnPressed(), so this is the button here.
					with_1.WriteLine("                    case '^':");
					with_1.WriteLine("                        this.toggleKeys();");
					with_1.WriteLine("                        break;");
					// Inserts the caption at the caret or replaces the selection with it. The
					// caret then moves to selStart + 1, right after a one-character caption. For
					// example, 'ABCD' with 1..3 selected and 'x' pressed gives 'AxD' with the
					// caret at 2. initASCII selects the whole value on open, so the first key
					// typed replaces it entirely.
					with_1.WriteLine("                    default:");
					with_1.WriteLine("                        var txtBox = document.getElementById(\"txtBoxASCII\");");
					with_1.WriteLine("                        var selStart = txtBox.selectionStart;");
					with_1.WriteLine("                        var selEnd = txtBox.selectionEnd;");
					with_1.WriteLine("                        var tmp = '';");
					with_1.WriteLine();
					with_1.WriteLine("                        if (selStart == selEnd){");
					with_1.WriteLine("                            var str1 = txtBox.value.substring(0, selStart);");
					with_1.WriteLine("                            var str2 = txtBox.value.substring(selStart);");
					with_1.WriteLine("                            tmp = str1 + that.text + str2;");
					with_1.WriteLine("                            txtBox.value = tmp;");
					with_1.WriteLine("                        }else if (selStart < selEnd){");
					with_1.WriteLine("                            var str1 = txtBox.value.substring(0, selStart);");
					with_1.WriteLine("                            var str2 = txtBox.value.substring(selEnd);");
					with_1.WriteLine("                            tmp = str1 + that.text + str2;");
					with_1.WriteLine("                            txtBox.value = tmp;");
					with_1.WriteLine("                        }");
					with_1.WriteLine("                        txtBox.selectionStart = selStart + 1;");
					with_1.WriteLine("                        txtBox.selectionEnd = selStart + 1;");
					with_1.WriteLine("                        firstClickASCII = 'false';");
					with_1.WriteLine("                        break;");
					with_1.WriteLine("                }");
					with_1.WriteLine();
					with_1.WriteLine("            }");
					with_1.WriteLine("            return false;");
					with_1.WriteLine("        }");
					with_1.WriteLine();
					// Flips smallKeys and recolours key 50 ('^') so its background shows the
					// current mode. It then reassigns every caption from the matching array and
					// redraws each key. This relies on asciiButtons being indexed exactly like
					// asciiTexts and asciiTextsSmall.
					with_1.WriteLine("        this.toggleKeys = function(){");
					with_1.WriteLine("            if (smallKeys == 'true'){");
					with_1.WriteLine("                smallKeys = 'false';");
					with_1.WriteLine("                asciiButtons[50].bg_color = '#ECE9D8';");
					with_1.WriteLine("            }else{");
					with_1.WriteLine("                smallKeys = 'true';");
					with_1.WriteLine("                asciiButtons[50].bg_color = '#4682B4';");
					with_1.WriteLine("            }");
					with_1.WriteLine();
					with_1.WriteLine("            for (var i = 0; i < asciiButtons.length; i++){");
					with_1.WriteLine("                if (smallKeys == 'true')");
					with_1.WriteLine("                    asciiButtons[i].text = asciiTextsSmall[i];");
					with_1.WriteLine("                else");
					with_1.WriteLine("                    asciiButtons[i].text = asciiTexts[i];");
					with_1.WriteLine();
					with_1.WriteLine("                asciiButtons[i].draw();");
					with_1.WriteLine("            }");
					with_1.WriteLine("        }");
					with_1.WriteLine();
					// Ignores a zero or negative size. Setting a canvas's width or height clears
					// its drawing, so draw is called right after.
					with_1.WriteLine("        this.resize = function(w, h, ft){");
					with_1.WriteLine("            if (w > 0 && h > 0){");
					with_1.WriteLine("                canv.width = w;");
					with_1.WriteLine("                canv.height = h;");
					with_1.WriteLine("                this.font = ft;");
					with_1.WriteLine("                this.draw();");
					with_1.WriteLine("            }");
					with_1.WriteLine("        }");
					with_1.WriteLine();
					// Each wrapper tags the event type for mouseEvent. They are created per button
					// so each one closes over its own that.
					with_1.WriteLine("        this.mousedown = function(e){mouseEvent(e,'down')};");
					with_1.WriteLine("        this.mouseup = function(e){mouseEvent(e,'up')};");
					with_1.WriteLine("        this.mouseout = function(e){mouseEvent(e,'out')};");
					with_1.WriteLine("        this.touchdown = function(e){mouseEvent(e,'touchdown')};");
					with_1.WriteLine("        this.touchup = function(e){mouseEvent(e,'touchup')};");
					with_1.WriteLine();
					with_1.WriteLine("    };");
					with_1.WriteLine();
					// The mouse handlers are set as on* properties, so a second call replaces
					// them. The touch handlers are added with addEventListener, so a second call
					// would add duplicates. initASCII calls this once per canvas.
					with_1.WriteLine("    asciiButton.prototype.addMouseEventHandler = function(canv){");
					with_1.WriteLine("        canv.onmousedown = this.mousedown;");
					with_1.WriteLine("        canv.onmouseup = this.mouseup;");
					with_1.WriteLine("        canv.onmouseout = this.mouseout;");
					with_1.WriteLine("        canv.addEventListener('touchstart', this.touchdown, false);");
					with_1.WriteLine("        canv.addEventListener('touchend', this.touchup, false);");
					with_1.WriteLine("    }");
					with_1.WriteLine();
					// On every call, reloads the value, the target object and maxChars from jQuery
					// data on the parent window's #divASCII. The text box and all 51 keys are
					// built only on the first call, guarded by asciiInitialized. Later calls reuse
					// the existing text box. Each call ends by loading the value and selecting all
					// of it.
					with_1.WriteLine("    function initASCII(){");
					with_1.WriteLine("        var x = 0;");
					with_1.WriteLine("        var y = 0;");
					with_1.WriteLine("        var btnWidth = 28;");
					with_1.WriteLine("        var btnHeight = 28;");
					with_1.WriteLine("        var div = null;");
					with_1.WriteLine("        var canvas = null;");
					with_1.WriteLine("        var txtBox = null;");
					with_1.WriteLine("        var btn = null;");
					with_1.WriteLine();
					// Concatenating with '' turns a number or other value into text. If no value
					// was stored, the box shows the text 'undefined'.
					with_1.WriteLine("        val = '' + window.parent.$('#divASCII').data('value');");
					with_1.WriteLine("        obj = window.parent.$('#divASCII').data('obj');");
					with_1.WriteLine("        maxChars = window.parent.$('#divASCII').data('maxChars');");
					with_1.WriteLine("        firstClickASCII = 'true';");
					with_1.WriteLine();
					with_1.WriteLine("        if (asciiInitialized == 'false'){");
					with_1.WriteLine("            asciiInitialized = 'true';");
					with_1.WriteLine();
					// The value row sits at the top and is 11 keys wide by one key high: 308 × 28
					// px at the base size of 28. Key rows start one key height below it.
					with_1.WriteLine("            div = document.getElementById(\"ascii_value\");");
					with_1.WriteLine("            div.style.left = '0px';");
					with_1.WriteLine("            div.style.top = '0px';");
					with_1.WriteLine("            div.style.width = (btnWidth * 11) + 'px';");
					with_1.WriteLine("            div.style.height = btnHeight + 'px';");
					with_1.WriteLine("            txtBox = document.createElement('input');");
					with_1.WriteLine("            txtBox.id = 'txtBoxASCII';");
					with_1.WriteLine("            txtBox.type = 'text';");
					with_1.WriteLine("            txtBox.style.width = '100%';");
					with_1.WriteLine("            txtBox.style.height = '100%';");
					with_1.WriteLine("            txtBox.style.backgroundColor = '#000000';");
					with_1.WriteLine("            txtBox.style.color = '#14FF14';");
					with_1.WriteLine("            txtBox.style.font = 'bold 14pt sans-serif';");
					with_1.WriteLine("            div.appendChild(txtBox);");
					with_1.WriteLine();
					// Layout examples at 28 px: OK (i = 43) goes to column 10, row 3, top 28 + 3 ×
					// 28 = 112, and is 56 high, filling the unused cell below it. Space (i = 49)
					// is at column 5 of the last row and is 112 wide, covering columns 5 to 8. '^'
					// (i = 50) would fall at column 6, so it is moved to column 9, just after the
					// space bar.
					with_1.WriteLine("            for (var i = 0; i < asciiIDs.length; i++){");
					with_1.WriteLine("                x = i % 11;");
					with_1.WriteLine("                y = Math.floor(i / 11);");
					with_1.WriteLine("                w = btnWidth;");
					with_1.WriteLine("                h = btnHeight");
					with_1.WriteLine();
					with_1.WriteLine("                if (i == 50)");
					with_1.WriteLine("                    x = 9;");
					with_1.WriteLine();
					with_1.WriteLine("                div = document.getElementById(asciiIDs[i]);");
					with_1.WriteLine("                div.style.left = (x * btnWidth) + 'px';");
					with_1.WriteLine("                div.style.top = btnHeight + (y * btnHeight) + 'px';");
					with_1.WriteLine("                if (i == 49)");
					with_1.WriteLine("                    w = 4 * btnWidth;");
					with_1.WriteLine("                else");
					with_1.WriteLine("                    w = btnWidth;");
					with_1.WriteLine("                if (i == 43)");
					with_1.WriteLine("                    h = 2 * btnHeight;");
					with_1.WriteLine("                else");
					with_1.WriteLine("                    h = btnHeight;");
					with_1.WriteLine();
					with_1.WriteLine("                div.style.width = w + 'px';");
					with_1.WriteLine("                div.style.height = h + 'px';");
					with_1.WriteLine("                canvas = document.createElement('canvas');");
					with_1.WriteLine("                canvas.width = w;");
					with_1.WriteLine("                canvas.height = h;");
					with_1.WriteLine("                btn = new asciiButton(canvas);");
					with_1.WriteLine("                btn.text = asciiTexts[i];");
					with_1.WriteLine();
					// CLR (21) and OK (43) get their own background colours. Every other key gets
					// the default colour, which toggleKeys also uses when it switches key 50 back.
					with_1.WriteLine("                switch (i){");
					with_1.WriteLine("                    case 21:");
					with_1.WriteLine("                        btn.bg_color = '#FFA500';");
					with_1.WriteLine("                        break;");
					with_1.WriteLine("                    case 43:");
					with_1.WriteLine("                        btn.bg_color = '#008000';");
					with_1.WriteLine("                        break;");
					with_1.WriteLine("                    default:");
					with_1.WriteLine("                        btn.bg_color = '#ECE9D8';");
					with_1.WriteLine("                        break;");
					with_1.WriteLine("                }");
					// The four last-column control keys use 8pt so their multi-letter captions fit
					// a 28 px key.
					with_1.WriteLine("                if (i == 10 || i == 21 || i == 32 || i == 43)");
					with_1.WriteLine("                    btn.font = '8pt sans-serif';");
					with_1.WriteLine();
					// Enabled before the first draw, so each key is painted with the effect and
					// centred text from the start.
					with_1.WriteLine("                btn.enabled = 'true';");
					with_1.WriteLine("                btn.draw();");
					with_1.WriteLine("                btn.addMouseEventHandler(canvas);");
					with_1.WriteLine("                div.appendChild(canvas);");
					with_1.WriteLine();
					with_1.WriteLine("                asciiButtons[i] = btn;");
					with_1.WriteLine("            }");
					// On later calls the keys already exist; only the text box is looked up again
					// so the new value can be loaded.
					with_1.WriteLine("        }else{");
					with_1.WriteLine("            txtBox = document.getElementById(\"txtBoxASCII\");");
					with_1.WriteLine("        }");
					with_1.WriteLine();
					// Selecting the whole value means the first key typed replaces it rather than
					// appending to it.
					with_1.WriteLine("        if (txtBox != null){");
					with_1.WriteLine("            txtBox.value = val;");
					with_1.WriteLine("            txtBox.selectionStart = 0;");
					with_1.WriteLine("            txtBox.selectionEnd = txtBox.value.length;");
					with_1.WriteLine("        }");
					with_1.WriteLine("    }");
					with_1.WriteLine();
					// Enter follows the same path as the OK key, but only while the dialog reports
					// that it is open.
					with_1.WriteLine("    $(this).keypress(function(e){");
					with_1.WriteLine("        if (e.keyCode == $.ui.keyCode.ENTER){");
					with_1.WriteLine("        if (ascii.dialog('isOpen') == true){");
					with_1.WriteLine("            var txtBox = document.getElementById(\"txtBoxASCII\");");
					with_1.WriteLine();
					with_1.WriteLine("            if (txtBox != null){");
					with_1.WriteLine("                obj.setPV(txtBox.value);");
					with_1.WriteLine("                ascii.dialog('close');");
					with_1.WriteLine("            }");
					with_1.WriteLine("        }");
					with_1.WriteLine("        }");
					with_1.WriteLine("    })");
					with_1.WriteLine();
					// Computes one scale factor so that 11 key widths fit the width and 6 key
					// heights fit the height. The 6 rows are the value row plus 5 key rows. Dialog
					// padding, title bar height and resize-handle height are read from CSS and
					// subtracted first. For example, with w = 620 and 12 px left padding, xFactor
					// = 608 / 308 ≈ 1.97. With h = 400, 8 px top padding, a 30 px title bar and a
					// 12 px handle, yFactor = 350 / 168 ≈ 2.08. The factor is therefore 1.97, and
					// keys become about 55 px.
					with_1.WriteLine("    function setSizeASCII(w, h){");
					with_1.WriteLine("        var btnWidth = 28;");
					with_1.WriteLine("        var btnHeight = 28;");
					with_1.WriteLine("        var paddingleft = parseFloat($('.ui-dialog-content').css('padding-left'));");
					with_1.WriteLine("        var paddingtop = parseFloat($('.ui-dialog-content').css('padding-top'));");
					with_1.WriteLine("        var titlebarheight = parseFloat($('.ui-dialog-titlebar').css('height'));");
					with_1.WriteLine("        var resizebuttonheight = parseFloat($('.ui-resizable-se').css('height'));");
					with_1.WriteLine("        var xFactor = (w - paddingleft) / (11 * btnWidth);");
					with_1.WriteLine("        var yFactor = (h - paddingtop - titlebarheight - resizebuttonheight) / (6 * btnHeight);");
					// Clamping to at least 1 means the keyboard never shrinks below its 28 px base
					// size. If a CSS value cannot be parsed, parseFloat gives NaN, the factor
					// becomes NaN, the test below fails and nothing is resized.
					with_1.WriteLine("        var factor = Math.max(1, Math.min(xFactor, yFactor));");
					with_1.WriteLine();
					with_1.WriteLine("        if (factor >= 1){");
					// Records the requested dialog size on the parent's #divASCII element under
					// newWidth and newHeight.
					with_1.WriteLine("            window.parent.$('#divASCII').data('newWidth', w);");
					with_1.WriteLine("            window.parent.$('#divASCII').data('newHeight', h);");
					with_1.WriteLine();
					with_1.WriteLine("            div = document.getElementById(\"ascii_value\");");
					with_1.WriteLine("            div.style.width = 11 * btnWidth * factor + 'px';");
					with_1.WriteLine("            div.style.height = btnHeight * factor + 'px';");
					with_1.WriteLine();
					with_1.WriteLine("            txtBox = document.getElementById(\"txtBoxASCII\");");
					with_1.WriteLine("            txtBox.style.font = 'bold ' + 14 * factor + 'pt sans-serif';");
					with_1.WriteLine();
					// Repeats the initASCII layout with every dimension multiplied by the factor.
					// It indexes asciiButtons directly, so initASCII must have built the keys
					// first.
					with_1.WriteLine("            for (var i = 0; i < asciiIDs.length; i++){");
					with_1.WriteLine("                x = i % 11;");
					with_1.WriteLine("                y = Math.floor(i / 11);");
					with_1.WriteLine("                newWidth = 0;");
					with_1.WriteLine("                newHeight = 0;");
					with_1.WriteLine();
					with_1.WriteLine("                if (i == 50)");
					with_1.WriteLine("                    x = 9;");
					with_1.WriteLine();
					with_1.WriteLine("                div = document.getElementById(asciiIDs[i]);");
					with_1.WriteLine("                div.style.left = (x * btnWidth * factor) + 'px';");
					with_1.WriteLine("                div.style.top = btnHeight * factor + (y * btnHeight * factor) + 'px';");
					with_1.WriteLine();
					with_1.WriteLine("                if (i == 49)");
					with_1.WriteLine("                    newWidth = 4 * btnWidth * factor;");
					with_1.WriteLine("                else");
					with_1.WriteLine("                    newWidth = btnWidth * factor;");
					with_1.WriteLine("                if (i == 43)");
					with_1.WriteLine("                    newHeight = 2 * btnHeight * factor;");
					with_1.WriteLine("                else");
					with_1.WriteLine("                    newHeight = btnHeight * factor;");
					with_1.WriteLine();
					with_1.WriteLine("                div.style.width = newWidth + 'px';");
					with_1.WriteLine("                div.style.height = newHeight + 'px';");
					with_1.WriteLine();
					// Fonts scale with the keys: 8pt for the four control keys and 12pt for the
					// others, each multiplied by the factor. At a factor of 2 that gives 16pt and
					// 24pt.
					with_1.WriteLine("                if (i == 10 || i == 21 || i == 32 || i == 43)");
					with_1.WriteLine("                    asciiButtons[i].resize(newWidth, newHeight, 8 * factor + 'pt sans-serif');");
					with_1.WriteLine("                else");
					with_1.WriteLine("                    asciiButtons[i].resize(newWidth, newHeight, 12 * factor + 'pt sans-serif');");
					with_1.WriteLine("            }");
					with_1.WriteLine();
					// btnText starts as null and is resized only when it holds a value.
					with_1.WriteLine("            if (btnText != null) btnText.resize(11 * btnWidth * factor, btnHeight * factor, 'bold ' + 14 * factor + 'pt sans-serif');");
					with_1.WriteLine("        }");
					with_1.WriteLine("    }");
					with_1.WriteLine();
					with_1.WriteLine();
					with_1.WriteLine("</script>");
					with_1.WriteLine();
					// Every key div and the value div are placed by the left and top values
					// computed in script, so the order of the markup does not affect the layout.
					with_1.WriteLine("<body>");
					with_1.WriteLine("    <div id=\"mainasciidiv\" style=\"position:absolute;\">");
					with_1.WriteLine("    <div id=\"ascii_value\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_clr\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_bs\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_esc\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_ok\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_1\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_2\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_3\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_4\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_5\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_6\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_7\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_8\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_9\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_0\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_a\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_b\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_c\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_d\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_e\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_f\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_g\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_h\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_i\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_j\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_k\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_l\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_m\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_n\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_o\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_p\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_q\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_r\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_s\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_t\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_u\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_v\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_w\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_x\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_y\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_z\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_point\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_minus\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_no\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_equal\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_exclamation\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_question\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_slash\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_tagopen\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_tagclose\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_space\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    <div id=\"ascii_roof\" style=\"position:absolute;\"></div>");
					with_1.WriteLine("    </div>");
					with_1.WriteLine("</body>");
					with_1.WriteLine("</html>");
					// Only drops the alias; the stream itself is closed in the finally block.
					with_1 = null;
				}
			}
			catch (Exception exc)
			{
				// Any exception, including I/O errors, is recorded through the Visual Basic
				// runtime and then cleared at once. The caller gets no error and may be left with
				// a partial file or none at all.
				ProjectData.SetProjectError(exc);
				ProjectData.ClearProjectError();
			}
			finally
			{
				// Runs after success or failure. Close flushes buffered lines to disk and releases
				// the file; the Dispose that follows has nothing further to release.
				strAsciiFilename = null;
				if (TS != null)
				{
					TS.Close();
					TS.Dispose();
					TS = null;
				}
			}
		}
	}
}
