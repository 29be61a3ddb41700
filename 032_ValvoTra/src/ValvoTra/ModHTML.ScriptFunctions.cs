/*
 * Builds the source text of browser-side JavaScript functions as C# strings, one private static
 * method per function group, each returning its script to other members of the partial class
 * ModHTML for placement in generated pages. Every method has the same shape: create a
 * StringBuilder, append each script line with AppendLine, and return the accumulated text. The
 * scripts cooperate through shared page state: jQuery UI dialogs on the elements divNumpad,
 * divASCII, divAuth and divAuthError, values stored on those elements with jQuery's data(), and
 * script-level variables numpad, ascii, auth, authError and ws read by the Show, request and
 * notify functions. The Create functions declare their dialogs with var, so each must run and its
 * returned dialog be stored in the matching script-level variable before the functions that open
 * that dialog are called.
 */
using System;
using System.Text;

namespace ValvoTra
{
    static partial class ModHTML
    {
        // isSpecialColor function
        private static string GetIsSpecialColorFunction()
        {
            // The builder is created inside the try, and every AppendLine adds the text plus
            // Environment.NewLine, so the returned script keeps one statement per line; the same
            // layout repeats in each method below.
            StringBuilder sb = null;
            try
            {
                sb = new StringBuilder();

                // The emitted isSpecialColor returns true only when col is exactly one of the
                // eight listed strings, the colors whose red, green and blue channels are each 00
                // or FF. The test is plain == on strings, so case and format matter: '#FF0000'
                // matches, but '#ff0000' or 'red' does not.
                sb.AppendLine("function isSpecialColor(col){");
                sb.AppendLine("       var col1 = \"#000000\";");
                sb.AppendLine("       var col2 = \"#FFFFFF\";");
                sb.AppendLine("       var col3 = \"#FF0000\";");
                sb.AppendLine("       var col4 = \"#00FF00\";");
                sb.AppendLine("       var col5 = \"#0000FF\";");
                sb.AppendLine("       var col6 = \"#FFFF00\";");
                sb.AppendLine("       var col7 = \"#00FFFF\";");
                sb.AppendLine("       var col8 = \"#FF00FF\";");
                sb.AppendLine("");
                // The comparisons are joined with ||, so evaluation stops at the first match; a
                // null or undefined col equals none of the literals and the result is false.
                sb.AppendLine("       return ((col == col1) || (col == col2) || (col == col3) || (col == col4) ||");
                sb.AppendLine("               (col == col5) || (col == col6) || (col == col7) || (col == col8))");
                sb.AppendLine("}");
            }
            catch (Exception ex)
            {
            }
            finally { }

            // The functions in the returned text look up their globals and helpers only when
            // called, so the text can be emitted before or after the scripts that define them.
            return sb.ToString();
        }
        // getColors function
        private static string GetColorsFunction()
        {
            StringBuilder sb = null;
            try
            {
                sb = new StringBuilder();

                // getColors maps a base color and an effect name to an array of shade strings.
                // metallic_2 fills four entries; metallic_3, metallic_4 and glass fill one;
                // metallic_1, an unknown effect, or a color outside the eight cases returns an
                // empty array, so callers must check colors.length before indexing.
                sb.AppendLine("function getColors(col, effect){");
                // The array is created before the switch so that every path, unmatched ones
                // included, returns an array rather than undefined.
                sb.AppendLine("       var colors = new Array();");
                sb.AppendLine("       switch (effect){");
                // metallic_1 breaks at once, so it yields an empty array for every color.
                sb.AppendLine("               case 'metallic_1':");
                sb.AppendLine("                       break;");
                sb.AppendLine("               case 'metallic_2':");
                // The inner switch compares strictly against uppercase '#RRGGBB' literals, the
                // same form isSpecialColor accepts. In each metallic_2 case the fourth entry
                // equals the input itself: getColors('#FF0000', 'metallic_2') returns four entries
                // ending in '#FF0000'.
                sb.AppendLine("                       switch (col){");
                sb.AppendLine("                               case '#000000':");
                sb.AppendLine("                                       colors[0] = '#191919';");
                sb.AppendLine("                                       colors[1] = '#414141';");
                sb.AppendLine("                                       colors[2] = '#464646';");
                sb.AppendLine("                                       colors[3] = '#000000';");
                sb.AppendLine("                                       break;");
                sb.AppendLine("                               case '#FFFFFF':");
                sb.AppendLine("                                       colors[0] = '#EBEBEB';");
                sb.AppendLine("                                       colors[1] = '#FFFFFF';");
                sb.AppendLine("                                       colors[2] = '#EBE1E1';");
                sb.AppendLine("                                       colors[3] = '#FFFFFF';");
                sb.AppendLine("                                       break;");
                sb.AppendLine("                               case '#FF0000':");
                sb.AppendLine("                                       colors[0] = '#FF4646';");
                sb.AppendLine("                                       colors[1] = '#FF3232';");
                sb.AppendLine("                                       colors[2] = '#FF7878';");
                sb.AppendLine("                                       colors[3] = '#FF0000';");
                sb.AppendLine("                                       break;");
                sb.AppendLine("                               case '#00FF00':");
                sb.AppendLine("                                       colors[0] = '#46FF46';");
                sb.AppendLine("                                       colors[1] = '#6EFF6E';");
                sb.AppendLine("                                       colors[2] = '#78FF78';");
                sb.AppendLine("                                       colors[3] = '#00FF00';");
                sb.AppendLine("                                       break;");
                sb.AppendLine("                               case '#0000FF':");
                sb.AppendLine("                                       colors[0] = '#4646FF';");
                sb.AppendLine("                                       colors[1] = '#6E6EFF';");
                sb.AppendLine("                                       colors[2] = '#5555FF';");
                sb.AppendLine("                                       colors[3] = '#0000FF';");
                sb.AppendLine("                                       break;");
                sb.AppendLine("                               case '#FFFF00':");
                sb.AppendLine("                                       colors[0] = '#FFFFB4';");
                sb.AppendLine("                                       colors[1] = '#FFFF96';");
                sb.AppendLine("                                       colors[2] = '#FFFF85';");
                sb.AppendLine("                                       colors[3] = '#FFFF00';");
                sb.AppendLine("                                       break;");
                sb.AppendLine("                               case '#00FFFF':");
                sb.AppendLine("                                       colors[0] = '#6EFFFF';");
                sb.AppendLine("                                       colors[1] = '#96FFFF';");
                sb.AppendLine("                                       colors[2] = '#55FFFF';");
                sb.AppendLine("                                       colors[3] = '#00FFFF';");
                sb.AppendLine("                                       break;");
                sb.AppendLine("                               case '#FF00FF':");
                sb.AppendLine("                                       colors[0] = '#FF4BFF';");
                sb.AppendLine("                                       colors[1] = '#FFAFFF';");
                sb.AppendLine("                                       colors[2] = '#FF7DFF';");
                sb.AppendLine("                                       colors[3] = '#FF00FF';");
                sb.AppendLine("                                       break;");
                // A col that matches no case leaves the inner switch with colors still empty, and
                // the outer break then returns that empty array.
                sb.AppendLine("                       }");
                sb.AppendLine("                       break;");
                // metallic_3, metallic_4 and glass set only colors[0], so their result has length
                // 1 and colors[1] is undefined for them.
                sb.AppendLine("               case 'metallic_3':");
                sb.AppendLine("                       switch (col){");
                sb.AppendLine("                               case '#000000':");
                sb.AppendLine("                                       colors[0] = '#6E6E6E';");
                sb.AppendLine("                                       break;");
                sb.AppendLine("                               case '#FFFFFF':");
                sb.AppendLine("                                       colors[0] = '#969696';");
                sb.AppendLine("                                       break;");
                sb.AppendLine("                               case '#FF0000':");
                sb.AppendLine("                                       colors[0] = '#FF9696';");
                sb.AppendLine("                                       break;");
                sb.AppendLine("                               case '#00FF00':");
                sb.AppendLine("                                       colors[0] = '#96FF96';");
                sb.AppendLine("                                       break;");
                sb.AppendLine("                               case '#0000FF':");
                sb.AppendLine("                                       colors[0] = '#9696FF';");
                sb.AppendLine("                                       break;");
                sb.AppendLine("                               case '#FFFF00':");
                // Yellow and cyan both map to '#FFFFFF' under metallic_3, so different inputs can
                // share one output shade.
                sb.AppendLine("                                       colors[0] = '#FFFFFF';");
                sb.AppendLine("                                       break;");
                sb.AppendLine("                               case '#00FFFF':");
                sb.AppendLine("                                       colors[0] = '#FFFFFF';");
                sb.AppendLine("                                       break;");
                sb.AppendLine("                               case '#FF00FF':");
                sb.AppendLine("                                       colors[0] = '#FF96FF';");
                sb.AppendLine("                                       break;");
                sb.AppendLine("                       }");
                sb.AppendLine("                       break;");
                sb.AppendLine("               case 'metallic_4':");
                sb.AppendLine("                       switch (col){");
                sb.AppendLine("                               case '#000000':");
                sb.AppendLine("                                       colors[0] = '#7D7D7D';");
                sb.AppendLine("                                       break;");
                sb.AppendLine("                               case '#FFFFFF':");
                sb.AppendLine("                                       colors[0] = '#C8C8C8';");
                sb.AppendLine("                                       break;");
                sb.AppendLine("                               case '#FF0000':");
                sb.AppendLine("                                       colors[0] = '#FF9696';");
                sb.AppendLine("                                       break;");
                sb.AppendLine("                               case '#00FF00':");
                sb.AppendLine("                                       colors[0] = '#96FF96';");
                sb.AppendLine("                                       break;");
                sb.AppendLine("                               case '#0000FF':");
                sb.AppendLine("                                       colors[0] = '#9696FF';");
                sb.AppendLine("                                       break;");
                sb.AppendLine("                               case '#FFFF00':");
                sb.AppendLine("                                       colors[0] = '#FFFFB4';");
                sb.AppendLine("                                       break;");
                sb.AppendLine("                               case '#00FFFF':");
                sb.AppendLine("                                       colors[0] = '#B4FFFF';");
                sb.AppendLine("                                       break;");
                sb.AppendLine("                               case '#FF00FF':");
                sb.AppendLine("                                       colors[0] = '#FF96FF';");
                sb.AppendLine("                                       break;");
                sb.AppendLine("                       }");
                sb.AppendLine("                       break;");
                // glass matches metallic_4 for some colors and differs for others: '#FF0000' gives
                // '#FFC8C8' here against '#FF9696' there, and '#00FF00' gives '#FFFFFF' against
                // '#96FF96'.
                sb.AppendLine("               case 'glass':");
                sb.AppendLine("                       switch (col){");
                sb.AppendLine("                               case '#000000':");
                sb.AppendLine("                                       colors[0] = '#7D7D7D';");
                sb.AppendLine("                                       break;");
                sb.AppendLine("                               case '#FFFFFF':");
                sb.AppendLine("                                       colors[0] = '#C8C8C8';");
                sb.AppendLine("                                       break;");
                sb.AppendLine("                               case '#FF0000':");
                sb.AppendLine("                                       colors[0] = '#FFC8C8';");
                sb.AppendLine("                                       break;");
                sb.AppendLine("                               case '#00FF00':");
                sb.AppendLine("                                       colors[0] = '#FFFFFF';");
                sb.AppendLine("                                       break;");
                sb.AppendLine("                               case '#0000FF':");
                sb.AppendLine("                                       colors[0] = '#9696FF';");
                sb.AppendLine("                                       break;");
                sb.AppendLine("                               case '#FFFF00':");
                sb.AppendLine("                                       colors[0] = '#FFFFFF';");
                sb.AppendLine("                                       break;");
                sb.AppendLine("                               case '#00FFFF':");
                sb.AppendLine("                                       colors[0] = '#FFFFFF';");
                sb.AppendLine("                                       break;");
                sb.AppendLine("                               case '#FF00FF':");
                sb.AppendLine("                                       colors[0] = '#FF96FF';");
                sb.AppendLine("                                       break;");
                sb.AppendLine("                       }");
                sb.AppendLine("                       break;");
                sb.AppendLine("       }");
                // Each call builds a new array, so a caller can modify the result without
                // affecting later calls.
                sb.AppendLine("       return colors;");
                sb.AppendLine("}");
            }
            catch (Exception ex)
            {
            }
            finally { }

            return sb.ToString();
        }
        // invertColor function
        private static string GetInvertColorFunction()
        {
            StringBuilder sb = null;
            try
            {
                sb = new StringBuilder();

                // invertColor replaces each channel of a '#RRGGBB' string with 255 minus its
                // value. Input that is null, not seven characters long, or not starting with '#'
                // skips the block, and the function then returns undefined. Example: '#FF8000'
                // gives r=0, g=127, b=255, written as '0', '7f' and 'ff', padded to '#007fff'.
                sb.AppendLine("function invertColor(col){");
                sb.AppendLine("   if (col != null && col.length == 7 && col[0] == '#'){");
                // substring(1,3), (3,5) and (5,7) take the two-digit red, green and blue parts and
                // parseInt reads them in base 16; a part with no hex digit at its start gives NaN,
                // which flows through the subtraction and appears as the text 'NaN' in the result.
                sb.AppendLine("       var r = parseInt(col.substring(1,3), 16);");
                sb.AppendLine("       var g = parseInt(col.substring(3,5), 16);");
                sb.AppendLine("       var b = parseInt(col.substring(5,7), 16);");
                // These '00' defaults are always overwritten by the padded values computed below.
                sb.AppendLine("       var rr = \"00\";");
                sb.AppendLine("       var gg = \"00\";");
                sb.AppendLine("       var bb = \"00\";");
                sb.AppendLine("");
                sb.AppendLine("       r = 255 - r;");
                sb.AppendLine("       g = 255 - g;");
                sb.AppendLine("       b = 255 - b;");
                sb.AppendLine("");
                // toString(16) drops leading zeros and uses lowercase digits, so a channel under
                // 16 is padded to two characters. The output is therefore lowercase: inverting
                // '#000000' yields '#ffffff', which the uppercase comparisons in isSpecialColor
                // and getColors do not match.
                sb.AppendLine("       rr = ((r.toString(16).length == 1) ? \"0\" + r.toString(16) : r.toString(16));");
                sb.AppendLine("       gg = ((g.toString(16).length == 1) ? \"0\" + g.toString(16) : g.toString(16));");
                sb.AppendLine("       bb = ((b.toString(16).length == 1) ? \"0\" + b.toString(16) : b.toString(16));");
                sb.AppendLine("");
                sb.AppendLine("       return \"#\" + rr + gg + bb;");
                sb.AppendLine("   }");
                sb.AppendLine("}");
            }
            catch (Exception ex)
            {
            }
            finally { }

            return sb.ToString();
        }
        // wordWrap function
        private static string GetWordWrapFunction()
        {
            StringBuilder sb = null;
            try
            {
                sb = new StringBuilder();

                // wordWrap draws text on a canvas 2D context, breaking it at spaces so that no
                // drawn line is wider than maxWidth unless it is a single word that alone exceeds
                // it, and moving down by lineHeight for each line. It draws nothing when context
                // or text is null, text is empty, or maxWidth or lineHeight is not positive, and
                // it returns nothing.
                sb.AppendLine("function wordWrap(context, text, x, y, maxWidth, lineHeight){");
                sb.AppendLine("   if (context != null && text != null && text.length > 0 && maxWidth > 0 && lineHeight > 0){");
                // Splitting on a single space turns runs of spaces into empty words, which are
                // joined back with a space, so the extra spacing survives in the drawn lines.
                sb.AppendLine("       var words = text.split(' ');");
                sb.AppendLine("       var line = '';");
                sb.AppendLine("       var tmpLine = '';");
                sb.AppendLine("       var lineWidth = 0;");
                sb.AppendLine("       var lineCount = 0;");
                sb.AppendLine("");
                // Text without any space is a single word and is drawn in one call at (x, y), with
                // no width check and no vertical shift.
                sb.AppendLine("       if (words.length > 1){");
                sb.AppendLine("");
                // The counting pass runs only when y is positive. It makes the same wrap decisions
                // as the drawing pass but only counts them, so the number of extra lines is known
                // before anything is drawn.
                sb.AppendLine("           if (y > 0){");
                sb.AppendLine("               for (var i=0; i<words.length; i++){");
                sb.AppendLine("                   tmpLine = line.length > 0 ? line + ' ' + words[i] : words[i];");
                // measureText uses the context's current font, so the font must be set on context
                // before wordWrap is called, or widths come from whatever font was set last.
                sb.AppendLine("                   lineWidth = context.measureText(tmpLine).width;");
                sb.AppendLine("                   if (lineWidth > maxWidth){");
                sb.AppendLine("                       line = words[i];");
                sb.AppendLine("                       lineCount += 1;");
                sb.AppendLine("                   }else{");
                sb.AppendLine("                       line = tmpLine;");
                sb.AppendLine("                   }");
                sb.AppendLine("               }");
                sb.AppendLine("               if (lineCount > 0)");
                // Moves the start up by half the height of the extra lines so the block is centred
                // on the original y: three lines at lineHeight 20 give lineCount 2 and y reduced
                // by 20, so the lines land at y-20, y and y+20.
                sb.AppendLine("                   y -= lineCount * lineHeight / 2;");
                sb.AppendLine("");
                // line and tmpLine still hold the counting pass's last line, so they are cleared
                // for the drawing pass to start from an empty line.
                sb.AppendLine("               line = '';");
                sb.AppendLine("               tmpLine = '';");
                sb.AppendLine("           }");
                sb.AppendLine("");
                // The drawing pass repeats the counting decisions, so it draws lineCount + 1 lines
                // when the shift above was applied. When adding a word would exceed maxWidth, the
                // current line is drawn and that word starts the next line.
                sb.AppendLine("           for (var i=0; i<words.length; i++){");
                sb.AppendLine("               tmpLine = line.length > 0 ? line + ' ' + words[i] : words[i];");
                sb.AppendLine("               lineWidth = context.measureText(tmpLine).width;");
                // If the very first word is wider than maxWidth, line is still empty here, so an
                // empty string is drawn and y advances before that word is placed; the counting
                // pass counts the same wrap, so the centring stays consistent.
                sb.AppendLine("               if (lineWidth > maxWidth){");
                sb.AppendLine("                   context.fillText(line, x, y);");
                sb.AppendLine("                   line = words[i];");
                sb.AppendLine("                   y += lineHeight;");
                sb.AppendLine("               }else{");
                sb.AppendLine("                   line = tmpLine;");
                sb.AppendLine("               }");
                sb.AppendLine("           }");
                // The last accumulated line is never drawn inside the loop, so this call outputs
                // it.
                sb.AppendLine("           context.fillText(line, x, y);");
                sb.AppendLine("       }else{");
                sb.AppendLine("           context.fillText(text, x, y);");
                sb.AppendLine("       }");
                sb.AppendLine("   }");
                sb.AppendLine("}");
            }
            catch (Exception ex)
            {
            }
            finally { }

            return sb.ToString();
        }
        // getTextHeight function
        private static string GetTextHeightFunction()
        {
            StringBuilder sb = null;
            try
            {
                sb = new StringBuilder();

                // getTextHeight measures rendered height by writing the text into the page element
                // with id testDiv, so that element must exist; with null or empty text it returns
                // 0 without touching the element.
                sb.AppendLine("function getTextHeight(text, font){");
                sb.AppendLine("   var textHeight = 0;");
                sb.AppendLine("   if (text != null && text.length > 0){");
                sb.AppendLine("       var test = document.getElementById('testDiv');");
                sb.AppendLine("       test.style.font = font;");
                // innerHTML parses text as markup, so tags in it are rendered and change the
                // measured height, and the div keeps this text and font after the call.
                sb.AppendLine("       test.innerHTML = text;");
                // clientHeight is read after both font and content are set, so layout reflects
                // them; it is a whole number of CSS pixels including padding but not border.
                sb.AppendLine("       textHeight = test.clientHeight;");
                sb.AppendLine("   }");
                sb.AppendLine("   return textHeight;");
                sb.AppendLine("}");
            }
            catch (Exception ex)
            {
            }
            finally { }

            return sb.ToString();
        }
        // requestAccess function
        private static string GetRequestAccessFunction()
        {
            StringBuilder sb = null;
            try
            {
                sb = new StringBuilder();

                // requestAccess stores fieldID and authorization on the divAuth element with
                // data() rather than passing them to the dialog, then resizes and opens the
                // script-level auth dialog. CreateAuthorizationDialog declares auth with var, so
                // the script-level auth holds a dialog only if that function's return value was
                // assigned to it before this runs.
                sb.AppendLine("function requestAccess(fieldID, authorization){");
                sb.AppendLine("   $('#divAuth').data('fieldID', fieldID);");
                sb.AppendLine("   $('#divAuth').data('authorization', authorization);");
                sb.AppendLine("");
                // These class selectors match every jQuery UI dialog on the page, not just
                // divAuth, so padding and title bar height change for all dialogs each time a
                // request opens.
                sb.AppendLine("   $('.ui-dialog-content').css('padding', 0);");
                sb.AppendLine("   $('.ui-dialog-titlebar').css('height', '20px');");
                sb.AppendLine("");
                // Width and height come from the newWidth and newHeight stored at creation (308 by
                // 236); the resize handler never updates them, so each request reopens the dialog
                // at that size even after the user resized it.
                sb.AppendLine("   auth.dialog('option', 'width', $('#divAuth').data('newWidth'));");
                sb.AppendLine("   auth.dialog('option', 'height', $('#divAuth').data('newHeight'));");
                sb.AppendLine("   auth.dialog('open');");
                sb.AppendLine("}");
                sb.AppendLine("");
                // sendRequestAccessInformation sends nothing, and reports nothing, when ws is
                // null.
                sb.AppendLine("function sendRequestAccessInformation(usr, pwd, authorization, fieldID){");
                sb.AppendLine("   if (ws != null)");
                // The message is the literal 'REQUEST_ACCESS' followed by usr, pwd, authorization
                // and fieldID, each after a '$', passed with yy to Ex before sending. Values are
                // not escaped, so a '$' inside one adds a separator: usr 'a$b' yields five
                // '$'-separated fields after the prefix instead of four.
                sb.AppendLine("       ws.send(Ex('REQUEST_ACCESS$' + usr + '$' + pwd + '$' + authorization + '$' + fieldID,yy));");
                sb.AppendLine("}");
            }
            catch (Exception ex)
            {
            }
            finally { }

            return sb.ToString();
        }
        // notifyAccessDenied function
        private static string GetNotifyAccessDeniedFunction()
        {
            StringBuilder sb = null;
            try
            {
                sb = new StringBuilder();

                // notifyAccessDenied takes no arguments and opens the script-level authError
                // dialog only when it is not null.
                sb.AppendLine("function notifyAccessDenied(){");
                sb.AppendLine("   if (authError != null)");
                sb.AppendLine("       authError.dialog('open');");
                sb.AppendLine("}");
            }
            catch (Exception ex)
            {
            }
            finally { }

            return sb.ToString();
        }
        // Numpad
        private static string GetNumpadFunction()
        {
            StringBuilder sb = null;
            try
            {
                sb = new StringBuilder();

                // CreateNumPad builds the numeric keypad dialog on divNumpad, loads its content
                // from numpad.html and returns the jQuery object; it must run once before
                // ShowNumPad, with its result kept in the script-level numpad that ShowNumPad
                // opens.
                sb.AppendLine("function CreateNumPad(){");
                sb.AppendLine("   var numpad = $('#divNumpad');");
                // newWidth and newHeight are stored on the element so ShowNumPad can restore the
                // 160 by 200 size on every open.
                sb.AppendLine("   numpad.data('newWidth', 160);");
                sb.AppendLine("   numpad.data('newHeight', 200);");
                // load() fetches numpad.html asynchronously, so the dialog below is created before
                // the content arrives, and the div stays empty until that request completes.
                sb.AppendLine("   numpad.load('numpad.html');");
                sb.AppendLine("   numpad.dialog({width:160,");
                sb.AppendLine("   \t\t        height:200,");
                sb.AppendLine("   \t\t        minWidth:160,");
                sb.AppendLine("   \t\t        minHeight:200 ,");
                // With autoOpen false the dialog stays hidden at creation and appears only through
                // dialog('open') in ShowNumPad.
                sb.AppendLine("   \t\t        autoOpen: false,");
                sb.AppendLine("   \t\t        hide: 'fade',");
                sb.AppendLine("   \t\t        show: 'fade',");
                sb.AppendLine("   \t\t        modal: true,");
                sb.AppendLine("   \t\t        title: '',");
                // The dialog's own resizing is turned off; resizing is added to its parent wrapper
                // below instead, where aspectRatio keeps the proportions.
                sb.AppendLine("                   resizable: false,");
                // On open, init is called and the page body stops scrolling; on close, body
                // overflow is set to auto, not back to whatever value it had before opening.
                sb.AppendLine("   \t\t        open: function(event, ui){init(); $('body').css('overflow','hidden');$('.ui-dialog-content').css('width','100%');},");
                sb.AppendLine("   \t\t        close: function() {$('body').css('overflow','auto');}");
                sb.AppendLine("               })");
                // parent() is the wrapper jQuery UI creates around divNumpad, so the handles on
                // every side and corner resize the whole dialog frame.
                sb.AppendLine("          numpad.parent().resizable({handles: 'n,e,s,w,se,sw,ne,nw', aspectRatio: true});");
                // After each resize the wrapper's new pixel size is copied onto divNumpad itself
                // and passed to setSize, so the inner div follows the frame.
                sb.AppendLine("          numpad.parent().bind('resize', function(){");
                sb.AppendLine("                                                       var w = $(this).width();");
                sb.AppendLine("                                                       var h = $(this).height();");
                sb.AppendLine("                                                       var div = document.getElementById('divNumpad');");
                sb.AppendLine("                                                       div.style.width = w + 'px';");
                sb.AppendLine("                                                       div.style.height = h + 'px';");
                sb.AppendLine("                                                       setSize(w, h);});");
                sb.AppendLine("   return numpad;");
                sb.AppendLine("}");
                sb.AppendLine("");
                // ShowNumPad stores the value, limits, target object, mode, limit texts and
                // divisor on divNumpad with data(), where code holding that element can read them,
                // then opens the dialog. It returns false, which as an event handler's return
                // value stops the default action.
                sb.AppendLine("function ShowNumPad(value, minValue, maxValue, obj, mode, minTxt, maxTxt, divisor){");
                sb.AppendLine("   $('#divNumpad').data('value', value);");
                sb.AppendLine("   $('#divNumpad').data('minValue', minValue);");
                sb.AppendLine("   $('#divNumpad').data('maxValue', maxValue);");
                sb.AppendLine("   $('#divNumpad').data('obj', obj);");
                sb.AppendLine("   $('#divNumpad').data('mode', mode);");
                sb.AppendLine("   $('#divNumpad').data('minTxt', minTxt);");
                sb.AppendLine("   $('#divNumpad').data('maxTxt', maxTxt);");
                sb.AppendLine("   $('#divNumpad').data('divisor', divisor);");
                sb.AppendLine("");
                sb.AppendLine("   $('.ui-dialog-content').css('padding', 0);");
                sb.AppendLine("   $('.ui-dialog-titlebar').css('height', '20px');");
                sb.AppendLine("");
                sb.AppendLine("");
                // Resetting width and height to the stored 160 by 200 before opening undoes any
                // earlier user resize, because the resize handler does not update the stored
                // values.
                sb.AppendLine("   numpad.dialog('option', 'width', $('#divNumpad').data('newWidth'));");
                sb.AppendLine("   numpad.dialog('option', 'height', $('#divNumpad').data('newHeight'));");
                sb.AppendLine("   numpad.dialog('open');");
                sb.AppendLine("   return false;");
                sb.AppendLine("}");
            }

            catch (Exception ex)
            {
            }
            finally { }

            return sb.ToString();
        }
        // ASCII Keyboard
        private static string GetASCIIFunction()
        {
            StringBuilder sb = null;
            try
            {
                sb = new StringBuilder();

                // CreateASCII follows the CreateNumPad pattern for the text keyboard on divASCII:
                // content from ascii.html, a 308 by 208 default size, initASCII on open and
                // setSizeASCII on resize. Its result must be stored in the script-level ascii that
                // ShowASCII opens.
                sb.AppendLine("function CreateASCII(){");
                sb.AppendLine("   var ascii = $('#divASCII');");
                sb.AppendLine("   ascii.data('newWidth', 308);");
                sb.AppendLine("   ascii.data('newHeight', 208);");
                sb.AppendLine("   ascii.load('ascii.html');");
                // Sizes are passed as strings here, while the numpad passes numbers; the same 308
                // and 208 are stored as newWidth and newHeight for ShowASCII to restore.
                sb.AppendLine("   ascii.dialog({width:'308',");
                sb.AppendLine("   \t\t        height:'208',");
                sb.AppendLine("   \t\t        minWidth:'308',");
                sb.AppendLine("   \t\t        minHeight:'208',");
                sb.AppendLine("   \t\t        autoOpen: false,");
                sb.AppendLine("   \t\t        hide: 'fade',");
                sb.AppendLine("   \t\t        show: 'fade',");
                sb.AppendLine("   \t\t        modal: true,");
                sb.AppendLine("   \t\t        title: '',");
                sb.AppendLine("                   resizable: false,");
                sb.AppendLine("   \t\t        open: function(event, ui){initASCII(); $('body').css('overflow','hidden');$('.ui-dialog-content').css('width','100%');},");
                sb.AppendLine("   \t\t        close: function() {$('body').css('overflow','auto');}");
                sb.AppendLine("               })");
                sb.AppendLine("          ascii.parent().resizable({handles: 'n,e,s,w,se,sw,ne,nw', aspectRatio: true});");
                sb.AppendLine("          ascii.parent().bind('resize', function(){");
                sb.AppendLine("                                                       var w = $(this).width();");
                sb.AppendLine("                                                       var h = $(this).height();");
                sb.AppendLine("                                                       var div = document.getElementById('divASCII');");
                sb.AppendLine("                                                       div.style.width = w + 'px';");
                sb.AppendLine("                                                       div.style.height = h + 'px';");
                sb.AppendLine("                                                       setSizeASCII(w, h);});");
                sb.AppendLine("   return ascii;");
                sb.AppendLine("}");
                sb.AppendLine("");
                // ShowASCII stores the starting value, the maximum character count and the target
                // object on divASCII, restyles all dialog contents and title bars, and reopens the
                // keyboard at its stored default size; like ShowNumPad it returns false.
                sb.AppendLine("function ShowASCII(value, maxChars, obj){");
                sb.AppendLine("   $('#divASCII').data('value', value);");
                sb.AppendLine("   $('#divASCII').data('obj', obj);");
                sb.AppendLine("   $('#divASCII').data('maxChars', maxChars);");
                sb.AppendLine("   $('.ui-dialog-content').css('padding', 0);");
                sb.AppendLine("   $('.ui-dialog-titlebar').css('height', '20px');");
                sb.AppendLine("");
                sb.AppendLine("   ascii.dialog('option', 'width', $('#divASCII').data('newWidth'));");
                sb.AppendLine("   ascii.dialog('option', 'height', $('#divASCII').data('newHeight'));");
                sb.AppendLine("   ascii.dialog('open');");
                sb.AppendLine("   return false;");
                sb.AppendLine("}");
            }

            catch (Exception ex)
            {
            }
            finally { }

            return sb.ToString();
        }
        // Authorization dialog
        private static string GetAuthorizationFunction()
        {
            StringBuilder sb = null;
            try
            {
                sb = new StringBuilder();

                // CreateAuthorizationDialog builds the login dialog on divAuth from
                // authorization.html at 308 by 236, calling initAuth on open and setSizeAuth on
                // resize. requestAccess opens it through the script-level auth and reads newWidth
                // and newHeight from divAuth, so the values set here fix the size every request
                // opens at.
                sb.AppendLine("function CreateAuthorizationDialog(){");
                sb.AppendLine("   var auth = $('#divAuth');");
                sb.AppendLine("   auth.data('newWidth', 308);");
                sb.AppendLine("   auth.data('newHeight', 236);");
                sb.AppendLine("   auth.load('authorization.html');");
                sb.AppendLine("   auth.dialog({width:'308',");
                sb.AppendLine("   \t\t        height:'236',");
                sb.AppendLine("   \t\t        minWidth:'308',");
                sb.AppendLine("   \t\t        minHeight:'236',");
                sb.AppendLine("   \t\t        autoOpen: false,");
                sb.AppendLine("   \t\t        hide: 'fade',");
                sb.AppendLine("   \t\t        show: 'fade',");
                sb.AppendLine("   \t\t        modal: true,");
                sb.AppendLine("   \t\t        title: '',");
                sb.AppendLine("                   resizable: false,");
                sb.AppendLine("   \t\t        open: function(event, ui){initAuth(); $('body').css('overflow','hidden');$('.ui-dialog-content').css('width','100%');},");
                sb.AppendLine("   \t\t        close: function() {$('body').css('overflow','auto');}");
                sb.AppendLine("               })");
                // As with the keyboards, resizing is done on the wrapper with a fixed aspect
                // ratio, and the handler below keeps divAuth the same pixel size as that wrapper.
                sb.AppendLine("          auth.parent().resizable({handles: 'n,e,s,w,se,sw,ne,nw', aspectRatio: true});");
                sb.AppendLine("          auth.parent().bind('resize', function(){");
                sb.AppendLine("                                                       var w = $(this).width();");
                sb.AppendLine("                                                       var h = $(this).height();");
                sb.AppendLine("                                                       var div = document.getElementById('divAuth');");
                sb.AppendLine("                                                       div.style.width = w + 'px';");
                sb.AppendLine("                                                       div.style.height = h + 'px';");
                sb.AppendLine("                                                       setSizeAuth(w, h);});");
                sb.AppendLine("   return auth;");
                sb.AppendLine("}");
            }

            catch (Exception ex)
            {
            }
            finally { }

            return sb.ToString();
        }


        // AuthenticationError dialog
        private static string GetAuthErrorFunction()
        {
            StringBuilder sb = null;
            try
            {
                sb = new StringBuilder();

                // CreateAuthErrorDialog builds a fixed 110 by 180 dialog on divAuthError from
                // authError.html, with no open or close callbacks, no resize handling and no
                // stored newWidth or newHeight. notifyAccessDenied opens it through the
                // script-level authError, which must hold this function's return value.
                sb.AppendLine("function CreateAuthErrorDialog(){");
                sb.AppendLine("   var authError = $('#divAuthError');");
                sb.AppendLine("   authError.load('authError.html');");
                sb.AppendLine("   authError.dialog({width:'110',");
                sb.AppendLine("   \t\t        height:'180',");
                // With autoOpen false the error dialog stays hidden until notifyAccessDenied calls
                // dialog('open').
                sb.AppendLine("   \t\t        autoOpen: false,");
                sb.AppendLine("   \t\t        hide: 'fade',");
                sb.AppendLine("   \t\t        show: 'fade',");
                sb.AppendLine("   \t\t        modal: true,");
                sb.AppendLine("   \t\t        title: '',");
                sb.AppendLine("                   resizable: false,");
                sb.AppendLine("               })");
                sb.AppendLine("   return authError;");
                sb.AppendLine("}");
            }
            catch (Exception ex)
            {
            }
            finally { }

            return sb.ToString();
        }
       
    }
}
