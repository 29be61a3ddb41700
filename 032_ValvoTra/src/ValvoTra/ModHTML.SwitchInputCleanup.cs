/*
 * Builds and tidies text for the generated web pages. One method returns JavaScript source as a
 * string. That script defines jQuery UI dialog factories for a text and an image switch-input
 * view, plus ShowSwitchInput, which opens one of them. The other two methods rewrite a file in
 * place, trimming every line and dropping blank ones. Errors in the script builder are swallowed,
 * while the file methods show a message box and return 0.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.CodeDom.Compiler;
using System.Runtime.CompilerServices;
using System.Text;
using System.Windows.Forms;

namespace ValvoTra
{
    internal static partial class ModHTML
    {
        /// <summary>
        /// The script is only returned as text, never run here. ShowSwitchInput reads variables
        /// named switchInputTxt and switchInputImg that the script never declares, so they must
        /// already exist in scope when it is called.
        /// </summary>
        private static  string GetSwitchInputFunction()
        {
            StringBuilder sb = null;
            try
            {
                sb = new StringBuilder();
                sb.AppendLine("function CreateSwitchInputTxt(){");
                sb.AppendLine("   var switchInputTxt = $('#divSwitchInputTxt');");
                // newWidth and newHeight are read back by ShowSwitchInput on every open. The
                // resize handler never updates them, so a dialog the user enlarged reopens at 116
                // by 196 again.
                sb.AppendLine("   switchInputTxt.data('newWidth', 116);");
                sb.AppendLine("   switchInputTxt.data('newHeight', 196);");
                // Fills the dialog body from a separate page through jQuery load, which finishes
                // asynchronously.
                sb.AppendLine("   switchInputTxt.load('switchinputtxt.html');");
                sb.AppendLine("   switchInputTxt.dialog({width:'116',");
                sb.AppendLine("   \t\t        height:'196',");
                sb.AppendLine("   \t\t        minWidth:'116',");
                sb.AppendLine("   \t\t        minHeight:'196',");
                // The dialog is created hidden and appears only when ShowSwitchInput opens it.
                sb.AppendLine("   \t\t        autoOpen: false,");
                sb.AppendLine("   \t\t        hide: 'fade',");
                sb.AppendLine("   \t\t        show: 'fade',");
                sb.AppendLine("   \t\t        modal: true,");
                sb.AppendLine("   \t\t        title: '',");
                // The dialog's own resizing is off because the wrapper is made resizable below
                // with a fixed aspect ratio instead.
                sb.AppendLine("                   resizable: false,");
                // On open, the page scrollbar is hidden and the content is stretched to full
                // width. On close, scrolling is restored.
                sb.AppendLine("   \t\t        open: function(event, ui){initSwitchInputTxt(); $('body').css('overflow','hidden');$('.ui-dialog-content').css('width','100%');},");
                sb.AppendLine("   \t\t        close: function() {$('body').css('overflow','auto');}");
                sb.AppendLine("               })");
                
                // With aspectRatio true, dragging the wrapper to 232 pixels wide gives about 392
                // high, keeping the 116:196 ratio.
                sb.AppendLine("          switchInputTxt.parent().resizable({handles: 'n,e,s,w,se,sw,ne,nw', aspectRatio: true});");
                // After each resize, the inner div is set to the wrapper's pixel size and
                // setSizeSwitchInputTxt receives the same width and height, so the content can
                // scale.
                sb.AppendLine("          switchInputTxt.parent().bind('resize', function(){");
                sb.AppendLine("                                                       var w = $(this).width();");
                sb.AppendLine("                                                       var h = $(this).height();");
                sb.AppendLine("                                                       var div = document.getElementById('divSwitchInputTxt');");
                sb.AppendLine("                                                       div.style.width = w + 'px';");
                sb.AppendLine("                                                       div.style.height = h + 'px';");
                sb.AppendLine("                                                       setSizeSwitchInputTxt(w, h);});");

                sb.AppendLine("   return switchInputTxt;");
                sb.AppendLine("}");
                sb.AppendLine("");
                // Same construction as the text dialog, but with a 94 by 174 starting size and the
                // Img element and callbacks.
                sb.AppendLine("function CreateSwitchInputImg(){");
                sb.AppendLine("   var switchInputImg = $('#divSwitchInputImg');");
                sb.AppendLine("   switchInputImg.data('newWidth', 94);");
                sb.AppendLine("   switchInputImg.data('newHeight', 174);");
                sb.AppendLine("   switchInputImg.load('switchinputimg.html');");
                sb.AppendLine("   switchInputImg.dialog({width:'94',");
                sb.AppendLine("   \t\t        height:'174',");
                sb.AppendLine("   \t\t        minWidth:'94',");
                sb.AppendLine("   \t\t        minHeight:'174',");
                sb.AppendLine("   \t\t        autoOpen: false,");
                sb.AppendLine("   \t\t        hide: 'fade',");
                sb.AppendLine("   \t\t        show: 'fade',");
                sb.AppendLine("   \t\t        modal: true,");
                sb.AppendLine("   \t\t        title: '',");
                sb.AppendLine("                   resizable: false,");
                sb.AppendLine("   \t\t        open: function(event, ui){initSwitchInputImg(); $('body').css('overflow','hidden');$('.ui-dialog-content').css('width','100%');},");
                sb.AppendLine("   \t\t        close: function() {$('body').css('overflow','auto');}");
                sb.AppendLine("               })");

                sb.AppendLine("          switchInputImg.parent().resizable({handles: 'n,e,s,w,se,sw,ne,nw', aspectRatio: true});");
                sb.AppendLine("          switchInputImg.parent().bind('resize', function(){");
                sb.AppendLine("                                                       var w = $(this).width();");
                sb.AppendLine("                                                       var h = $(this).height();");
                sb.AppendLine("                                                       var div = document.getElementById('divSwitchInputImg');");
                sb.AppendLine("                                                       div.style.width = w + 'px';");
                sb.AppendLine("                                                       div.style.height = h + 'px';");
                sb.AppendLine("                                                       setSizeSwitchInputImg(w, h);});");
                
                sb.AppendLine("   return switchInputImg;");
                sb.AppendLine("}");
                sb.AppendLine("");
                // Returning false lets this serve as an inline event handler result that cancels
                // the element's default action.
                sb.AppendLine("function ShowSwitchInput(obj){");
                // Loose != also skips undefined, so a missing object opens nothing.
                sb.AppendLine("   if (obj != null){");
                sb.AppendLine("       $('.ui-dialog-content').css('padding', 0);");
                sb.AppendLine("       $('.ui-dialog-titlebar').css('height', '20px');");
                sb.AppendLine("");
                // Any nonzero anzeigeAls picks the image dialog, and 0 picks the text dialog. The
                // object is stored on the chosen div under 'obj' before opening, so the dialog's
                // own code can read it in its open callback.
                sb.AppendLine("       if (obj.anzeigeAls != 0){");
                sb.AppendLine("           $('#divSwitchInputImg').data('obj', obj);");
                sb.AppendLine("           switchInputImg.dialog('option', 'width', $('#divSwitchInputImg').data('newWidth'));");
                sb.AppendLine("           switchInputImg.dialog('option', 'height', $('#divSwitchInputImg').data('newHeight'));");
                sb.AppendLine("           switchInputImg.dialog('open');");
                sb.AppendLine("       }else{");
                sb.AppendLine("           $('#divSwitchInputTxt').data('obj', obj);");
                sb.AppendLine("           switchInputTxt.dialog('option', 'width', $('#divSwitchInputTxt').data('newWidth'));");
                sb.AppendLine("           switchInputTxt.dialog('option', 'height', $('#divSwitchInputTxt').data('newHeight'));");
                sb.AppendLine("           switchInputTxt.dialog('open');");
                sb.AppendLine("       }");
                sb.AppendLine("   }");
                sb.AppendLine("   return false;");
                sb.AppendLine("}");
            }
            catch (Exception e)
            {
                // The error is recorded and cleared at once, and the method still returns whatever
                // text was built.
                ProjectData.SetProjectError(e);
                ProjectData.ClearProjectError();
            }
            return sb.ToString();
        }
        //Entfernt Tabs, Einrückungen und Leerzeilen aus Datei
        private static  int RemoveUnneededStuffHTML(string Filename)
        {
            // Returns the number of characters written, counting one "\n" per kept line. It
            // returns 0 both on failure and for a file with only blank lines.
            int RemoveUnneededStuffHTMLRet = default;
            try
            {
                // Reads and later writes as UTF-8. Encoding.UTF8 makes WriteAllText put a
                // byte-order mark at the start of the file.
                var lines = System.IO.File.ReadAllLines(Filename, System.Text.Encoding.UTF8);

                System.Text.StringBuilder buffer = new System.Text.StringBuilder();

                int z = 0;
                string s = null;
                foreach (string loopTo in lines)
                {
                    s = loopTo;
                    // Tabs become spaces before trimming, so tab indentation is removed too. Inner
                    // tabs remain as single spaces.
                    s = s.Replace("\t", " ");
                    s = Strings.LTrim(s);
                    s = Strings.RTrim(s);
                    if (s.Length > 0)
                    {
                        int x = 1;
                        // InStr is 1-based and returns 0 when nothing is found, which ends the
                        // loop. Each search starts one past the previous match, in the already
                        // shortened string.
                        while (x > 0)
                        {
                            x = Strings.InStr(x + 1, s, " = ", CompareMethod.Binary);
                            if (x > 0)
                            {
                                // Counts double quotes in positions 1 to x, resetting at 2, so c
                                // ends at 0 only for an even count. In that case the match lies
                                // outside a quoted value.
                                int c = 0;
                                int loopTo1 = x;
                                for (int i = 1; i <= loopTo1; i++)
                                {
                                    if (Operators.CompareString(Strings.Mid(s, i, 1), Conversions.ToString('"'), false) == 0)
                                    {
                                        c++;
                                    }
                                    if (c == 2)
                                    {
                                        c = 0;
                                    }
                                }
                                if (c == 0)
                                {
                                    // Removes the spaces around the equals sign. For a="b" written
                                    // with spaces, length 7, the match is at x=2, Left gives a,
                                    // and Right takes 7-2-2=3 characters, giving a="b". Inside
                                    // x="p = q" the match at 5 follows one quote and is left
                                    // alone.
                                    s = Strings.Left(s, x - 1) + "=" + Strings.Right(s, s.Length - x - 2);
                                }
                            }
                        }
                        // Lines are rejoined with "\n" whatever the original line endings were,
                        // and the last line also gets one.
                        buffer.Append(s);
                        buffer.Append("\n");
                    }
                }
                // This is a count of characters, not bytes in the written file.
                z = buffer.Length;
                System.IO.File.WriteAllText(Filename, buffer.ToString(), System.Text.Encoding.UTF8);
                RemoveUnneededStuffHTMLRet = z;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception e = ex;
                // Shows the full exception text, prefixed so the failing method can be told apart.
                Interaction.MsgBox("RemoveHTML:" + e.ToString(), MsgBoxStyle.OkOnly);
                RemoveUnneededStuffHTMLRet = 0;
                ProjectData.ClearProjectError();
            }
            return RemoveUnneededStuffHTMLRet;
        }
        //Entfernt Tabs, Einrückungen und Leerzeilen aus Datei
        private static  int RemoveUnneededStuffJavaScript(string Filename)
        {
            // Same result rules as the HTML version, but only trimming and blank-line removal are
            // done, with no collapsing around the equals sign.
            int RemoveUnneededStuffJavaScriptRet = default;
            try
            {
                // No encoding is given. ReadAllLines detects a byte-order mark and otherwise
                // assumes UTF-8, and WriteAllText writes UTF-8 without a mark.
                var lines = System.IO.File.ReadAllLines(Filename);

                System.Text.StringBuilder buffer = new System.Text.StringBuilder();

                int z = 0;
                string s = null;
                foreach (string loopTo in lines)
                {
                    s = loopTo;
                    // Tabs are turned into spaces before trimming for the same reason as in the
                    // HTML method.
                    s = s.Replace("\t", " ");
                    s = Strings.LTrim(s);
                    s = Strings.RTrim(s);
                    if (s.Length > 0)
                    {
                        buffer.Append(s);
                        buffer.Append("\n");
                    }
                }
                z = buffer.Length;
                System.IO.File.WriteAllText(Filename, buffer.ToString());
                RemoveUnneededStuffJavaScriptRet = z;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception e = ex;
                // The prefix differs from the HTML method so the two error messages can be told
                // apart.
                Interaction.MsgBox("RemoveJavaScript:" + e.ToString(), MsgBoxStyle.OkOnly);
                RemoveUnneededStuffJavaScriptRet = 0;
                ProjectData.ClearProjectError();
            }
            return RemoveUnneededStuffJavaScriptRet;
        }
    }
}
