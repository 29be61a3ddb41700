/*
 * Writes a fixed HTML page named authorization.html into a given folder. The page shows a login
 * dialog: a user box and a password box above an on-screen keyboard whose keys are drawn on
 * canvases. CreateAuthorizationDialog only streams constant text line by line through one
 * StreamWriter, so all behaviour lives in the embedded JavaScript. In that script, initAuth builds
 * the keyboard on its first call and only clears the boxes on later calls, each authButton handles
 * its own pointer events and edits whichever box last had focus, and setSizeAuth rescales the
 * layout. Pressing OK or Enter passes the entered values to sendRequestAccessInformation. These
 * functions share state through script-level globals, and the parent window supplies the field
 * data through jQuery data on #divAuth.
 */
using System;
using System.IO;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    [StandardModule]
    internal static partial class ModHTML
    {
        /// <summary>
        /// Returns nothing and reports no failure. A missing folder produces no file, and errors
        /// while writing are caught and cleared, so callers cannot tell from here whether the page
        /// exists. An existing authorization.html in the folder is replaced, not appended to.
        /// </summary>
        private static void CreateAuthorizationDialog(string path)
        {
            // Declared outside the try so the finally block can close the writer whichever step
            // fails; it stays null when the folder check fails, and finally then skips the close.
            StreamWriter stream = null;
            string file = null;
            try
            {
                // A null path or a folder that does not exist skips everything silently; the
                // folder is not created here.
                if (path != null && System.IO.Directory.Exists(path))
                {
                    // The file name is fixed, so repeated calls for the same folder keep
                    // overwriting the same page.
                    file = System.IO.Path.Combine(path, "authorization.html");
                    // The false argument truncates any existing file. Encoding.UTF8 also writes a
                    // byte order mark at the start, and it can encode the non-ASCII key labels in
                    // the shifted key table (such as § and ß).
                    stream = new StreamWriter(file, false, System.Text.Encoding.UTF8);
                    // sw is only a second reference to the same writer; every line below goes
                    // through it, and the finally block closes the writer through stream.
                    StreamWriter sw = stream;
                    sw.WriteLine("<!DOCTYPE html>");
                    sw.WriteLine("<html>");
                    sw.WriteLine("<head>");
                    sw.WriteLine("      <title>Authorization</title>");
                    sw.WriteLine("");
                    // The stylesheet and both scripts are referenced by bare relative names, so
                    // they resolve against the folder the page is loaded from. The inline script
                    // needs jQuery UI for $.ui.keyCode and for the dialog class names that
                    // setSizeAuth measures.
                    sw.WriteLine("<link rel=\"stylesheet\" type=\"text/css\" href=\"jquery-ui.css\">");
                    sw.WriteLine("<script type=\"text/javascript\" src=\"jquery.min.js\"></script>");
                    sw.WriteLine("<script type=\"text/javascript\" src=\"jquery-ui.min.js\"></script>");
                    sw.WriteLine("");
                    sw.WriteLine("</head>");
                    sw.WriteLine("");
                    // field_definitions.js is loaded before the inline script, so anything it
                    // declares globally is visible there; the inline script calls drawEffect,
                    // drawBorder and sendRequestAccessInformation and uses auth without declaring
                    // them itself.
                    sw.WriteLine("<script src=\"field_definitions.js\" type=\"text/javascript\"></script>");
                    sw.WriteLine("<script type=\"text/javascript\">");
                    sw.WriteLine("");
                    // These three arrays are parallel and each holds 51 entries: index i is key
                    // i's normal label in authTexts, its shifted label in authTextsSmall and its
                    // div id in authIDs. Positions matter elsewhere: 10, 21, 32 and 43 get the
                    // small font, 21 and 43 get their own colours, 43 is double height, 49 is four
                    // keys wide and 50 is moved to column 9 and recoloured by toggleKeys. Any
                    // change must be made in all three arrays and in the body divs together.
                    sw.WriteLine("    var authTexts = new Array('1', '2', '3', '4', '5', '6', '7', '8', '9', '0', 'BS', 'A', 'B', 'C', 'D', 'E', 'F', 'G', 'H', 'I', 'J', 'CLR', 'K', 'L', 'M', 'N', 'O', 'P', 'Q', 'R', 'S', 'T', 'ESC', 'U', 'V', 'W', 'X', 'Y', 'Z', '.', '-', '#', '=', 'OK', '!', '?', '/', '<', '>', ' ', '^');");
                    // The special labels BS, CLR, ESC, OK and ^ sit at the same indexes as in
                    // authTexts, so btnPressed still recognises them after toggling. The doubled
                    // backslashes in the C# literals produce JavaScript escape sequences, so the
                    // quote and backslash keys survive both the C# and the JavaScript string
                    // literals.
                    sw.WriteLine("    var authTextsSmall = new Array('!', '\\\"', '§', '$', '%', '&', '/', '(', ')', '=', 'BS', 'a', 'b', 'c', 'd', 'e', 'f', 'g', 'h', 'i', 'j', 'CLR', 'k', 'l', 'm', 'n', 'o', 'p', 'q', 'r', 's', 't', 'ESC', 'u', 'v', 'w', 'x', 'y', 'z', ':', '_', '\\x27', ',', 'OK', '!', 'ß', '\\\\', '<', '>', ' ', '^');");
                    sw.WriteLine("    var authIDs = new Array('auth_1', 'auth_2', 'auth_3', 'auth_4', 'auth_5', 'auth_6', 'auth_7', 'auth_8', 'auth_9', 'auth_0', 'auth_bs', 'auth_a', 'auth_b', 'auth_c', 'auth_d', 'auth_e', 'auth_f', 'auth_g', 'auth_h', 'auth_i', 'auth_j', 'auth_clr', 'auth_k', 'auth_l', 'auth_m', 'auth_n', 'auth_o', 'auth_p', 'auth_q', 'auth_r', 'auth_s', 'auth_t', 'auth_esc', 'auth_u', 'auth_v', 'auth_w', 'auth_x', 'auth_y', 'auth_z', 'auth_point', 'auth_minus', 'auth_no', 'auth_equal', 'auth_ok', 'auth_exclamation', 'auth_question', 'auth_slash', 'auth_tagopen', 'auth_tagclose', 'auth_space', 'auth_roof');");
                    // Filled by initAuth at the same index as authIDs; toggleKeys and setSizeAuth
                    // index straight into it, so both rely on initAuth having run first.
                    sw.WriteLine("    var authButtons = new Array();");
                    // fieldID and authorization are reloaded from the parent window on every
                    // initAuth call and passed unchanged to sendRequestAccessInformation.
                    sw.WriteLine("    var fieldID = 0;");
                    sw.WriteLine("    var authorization = 0;");
                    // Set to 'true' by initAuth, by CLR and when BS empties a box, and to 'false'
                    // after a character key is typed, so it tracks whether anything has been typed
                    // since the box was last emptied.
                    sw.WriteLine("    var firstClickAuth = 'true';");
                    sw.WriteLine("    var btnUser = null;");
                    sw.WriteLine("    var btnPwd = null;");
                    // Flags in this script are the strings 'true' and 'false', compared with ==,
                    // not booleans; any other value counts as not 'true'. smallKeysAuth is not
                    // reset by initAuth, so the shifted state outlasts a reopened dialog.
                    sw.WriteLine("    var authInitialized = 'false';");
                    sw.WriteLine("    var smallKeysAuth = 'false';");
                    // txtUser and txtPwd mirror the input values. btnPressed and the Enter handler
                    // re-read both inputs before each use, so text typed on a physical keyboard is
                    // picked up too.
                    sw.WriteLine("    var txtUser = '';");
                    sw.WriteLine("    var txtPwd = '';");
                    // Decides which box the keys edit. The inputs' onfocus handlers set it, and
                    // initAuth resets it to 'btnUser'. Pressing a canvas key does not change it,
                    // so keys keep editing the last focused box.
                    sw.WriteLine("    var focusedButton = 'btnUser';");
                    sw.WriteLine("");
                    // One canvas-drawn key. The constructor keeps the canvas in the closure
                    // variable canv, and that captures the instance, because the event handlers
                    // run with the canvas as this and must still reach the key. All state is plain
                    // string properties, and every change is followed by draw.
                    sw.WriteLine("    var authButton = function(canvas){");
                    sw.WriteLine("        var canv;");
                    sw.WriteLine("        var that = this;");
                    sw.WriteLine("        this.text = '';");
                    sw.WriteLine("        this.font = '12pt sans-serif';");
                    // Defaults to 'false'; initAuth sets every key to 'true'. enabled selects the
                    // draw branch and also gates btnPressed, so a disabled key never edits
                    // anything.
                    sw.WriteLine("        this.enabled = 'false'");
                    sw.WriteLine("        this.bg_color_inactive = '#ACA899'");
                    sw.WriteLine("        this.bg_color = '#000000';");
                    sw.WriteLine("        this.fg_color = '#000000';");
                    sw.WriteLine("        this.mouseDown = 'false';");
                    // Read only in the non-enabled branch of draw: 'txtuser' shows txtUser,
                    // 'txtpwd' shows one asterisk per password character, and any other value is
                    // painted as its own label.
                    sw.WriteLine("        this.type = '';");
                    sw.WriteLine("");
                    sw.WriteLine("        function constr(){");
                    sw.WriteLine("            canv = canvas;");
                    sw.WriteLine("        };constr();");
                    sw.WriteLine("");
                    // Repaints the whole canvas from the current state. For an enabled key that is
                    // pressed, the label moves 2.5 px right and down and the effect is stretched 5
                    // px past the bottom for a sunken look. For example, a pressed 28×28 key gets
                    // the effect drawn 28×33 and its label centred at (16.5, 16.5) instead of (14,
                    // 14).
                    sw.WriteLine("        this.draw = function(){");
                    sw.WriteLine("            var context = canv.getContext('2d');");
                    sw.WriteLine("            var txtOffset = 0;");
                    sw.WriteLine("            var effectOffset = 0;");
                    sw.WriteLine("");
                    // Clearing first keeps the previous frame from showing through, for example
                    // the shifted label when toggling between pressed and released.
                    sw.WriteLine("            context.clearRect(0, 0, canv.width, canv.height);");
                    sw.WriteLine("");
                    sw.WriteLine("            if (this.enabled == 'true'){");
                    sw.WriteLine("                if (this.mouseDown == 'true'){");
                    sw.WriteLine("                    txtOffset = 2.5;");
                    sw.WriteLine("                    effectOffset = 5;");
                    sw.WriteLine("                }");
                    sw.WriteLine("");
                    sw.WriteLine("                drawEffect(context, 'metallic_2', 0, 0, canv.width, canv.height + effectOffset, this.bg_color, this.bg_color);");
                    sw.WriteLine("");
                    sw.WriteLine("                context.fillStyle = this.fg_color;");
                    sw.WriteLine("                context.textBaseline = 'middle';");
                    sw.WriteLine("                context.font = this.font;");
                    sw.WriteLine("");
                    // An empty label draws no text, but the key still gets its background and
                    // border.
                    sw.WriteLine("                if (this.text != null &&  this.text.length > 0){");
                    sw.WriteLine("                    context.textAlign = 'center';");
                    sw.WriteLine("                    context.fillText(this.text, (canv.width / 2) + txtOffset, (canv.height / 2) + txtOffset);");
                    sw.WriteLine("                }");
                    sw.WriteLine("");
                    sw.WriteLine("            }else{");
                    // In this branch a user-type or password-type key uses the inactive background
                    // whenever its own box is not the focused one, so the focused field stands
                    // out.
                    sw.WriteLine("                if (((this.type == 'txtuser') && (focusedButton != 'btnUser')) || ((this.type == 'txtpwd') && (focusedButton != 'btnPwd')))");
                    sw.WriteLine("                    context.fillStyle = this.bg_color_inactive;");
                    sw.WriteLine("                else");
                    sw.WriteLine("                context.fillStyle = this.bg_color;");
                    sw.WriteLine("                context.fillRect(0,0,canv.width,canv.height);");
                    sw.WriteLine("                context.textAlign = 'left';");
                    sw.WriteLine("                context.textBaseline = 'middle';");
                    sw.WriteLine("                context.fillStyle = this.fg_color;");
                    sw.WriteLine("                context.font = this.font;");
                    sw.WriteLine("");
                    sw.WriteLine("                if (this.type == 'txtuser'){");
                    sw.WriteLine("                    if (txtUser != null && txtUser.length > 0)");
                    sw.WriteLine("                        context.fillText(txtUser, 2, canv.height / 2);");
                    sw.WriteLine("                }else if (this.type == 'txtpwd'){");
                    sw.WriteLine("                    if (txtPwd != null && txtPwd.length > 0){");
                    sw.WriteLine("                        var hiddenText = '';");
                    // Only the length is shown; for example 'abc' is painted as '***'.
                    sw.WriteLine("                        for (var i = 0; i < txtPwd.length; i++)");
                    sw.WriteLine("                            hiddenText += '*';");
                    sw.WriteLine("");
                    sw.WriteLine("                        context.fillText(hiddenText, 2, canv.height / 2);");
                    sw.WriteLine("                    }");
                    sw.WriteLine("                }else{");
                    sw.WriteLine("                    context.fillText(this.type, 2, canv.height / 2);");
                    sw.WriteLine("                }");
                    sw.WriteLine("            }");
                    sw.WriteLine("");
                    // drawBorder receives 'false' for a disabled or pressed key and 'true'
                    // otherwise. canvas is the constructor argument, the same object as canv.
                    sw.WriteLine("            if (this.enabled == 'false' || this.mouseDown == 'true')");
                    sw.WriteLine("                drawBorder(context, 'false', canvas.width, canvas.height);");
                    sw.WriteLine("            else");
                    sw.WriteLine("                drawBorder(context, 'true', canvas.width, canvas.height);");
                    sw.WriteLine("        }");
                    sw.WriteLine("");
                    // A click counts only when the release comes on the same key after a press.
                    // 'down' arms the key, 'up' fires btnPressed only if it is armed, and 'out'
                    // disarms it, so dragging off a key cancels the press. The touch cases mirror
                    // this, and every branch redraws so the pressed look follows the pointer.
                    sw.WriteLine("        function mouseEvent(e, type){");
                    sw.WriteLine("            switch(type){");
                    sw.WriteLine("                case 'down':");
                    sw.WriteLine("                    that.mouseDown = 'true';");
                    sw.WriteLine("                    that.draw();");
                    sw.WriteLine("                    break;");
                    sw.WriteLine("                case 'up':");
                    sw.WriteLine("                    if (that.mouseDown == 'true'){");
                    sw.WriteLine("                        that.mouseDown = 'false';");
                    sw.WriteLine("                        that.btnPressed();");
                    sw.WriteLine("                        that.draw();");
                    sw.WriteLine("                    }");
                    sw.WriteLine("                    break;");
                    sw.WriteLine("                case 'out':");
                    sw.WriteLine("                    that.mouseDown = 'false';");
                    sw.WriteLine("                    that.draw();");
                    sw.WriteLine("                    break;");
                    sw.WriteLine("                case 'touchdown':");
                    // Cancelling touchstart stops the browser from following the touch with
                    // emulated mouse events, which would otherwise run the down/up path a second
                    // time and type the key twice.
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
                    sw.WriteLine("");
                    // Does nothing for a disabled key or an empty label. Otherwise it first syncs
                    // the mirrors from both inputs and then dispatches on the key's current label,
                    // so after toggleKeys the same key inserts its shifted character. It returns
                    // false in every case.
                    sw.WriteLine("        this.btnPressed = function(){");
                    sw.WriteLine("            if (that.enabled == 'true'){");
                    sw.WriteLine("                if (that.text != null && that.text.length > 0){");
                    sw.WriteLine("");
                    sw.WriteLine("                    var txtBoxUser;");
                    sw.WriteLine("                    var txtBoxPwd;");
                    sw.WriteLine("                    txtBoxUser = document.getElementById(\"txtUser\");");
                    sw.WriteLine("                    txtUser = txtBoxUser.value;");
                    sw.WriteLine("");
                    sw.WriteLine("                    txtBoxPwd = document.getElementById(\"txtPwd\");");
                    sw.WriteLine("                    txtPwd = txtBoxPwd.value;");
                    sw.WriteLine("");
                    sw.WriteLine("                    switch(that.text){");
                    // Sends only when both boxes are non-empty; otherwise the dialog stays open
                    // without any message. After sending, the boxes keep their text until initAuth
                    // clears them on the next run.
                    sw.WriteLine("                        case 'OK':");
                    sw.WriteLine("                            if (txtUser != null && txtPwd != null && txtUser.length > 0 && txtPwd.length > 0){");
                    sw.WriteLine("                                sendRequestAccessInformation(txtUser, txtPwd, authorization, fieldID)");
                    sw.WriteLine("                                auth.dialog('close');");
                    sw.WriteLine("                            }");
                    sw.WriteLine("                            break;");
                    sw.WriteLine("                        case 'ESC':");
                    sw.WriteLine("                            auth.dialog('close');");
                    sw.WriteLine("                            break;");
                    // Empties only the focused box; the other box is left untouched.
                    sw.WriteLine("                        case 'CLR':");
                    sw.WriteLine("                            firstClickAuth = 'true';");
                    sw.WriteLine("                            if (focusedButton == 'btnUser'){");
                    sw.WriteLine("                                txtUser = '';");
                    sw.WriteLine("                                txtBoxUser.value = '';");
                    sw.WriteLine("                            }else if (focusedButton == 'btnPwd'){");
                    sw.WriteLine("                                txtPwd = '';");
                    sw.WriteLine("                                txtBoxPwd.value = '';");
                    sw.WriteLine("                            }");
                    sw.WriteLine("                            break;");
                    // With no selection, BS removes the character before the caret: for 'abc' with
                    // the caret at 2, substring(0,1) + substring(2) gives 'ac' and the caret moves
                    // to 1. At position 0 nothing changes. With a selection the selected text
                    // goes: for 'abcd' with 1–3 selected, the result is 'ad' with the caret at 1.
                    // The caret is set explicitly after the value is replaced.
                    sw.WriteLine("                        case 'BS':");
                    sw.WriteLine("                            if (focusedButton == 'btnUser'){");
                    sw.WriteLine("                                var selStart = txtBoxUser.selectionStart;");
                    sw.WriteLine("                                var selEnd = txtBoxUser.selectionEnd;");
                    sw.WriteLine("");
                    sw.WriteLine("                                if (selStart == selEnd){");
                    sw.WriteLine("                                    if (selStart > 0){");
                    sw.WriteLine("                                        var str1 = txtUser.substring(0, selStart - 1);");
                    sw.WriteLine("                                        var str2 = txtUser.substring(selStart);");
                    sw.WriteLine("                                        txtUser = str1 + str2;");
                    sw.WriteLine("                                        txtBoxUser.value = txtUser;");
                    sw.WriteLine("");
                    sw.WriteLine("                                        txtBoxUser.selectionStart = selStart - 1;");
                    sw.WriteLine("                                        txtBoxUser.selectionEnd = selStart - 1;");
                    sw.WriteLine("                                    }");
                    sw.WriteLine("                                }else if (selStart < selEnd){");
                    sw.WriteLine("                                    var str1 = txtUser.substring(0, selStart);");
                    sw.WriteLine("                                    var str2 = txtUser.substring(selEnd);");
                    sw.WriteLine("                                    txtUser = str1 + str2;");
                    sw.WriteLine("                                    txtBoxUser.value = txtUser;");
                    sw.WriteLine("");
                    sw.WriteLine("                                    txtBoxUser.selectionStart = selStart;");
                    sw.WriteLine("                                    txtBoxUser.selectionEnd = selStart;");
                    sw.WriteLine("                                }");
                    sw.WriteLine("                                if (txtUser.length == 0)");
                    sw.WriteLine("                                    firstClickAuth = 'true';");
                    // Same caret and selection arithmetic as the user branch, applied to the
                    // password box and its mirror.
                    sw.WriteLine("                            }else if (focusedButton == 'btnPwd'){");
                    sw.WriteLine("                                var selStart = txtBoxPwd.selectionStart;");
                    sw.WriteLine("                                var selEnd = txtBoxPwd.selectionEnd;");
                    sw.WriteLine("");
                    sw.WriteLine("                                if (selStart == selEnd){");
                    sw.WriteLine("                                    if (selStart > 0){");
                    sw.WriteLine("                                        var str1 = txtPwd.substring(0, selStart - 1);");
                    sw.WriteLine("                                        var str2 = txtPwd.substring(selStart);");
                    sw.WriteLine("                                        txtPwd = str1 + str2;");
                    sw.WriteLine("                                        txtBoxPwd.value = txtPwd;");
                    sw.WriteLine("");
                    sw.WriteLine("                                        txtBoxPwd.selectionStart = selStart - 1;");
                    sw.WriteLine("                                        txtBoxPwd.selectionEnd = selStart - 1;");
                    sw.WriteLine("                                    }");
                    sw.WriteLine("                                }else if (selStart < selEnd){");
                    sw.WriteLine("                                    var str1 = txtPwd.substring(0, selStart);");
                    sw.WriteLine("                                    var str2 = txtPwd.substring(selEnd);");
                    sw.WriteLine("                                    txtPwd = str1 + str2;");
                    sw.WriteLine("                                    txtBoxPwd.value = txtPwd;");
                    sw.WriteLine("");
                    sw.WriteLine("                                    txtBoxPwd.selectionStart = selStart;");
                    sw.WriteLine("                                    txtBoxPwd.selectionEnd = selStart;");
                    sw.WriteLine("                                }");
                    sw.WriteLine("                                if (txtPwd.length == 0)");
                    sw.WriteLine("                                    firstClickAuth = 'true';");
                    sw.WriteLine("                            }");
                    sw.WriteLine("                            break;");
                    // The call uses this because mouseEvent calls that.btnPressed(), so this is
                    // the key instance here.
                    sw.WriteLine("                        case '^':");
                    sw.WriteLine("                            this.toggleKeys();");
                    sw.WriteLine("                            break;");
                    // Any other label is inserted at the caret or replaces the selection, and the
                    // caret is placed at selStart + 1, which assumes a one-character label. For
                    // example, 'ac' with the caret at 1 plus key 'B' gives 'aBc' with the caret at
                    // 2; the wide key inserts a space the same way.
                    sw.WriteLine("                        default:");
                    sw.WriteLine("                            if (focusedButton == 'btnUser'){");
                    sw.WriteLine("                                var selStart = txtBoxUser.selectionStart;");
                    sw.WriteLine("                                var selEnd = txtBoxUser.selectionEnd;");
                    sw.WriteLine("");
                    sw.WriteLine("                                if (selStart == selEnd){");
                    sw.WriteLine("                                    var str1 = txtUser.substring(0, selStart);");
                    sw.WriteLine("                                    var str2 = txtUser.substring(selStart);");
                    sw.WriteLine("                                    txtUser = str1 + that.text + str2;");
                    sw.WriteLine("                                    txtBoxUser.value = txtUser;");
                    sw.WriteLine("                                }else if (selStart < selEnd){");
                    sw.WriteLine("                                    var str1 = txtUser.substring(0, selStart);");
                    sw.WriteLine("                                    var str2 = txtUser.substring(selEnd);");
                    sw.WriteLine("                                    txtUser = str1 + that.text + str2;");
                    sw.WriteLine("                                    txtBoxUser.value = txtUser;");
                    sw.WriteLine("                                }");
                    sw.WriteLine("                                txtBoxUser.selectionStart = selStart + 1;");
                    sw.WriteLine("                                txtBoxUser.selectionEnd = selStart + 1;");
                    sw.WriteLine("");
                    sw.WriteLine("                            }else if (focusedButton == 'btnPwd'){");
                    sw.WriteLine("                                var selStart = txtBoxPwd.selectionStart;");
                    sw.WriteLine("                                var selEnd = txtBoxPwd.selectionEnd;");
                    sw.WriteLine("");
                    sw.WriteLine("                                if (selStart == selEnd){");
                    sw.WriteLine("                                    var str1 = txtPwd.substring(0, selStart);");
                    sw.WriteLine("                                    var str2 = txtPwd.substring(selStart);");
                    sw.WriteLine("                                    txtPwd = str1 + that.text + str2;");
                    sw.WriteLine("                                    txtBoxPwd.value = txtPwd;");
                    sw.WriteLine("                                }else if (selStart < selEnd){");
                    sw.WriteLine("                                    var str1 = txtPwd.substring(0, selStart);");
                    sw.WriteLine("                                    var str2 = txtPwd.substring(selEnd);");
                    sw.WriteLine("                                    txtPwd = str1 + that.text + str2;");
                    sw.WriteLine("                                    txtBoxPwd.value = txtPwd;");
                    sw.WriteLine("                                }");
                    sw.WriteLine("                                txtBoxPwd.selectionStart = selStart + 1;");
                    sw.WriteLine("                                txtBoxPwd.selectionEnd = selStart + 1;");
                    sw.WriteLine("                            }");
                    sw.WriteLine("                            firstClickAuth = 'false';");
                    sw.WriteLine("                            break;");
                    sw.WriteLine("                    }");
                    sw.WriteLine("");
                    sw.WriteLine("                }");
                    sw.WriteLine("            }");
                    sw.WriteLine("            return false;");
                    sw.WriteLine("        }");
                    sw.WriteLine("");
                    // Flips smallKeysAuth, recolours key 50 (the ^ key) to show the state, and
                    // relabels and redraws every key in authButtons from the matching table. The
                    // loop runs over all 51 keys, so both tables must stay as long as authButtons.
                    sw.WriteLine("        this.toggleKeys = function(){");
                    sw.WriteLine("            if (smallKeysAuth == 'true'){");
                    sw.WriteLine("                smallKeysAuth = 'false';");
                    sw.WriteLine("                authButtons[50].bg_color = '#ECE9D8';");
                    sw.WriteLine("            }else{");
                    sw.WriteLine("                smallKeysAuth = 'true';");
                    sw.WriteLine("                authButtons[50].bg_color = '#4682B4';");
                    sw.WriteLine("            }");
                    sw.WriteLine("");
                    sw.WriteLine("            for (var i = 0; i < authButtons.length; i++){");
                    sw.WriteLine("                if (smallKeysAuth == 'true')");
                    sw.WriteLine("                    authButtons[i].text = authTextsSmall[i];");
                    sw.WriteLine("                else");
                    sw.WriteLine("                    authButtons[i].text = authTexts[i];");
                    sw.WriteLine("");
                    sw.WriteLine("                authButtons[i].draw();");
                    sw.WriteLine("            }");
                    sw.WriteLine("        }");
                    sw.WriteLine("");
                    // Non-positive sizes are ignored. Assigning canvas width or height resets the
                    // canvas bitmap, so the draw that follows is what makes the key visible again.
                    sw.WriteLine("        this.resize = function(w, h, ft){");
                    sw.WriteLine("            if (w > 0 && h > 0){");
                    sw.WriteLine("                canv.width = w;");
                    sw.WriteLine("                canv.height = h;");
                    sw.WriteLine("                this.font = ft;");
                    sw.WriteLine("                this.draw();");
                    sw.WriteLine("            }");
                    sw.WriteLine("        }");
                    sw.WriteLine("");
                    // These closures forward to mouseEvent with the event kind. They are attached
                    // to the canvas, where this is the canvas, so they go through mouseEvent,
                    // which works on that.
                    sw.WriteLine("        this.mousedown = function(e){mouseEvent(e,'down')};");
                    sw.WriteLine("        this.mouseup = function(e){mouseEvent(e,'up')};");
                    sw.WriteLine("        this.mouseout = function(e){mouseEvent(e,'out')};");
                    sw.WriteLine("        this.touchdown = function(e){mouseEvent(e,'touchdown')};");
                    sw.WriteLine("        this.touchup = function(e){mouseEvent(e,'touchup')};");
                    sw.WriteLine("");
                    sw.WriteLine("    };");
                    sw.WriteLine("");
                    // Mouse handlers are set through on* properties, which replace any earlier
                    // handler on the canvas. Touch handlers go through addEventListener, which
                    // adds another listener on each call, so this must run once per canvas, as
                    // initAuth does.
                    sw.WriteLine("    authButton.prototype.addMouseEventHandler = function(canv){");
                    sw.WriteLine("        canv.onmousedown = this.mousedown;");
                    sw.WriteLine("        canv.onmouseup = this.mouseup;");
                    sw.WriteLine("        canv.onmouseout = this.mouseout;");
                    sw.WriteLine("        canv.addEventListener('touchstart', this.touchdown, false);");
                    sw.WriteLine("        canv.addEventListener('touchend', this.touchup, false);");
                    sw.WriteLine("    }");
                    sw.WriteLine("");
                    // Each call resets focus, both mirrors and firstClickAuth, and re-reads
                    // fieldID and authorization from the parent window's #divAuth jQuery data, so
                    // a parent with jQuery is required. Only the first call builds the inputs and
                    // keys. Later calls just empty the two boxes. setSizeAuth and toggleKeys need
                    // the elements and authButtons built here.
                    sw.WriteLine("    function initAuth(){");
                    sw.WriteLine("        var x = 0;");
                    sw.WriteLine("        var y = 0;");
                    sw.WriteLine("        var btnWidth = 28;");
                    sw.WriteLine("        var btnHeight = 28;");
                    sw.WriteLine("        var div = null;");
                    sw.WriteLine("        var canvas = null;");
                    sw.WriteLine("        var txtBox = null;");
                    sw.WriteLine("        var btn = null;");
                    sw.WriteLine("");
                    sw.WriteLine("        focusedButton = 'btnUser';");
                    sw.WriteLine("        txtUser = '';");
                    sw.WriteLine("        txtPwd = '';");
                    // Prefixing '' turns the stored value into a string (7 becomes '7', and a
                    // missing value becomes 'undefined'); authorization is kept as stored.
                    sw.WriteLine("        fieldID = '' + window.parent.$('#divAuth').data('fieldID');");
                    sw.WriteLine("        authorization = window.parent.$('#divAuth').data('authorization');");
                    sw.WriteLine("        firstClickAuth = 'true';");
                    sw.WriteLine("");
                    sw.WriteLine("        if (authInitialized == 'false'){");
                    sw.WriteLine("            authInitialized = 'true';");
                    sw.WriteLine("");
                    // The two inputs fill the top two rows, each 11 keys wide (308 px at 28 px
                    // keys). The password input's type masks its own display, and each onfocus
                    // handler is what sets focusedButton.
                    sw.WriteLine("            div = document.getElementById(\"auth_user\");");
                    sw.WriteLine("            div.style.left = '0px';");
                    sw.WriteLine("            div.style.top = '0px';");
                    sw.WriteLine("            div.style.width = (btnWidth * 11) + 'px';");
                    sw.WriteLine("            div.style.height = btnHeight + 'px';");
                    sw.WriteLine("            txtBox = document.createElement('input');");
                    sw.WriteLine("            txtBox.id = 'txtUser';");
                    sw.WriteLine("            txtBox.type = 'text';");
                    sw.WriteLine("            txtBox.style.width = '100%';");
                    sw.WriteLine("            txtBox.style.height = '100%';");
                    sw.WriteLine("            txtBox.style.backgroundColor = '#000000';");
                    sw.WriteLine("            txtBox.style.color = '#14FF14';");
                    sw.WriteLine("            txtBox.style.font = 'bold 14pt sans-serif';");
                    sw.WriteLine("            txtBox.onfocus = function(){focusedButton = 'btnUser';};");
                    sw.WriteLine("            div.appendChild(txtBox);");
                    sw.WriteLine("");
                    sw.WriteLine("            div = document.getElementById(\"auth_pwd\");");
                    sw.WriteLine("            div.style.left = '0px';");
                    sw.WriteLine("            div.style.top = btnHeight + 'px';");
                    sw.WriteLine("            div.style.width = (btnWidth * 11) + 'px';");
                    sw.WriteLine("            div.style.height = btnHeight + 'px';");
                    sw.WriteLine("            txtBox = document.createElement('input');");
                    sw.WriteLine("            txtBox.id = 'txtPwd';");
                    sw.WriteLine("            txtBox.type = 'password';");
                    sw.WriteLine("            txtBox.style.width = '100%';");
                    sw.WriteLine("            txtBox.style.height = '100%';");
                    sw.WriteLine("            txtBox.style.backgroundColor = '#000000';");
                    sw.WriteLine("            txtBox.style.color = '#14FF14';");
                    sw.WriteLine("            txtBox.style.font = 'bold 14pt sans-serif';");
                    sw.WriteLine("            txtBox.onfocus = function(){focusedButton = 'btnPwd';};");
                    sw.WriteLine("            div.appendChild(txtBox);");
                    sw.WriteLine("");
                    // Key i sits at column i % 11 and row floor(i / 11), starting below the two
                    // input rows. For example i = 25 ('N') is column 3, row 2, so left is 84 px
                    // and top is 56 + 56 = 112 px. In the last row, keys 44–48 take columns 0–4,
                    // the space key spans columns 5–8, ^ is moved to column 9, and OK (column 10,
                    // row 3, double height) fills column 10. The grid is 11 columns by 7 rows in
                    // all.
                    sw.WriteLine("            for (var i = 0; i < authIDs.length; i++){");
                    sw.WriteLine("                x = i % 11;");
                    sw.WriteLine("                y = Math.floor(i / 11);");
                    sw.WriteLine("                w = btnWidth;");
                    sw.WriteLine("                h = btnHeight");
                    sw.WriteLine("");
                    // Without this, key 50 would land at column 6 and overlap the four-wide space
                    // key that starts at column 5.
                    sw.WriteLine("                if (i == 50)");
                    sw.WriteLine("                    x = 9;");
                    sw.WriteLine("");
                    sw.WriteLine("                div = document.getElementById(authIDs[i]);");
                    sw.WriteLine("                div.style.left = (x * btnWidth) + 'px';");
                    sw.WriteLine("                div.style.top = (btnHeight * 2) + (y * btnHeight) + 'px';");
                    sw.WriteLine("                if (i == 49)");
                    sw.WriteLine("                    w = 4 * btnWidth;");
                    sw.WriteLine("                else");
                    sw.WriteLine("                    w = btnWidth;");
                    sw.WriteLine("                if (i == 43)");
                    sw.WriteLine("                    h = 2 * btnHeight;");
                    sw.WriteLine("                else");
                    sw.WriteLine("                    h = btnHeight;");
                    sw.WriteLine("");
                    sw.WriteLine("                div.style.width = w + 'px';");
                    sw.WriteLine("                div.style.height = h + 'px';");
                    // Each canvas bitmap is sized to its div, so at the base size one canvas pixel
                    // maps to one CSS pixel.
                    sw.WriteLine("                canvas = document.createElement('canvas');");
                    sw.WriteLine("                canvas.width = w;");
                    sw.WriteLine("                canvas.height = h;");
                    sw.WriteLine("                btn = new authButton(canvas);");
                    sw.WriteLine("                btn.text = authTexts[i];");
                    sw.WriteLine("");
                    // CLR and OK get their own backgrounds and every other key the shared default;
                    // toggleKeys later changes key 50's colour between the same default and its
                    // shifted colour.
                    sw.WriteLine("                switch (i){");
                    sw.WriteLine("                    case 21:");
                    sw.WriteLine("                        btn.bg_color = '#FFA500';");
                    sw.WriteLine("                        break;");
                    sw.WriteLine("                    case 43:");
                    sw.WriteLine("                        btn.bg_color = '#008000';");
                    sw.WriteLine("                        break;");
                    sw.WriteLine("                    default:");
                    sw.WriteLine("                        btn.bg_color = '#ECE9D8';");
                    sw.WriteLine("                        break;");
                    sw.WriteLine("                }");
                    // BS, CLR, ESC and OK, the multi-letter labels in the right column, use 8pt to
                    // fit a 28 px key; setSizeAuth scales the same four indexes from 8pt.
                    sw.WriteLine("                if (i == 10 || i == 21 || i == 32 || i == 43)");
                    sw.WriteLine("                    btn.font = '8pt sans-serif';");
                    sw.WriteLine("");
                    // The key is enabled before its first draw so it paints in the active style,
                    // and handlers are attached only after that draw.
                    sw.WriteLine("                btn.enabled = 'true';");
                    sw.WriteLine("                btn.draw();");
                    sw.WriteLine("                btn.addMouseEventHandler(canvas);");
                    sw.WriteLine("                div.appendChild(canvas);");
                    sw.WriteLine("");
                    // Stored at index i so authButtons[i] lines up with authIDs[i] and with both
                    // label tables.
                    sw.WriteLine("                authButtons[i] = btn;");
                    sw.WriteLine("            }");
                    sw.WriteLine("        }else{");
                    // On later calls the keyboard is reused as is, including a shifted state left
                    // by ^; only the two boxes are emptied.
                    sw.WriteLine("            txtBox = document.getElementById(\"txtUser\");");
                    sw.WriteLine("            txtBox.value = '';");
                    sw.WriteLine("");
                    sw.WriteLine("            txtBox = document.getElementById(\"txtPwd\");");
                    sw.WriteLine("            txtBox.value = '';");
                    sw.WriteLine("        }");
                    sw.WriteLine("");
                    sw.WriteLine("    }");
                    sw.WriteLine("");
                    // Bound on the page window at script load. Enter submits like OK, but only
                    // while the auth dialog is open and both boxes are non-empty, and it also
                    // empties both boxes before closing.
                    sw.WriteLine("    $(this).keypress(function(e){");
                    sw.WriteLine("        if (e.keyCode == $.ui.keyCode.ENTER){");
                    sw.WriteLine("            if (auth.dialog('isOpen') == true){");
                    sw.WriteLine("            var txtBoxUser = document.getElementById(\"txtUser\");");
                    sw.WriteLine("            txtUser = txtBoxUser.value;");
                    sw.WriteLine("");
                    sw.WriteLine("            var txtBoxPwd = document.getElementById(\"txtPwd\");");
                    sw.WriteLine("            txtPwd = txtBoxPwd.value;");
                    sw.WriteLine("");
                    sw.WriteLine("            if (txtUser != null && txtPwd != null && txtUser.length > 0 && txtPwd.length > 0){");
                    sw.WriteLine("                sendRequestAccessInformation(txtUser, txtPwd, authorization, fieldID)");
                    sw.WriteLine("                txtBoxUser.value = '';");
                    sw.WriteLine("                txtBoxPwd.value = '';");
                    sw.WriteLine("                auth.dialog('close');");
                    sw.WriteLine("            }");
                    sw.WriteLine("            }");
                    sw.WriteLine("        }");
                    sw.WriteLine("    })");
                    sw.WriteLine("");
                    // Turns a new dialog size w×h into one uniform scale for the 11×7 grid of 28
                    // px cells, after subtracting the content padding, title bar height and resize
                    // handle height. For example, w = 630 with 14 px padding gives 616 / 308 = 2,
                    // and h = 450 with 14 + 30 + 12 px removed gives 394 / 196 ≈ 2.01, so the
                    // factor is 2. Math.max keeps the factor at least 1, so the layout never
                    // shrinks below its base size.
                    sw.WriteLine("    function setSizeAuth(w, h){");
                    sw.WriteLine("        var btnWidth = 28;");
                    sw.WriteLine("        var btnHeight = 28;");
                    sw.WriteLine("        var paddingleft = parseFloat($('.ui-dialog-content').css('padding-left'));");
                    sw.WriteLine("        var paddingtop = parseFloat($('.ui-dialog-content').css('padding-top'));");
                    sw.WriteLine("        var titlebarheight = parseFloat($('.ui-dialog-titlebar').css('height'));");
                    sw.WriteLine("        var resizebuttonheight = parseFloat($('.ui-resizable-se').css('height'));");
                    sw.WriteLine("        var xFactor = (w - paddingleft) / (11 * btnWidth);");
                    sw.WriteLine("        var yFactor = (h - paddingtop - titlebarheight - resizebuttonheight) / (7 * btnHeight);");
                    sw.WriteLine("        var factor = Math.max(1, Math.min(xFactor, yFactor));");
                    sw.WriteLine("");
                    // Because of Math.max, this test fails only when the factor is NaN, which
                    // happens when one of the measured CSS values cannot be parsed; in that case
                    // nothing is resized or stored.
                    sw.WriteLine("        if (factor >= 1){");
                    // The accepted size is written back onto the parent's #divAuth data under
                    // newWidth and newHeight.
                    sw.WriteLine("            window.parent.$('#divAuth').data('newWidth', w);");
                    sw.WriteLine("            window.parent.$('#divAuth').data('newHeight', h);");
                    sw.WriteLine("");
                    // The input rows scale with the keys and their fonts grow from 14pt; auth_user
                    // keeps top 0, and auth_pwd moves down by one scaled row.
                    sw.WriteLine("            div = document.getElementById(\"auth_user\");");
                    sw.WriteLine("            div.style.width = 11 * btnWidth * factor + 'px';");
                    sw.WriteLine("            div.style.height = btnHeight * factor + 'px';");
                    sw.WriteLine("");
                    sw.WriteLine("            div = document.getElementById(\"auth_pwd\");");
                    sw.WriteLine("            div.style.width = 11 * btnWidth * factor + 'px';");
                    sw.WriteLine("            div.style.height = btnHeight * factor + 'px';");
                    sw.WriteLine("            div.style.top = btnHeight * factor + 'px';");
                    sw.WriteLine("");
                    sw.WriteLine("            txtBox = document.getElementById(\"txtUser\");");
                    sw.WriteLine("            txtBox.style.font = 'bold ' + 14 * factor + 'pt sans-serif';");
                    sw.WriteLine("");
                    sw.WriteLine("            txtBox = document.getElementById(\"txtPwd\");");
                    sw.WriteLine("            txtBox.style.font = 'bold ' + 14 * factor + 'pt sans-serif';");
                    sw.WriteLine("");
                    // Same grid as initAuth, multiplied by the factor. At factor 2, 'N' moves to
                    // left 168 px and top 224 px and becomes 56×56.
                    sw.WriteLine("            for (var i = 0; i < authIDs.length; i++){");
                    sw.WriteLine("                x = i % 11;");
                    sw.WriteLine("                y = Math.floor(i / 11);");
                    sw.WriteLine("                newWidth = 0;");
                    sw.WriteLine("                newHeight = 0;");
                    sw.WriteLine("");
                    sw.WriteLine("                if (i == 50)");
                    sw.WriteLine("                    x = 9;");
                    sw.WriteLine("");
                    sw.WriteLine("                div = document.getElementById(authIDs[i]);");
                    sw.WriteLine("                div.style.left = (x * btnWidth * factor) + 'px';");
                    sw.WriteLine("                div.style.top = (btnHeight * 2) * factor + (y * btnHeight * factor) + 'px';");
                    sw.WriteLine("");
                    sw.WriteLine("                if (i == 49)");
                    sw.WriteLine("                    newWidth = 4 * btnWidth * factor;");
                    sw.WriteLine("                else");
                    sw.WriteLine("                    newWidth = btnWidth * factor;");
                    sw.WriteLine("                if (i == 43)");
                    sw.WriteLine("                    newHeight = 2 * btnHeight * factor;");
                    sw.WriteLine("                else");
                    sw.WriteLine("                    newHeight = btnHeight * factor;");
                    sw.WriteLine("");
                    sw.WriteLine("                div.style.width = newWidth + 'px';");
                    sw.WriteLine("                div.style.height = newHeight + 'px';");
                    sw.WriteLine("");
                    // Fonts scale from the same bases as in initAuth; at factor 1.5 they become
                    // '12pt' for the small keys and '18pt' for the rest. resize also repaints each
                    // canvas at its new size.
                    sw.WriteLine("                if (i == 10 || i == 21 || i == 32 || i == 43)");
                    sw.WriteLine("                    authButtons[i].resize(newWidth, newHeight, 8 * factor + 'pt sans-serif');");
                    sw.WriteLine("                else");
                    sw.WriteLine("                    authButtons[i].resize(newWidth, newHeight, 12 * factor + 'pt sans-serif');");
                    sw.WriteLine("            }");
                    sw.WriteLine("");
                    sw.WriteLine("        }");
                    sw.WriteLine("    }");
                    sw.WriteLine("");
                    sw.WriteLine("");
                    sw.WriteLine("</script>");
                    sw.WriteLine("");
                    sw.WriteLine("<body>");
                    // Every id that initAuth looks up (auth_user, auth_pwd and each entry of
                    // authIDs) must exist here, since it sets style on the element it finds. The
                    // order of the divs does not matter, because the script sets every position.
                    sw.WriteLine("    <div id=\"mainauthdiv\" style=\"position:absolute;\">");
                    sw.WriteLine("    <div id=\"auth_user\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_pwd\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_clr\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_bs\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_esc\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_ok\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_1\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_2\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_3\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_4\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_5\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_6\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_7\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_8\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_9\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_0\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_a\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_b\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_c\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_d\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_e\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_f\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_g\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_h\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_i\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_j\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_k\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_l\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_m\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_n\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_o\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_p\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_q\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_r\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_s\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_t\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_u\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_v\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_w\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_x\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_y\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_z\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_point\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_minus\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_no\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_equal\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_exclamation\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_question\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_slash\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_tagopen\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_tagclose\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_space\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    <div id=\"auth_roof\" style=\"position:absolute;\"></div>");
                    sw.WriteLine("    </div>");
                    sw.WriteLine("</body>");
                    sw.WriteLine("</html>");
                    // Only drops the alias; closing happens in the finally block through stream.
                    sw = null;
                }
            }
            catch (Exception ex)
            {
                // These VB runtime helpers record the exception and then clear it, so any failure
                // ends here without reaching the caller, and a partly written file is still closed
                // by finally.
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
            finally
            {
                // Runs after success and failure alike. Close flushes the writer's buffered text,
                // so without it the end of the page might never reach the disk; the Dispose that
                // follows releases the same writer again, and stream is then cleared.
                file = null;
                if (stream != null)
                {
                    stream.Close();
                    stream.Dispose();
                    stream = null;
                }
            }
        }
    }
}
