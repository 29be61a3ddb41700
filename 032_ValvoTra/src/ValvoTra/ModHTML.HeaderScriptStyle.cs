/*
 * Writes the browser-side files of a web export and the head, script and style blocks of each
 * exported page. The Create methods fill an existing output folder with jQuery, jQuery UI,
 * Moment.js, icons and a generated field_definitions.js. WriteHeader, WriteScript and WriteStyle
 * append fragments to a page writer the caller already opened. The script tags in WriteScript load
 * the file names the Create methods write, so the names must stay matched. The per-type field
 * counters and the global web remote settings decide what gets emitted. Every method except
 * CreateFieldDefinitions swallows exceptions silently; that one writes them to the error log.
 */
using System;
using System.IO;
using System.Text;
using Microsoft.VisualBasic;
using ValvoTra.My.Resources;

namespace ValvoTra
{
    internal static partial class ModHTML
    {
        #region Make Folder / files

        /// <summary>
        /// Copies the embedded jQuery, jQuery UI script and jQuery UI stylesheet into path,
        /// overwriting earlier copies. A null or missing directory writes nothing. Any exception is
        /// swallowed, so a failure at one file silently skips all later ones.
        /// </summary>
        private static void CreateJQueryJS(string path)
        {
            StreamWriter myFile = null;
            string fileName = null;
            try
            {
                if (path != null)
                {
                    if (Directory.Exists(path))
                    {
                        //jquery.min.js
                        fileName = Path.Combine(path, "jquery.min.js");
                        // The false argument truncates an existing file instead of appending, and
                        // Encoding.UTF8 makes the writer emit a byte order mark. The same writer
                        // variable is reused for all three files, so each must be closed before it
                        // is reassigned.
                        myFile = new StreamWriter(fileName, false, Encoding.UTF8);
                        myFile.Write(Resources.jquery_min);
                        myFile.Close();

                        //jquery-ui.min.js
                        fileName = Path.Combine(path, "jquery-ui.min.js");
                        myFile = new StreamWriter(fileName, false, Encoding.UTF8);
                        myFile.Write(Resources.jquery_ui_min);
                        myFile.Close();

                        //jquery-ui.css
                        fileName = Path.Combine(path, "jquery-ui.css");
                        myFile = new StreamWriter(fileName, false, Encoding.UTF8);
                        myFile.Write(Resources.jquery_ui);
                        myFile.Close();

                        // The jQuery UI theme images are needed only when web input is allowed.
                        // They are saved under an images subfolder of path, which must already
                        // exist. If any save throws, the catch skips the remaining images.
                        if (GlobalFile.glbProject.webRemoteSettings.allowInput)
                        {
                            Resources.jquery_ui_bg_flat_75_ffffff_40x100.Save(Path.Combine(path, "images/ui-bg_flat_75_ffffff_40x100.png"));
                            Resources.jquery_ui_bg_glass_75_e6e6e6_1x400.Save(Path.Combine(path, "images/ui-bg_glass_75_e6e6e6_1x400.png"));
                            Resources.jquery_ui_icons_888888_256x240.Save(Path.Combine(path, "images/ui-icons_888888_256x240.png"));
                            Resources.jquery_ui_bg_flat_0_aaaaaa_40x100.Save(Path.Combine(path, "images/ui-bg_flat_0_aaaaaa_40x100.png"));
                            Resources.jquery_ui_bg_glass_65_ffffff_1x400.Save(Path.Combine(path, "images/ui-bg_glass_65_ffffff_1x400.png"));
                            Resources.jquery_ui_bg_glass_75_dadada_1x400.Save(Path.Combine(path, "images/ui-bg_glass_75_dadada_1x400.png"));
                            Resources.jquery_ui_bg_highlight_soft_75_cccccc_1x100.Save(Path.Combine(path, "images/ui-bg_highlight-soft_75_cccccc_1x100.png"));
                            Resources.jquery_ui_icons_222222_256x240.Save(Path.Combine(path, "images/ui-icons_222222_256x240.png"));
                            Resources.jquery_ui_icons_454545_256x240.Save(Path.Combine(path, "images/ui-icons_454545_256x240.png"));
                        }
                    }
                }
            }
            catch (Exception ex)
            {
            }
            finally
            {
                // Only the last writer assigned is still referenced here, so this disposal is the
                // only cleanup for a file whose write threw.
                fileName = null;
                if (myFile != null)
                {
                    myFile.Dispose();

                    myFile = null;
                }
            }
        }

        /// <summary>
        /// Writes the embedded Moment.js script to moment.min.js in path, overwriting any earlier
        /// copy. A null or missing directory writes nothing and errors are swallowed.
        /// </summary>
        private static void CreateMomentJS(string path)
        {
            StreamWriter myFile = null;
            string fileName = null;
            try
            {
                if (path != null)
                {
                    if (Directory.Exists(path))
                    {
                        fileName = Path.Combine(path, "moment.min.js");
                        myFile = new StreamWriter(fileName, false, Encoding.UTF8);
                        // The text is not closed here; it reaches disk only when the finally block
                        // closes the writer and flushes its buffer.
                        myFile.Write(Resources.moment_min);
                    }
                }
            }
            catch (Exception ex)
            {
            }
            finally
            {
                fileName = null;
                if (myFile != null)
                {
                    myFile.Close();
                    myFile.Dispose();
                    myFile = null;
                }
            }
        }

        /// <summary>
        /// Saves the touch icon and favicon.ico into path. The touch icon is saved straight to a
        /// file name. The favicon goes through a FileStream opened with FileMode.Create, which
        /// truncates an existing file, and the stream is closed in the finally block.
        /// </summary>
        private static void CreateFavicon(string path)
        {
            FileStream myFile = null;
            string fileName = null;
            try
            {
                if (path != null)
                {
                    if (Directory.Exists(path))
                    {
                        fileName = Path.Combine(path, "apple-touch-icon-precomposed.png");
                        Resources.apple_touch_icon_precomposed.Save(fileName);

                        fileName = Path.Combine(path, "favicon.ico");
                        myFile = new FileStream(fileName, FileMode.Create, FileAccess.Write);
                        Resources.favicon.Save(myFile);
                    }
                }
            }
            catch (Exception ex)
            {
            }
            finally
            {
                fileName = null;
                if (myFile != null)
                {
                    myFile.Close();
                    myFile.Dispose();
                    myFile = null;
                }
            }
        }

        /// <summary>
        /// Builds field_definitions.js, the script that WriteScript loads before the inline page
        /// script. PVAdr is written first, then one definition per field type whose counter is
        /// above zero, so a project with no chart fields gets no chart code. After that come the
        /// drawing and colour helpers, which are written every time, and last the input and
        /// authorization functions, which depend on the settings.
        /// </summary>
        private static void CreateFieldDefinitions(string path)
        {
            string fileName = null;
            StreamWriter myFile = null;
            try
            {
                if (path != null)
                {
                    if (Directory.Exists(path))
                    {
                        fileName = Path.Combine(path, "field_definitions.js");
                        myFile = new StreamWriter(fileName, false, Encoding.UTF8);

                        // The field type definitions written below may use the PVAdr constructor,
                        // so it comes first. The blank line only separates it from the rest of the
                        // file.
                        myFile.WriteLine(GetPVAdrHTMLDefinition());
                        myFile.WriteLine();

                        // Each counter gates one definition. If a counter is zero while a page
                        // still creates that field type, the browser would hit an undefined
                        // constructor, so the counters must be filled before this method runs.
                        if (_dezimalCount > 0)
                        {
                            myFile.WriteLine(Feld_Dezimal.GetHTMLDefinition());
                        }

                        if (_schalterCount > 0)
                        {
                            myFile.WriteLine(Feld_Schalter.GetHTMLDefinition());
                        }

                        if (_bitschalterCount > 0)
                        {
                            myFile.WriteLine(Feld_BitSchalter.GetHTMLDefinition());
                        }

                        if (_menuCount > 0)
                        {
                            myFile.WriteLine(Feld_Menü.GetHTMLDefinition());
                        }

                        if (_appEndeCount > 0)
                        {
                            myFile.WriteLine(Feld_ApplikationEnde.GetHTMLDefinition());
                        }

                        if (_asciiCount > 0)
                        {
                            myFile.WriteLine(Feld_ASCII.GetHTMLDefinition());
                        }

                        if (_tasterCount > 0)
                        {
                            myFile.WriteLine(Feld_Taster.GetHTMLDefinition());
                        }

                        if (_bezeichnungCount > 0)
                        {
                            myFile.WriteLine(Feld_Bezeichnung.GetHTMLDefinition());
                        }

                        if (_rezeptLadenCount > 0)
                        {
                            myFile.WriteLine(Feld_RezeptLaden.GetHTMLDefinition());
                        }

                        if (_rezeptSpeichernCount > 0)
                        {
                            myFile.WriteLine(Feld_RezeptSpeichern.GetHTMLDefinition());
                        }

                        if (_rezeptLöschenCount > 0)
                        {
                            myFile.WriteLine(Feld_RezeptLöschen.GetHTMLDefinition());
                        }

                        if (_aufrufCount > 0)
                        {
                            myFile.WriteLine(Feld_Aufruf.GetHTMLDefinition());
                        }

                        if (_menuSchalterCount > 0)
                        {
                            myFile.WriteLine(Feld_MenüSchalter.GetHTMLDefinition());
                        }

                        if (_analogCount > 0)
                        {
                            myFile.WriteLine(Feld_AnalogBalken.GetHTMLDefinition());
                        }

                        if (_ffsCount > 0)
                        {
                            myFile.WriteLine(Feld_FormFarbSchalter.GetHTMLDefinition());
                        }

                        if (_symbAniCount > 0)
                        {
                            myFile.WriteLine(Feld_SymbolAnimation.GetHTMLDefinition());
                        }

                        if (_skalaCount > 0)
                        {
                            myFile.WriteLine(Skala.GetHTMLDefinition());
                        }

                        if (_sysFeldCount > 0)
                        {
                            myFile.WriteLine(Systemfeld.GetHTMLDefinition());
                        }

                        if (_zeitCount > 0)
                        {
                            myFile.WriteLine(Feld_Zeit.GetHTMLDefinition());
                        }

                        if (_datumCount > 0)
                        {
                            myFile.WriteLine(Feld_Datum.GetHTMLDefinition());
                        }

                        if (_meldeTextCount > 0)
                        {
                            myFile.WriteLine(Feld_MeldeText.GetHTMLDefinition());
                        }

                        if (_mediaCount > 0)
                        {
                            myFile.WriteLine(Feld_Media.GetHTMLDefinition());
                        }

                        if (_chartCount > 0)
                        {
                            myFile.WriteLine(Feld_Chart.GetHTMLDefinition());
                        }

                        if (_linienDiagrammCount > 0)
                        {
                            myFile.WriteLine(Feld_LinienDiagramm.GetHTMLDefinition());
                        }

                        if (_logviewCount > 0)
                        {
                            myFile.WriteLine(LogView.GetHTMLDefinition());
                        }

                        // These helpers are written whatever fields exist, so field definitions
                        // may call them without their own checks.
                        myFile.WriteLine(GetDrawBorderFunction());
                        myFile.WriteLine(GetDrawBorderFunction_position());
                        myFile.WriteLine(GetDrawEffectFunction());
                        myFile.WriteLine(GetDrawEffectVerticalFunction());
                        myFile.WriteLine(GetGradientFunction());
                        myFile.WriteLine(GetBrightnessColorFunction());
                        myFile.WriteLine(GetIsSpecialColorFunction());
                        myFile.WriteLine(GetColorsFunction());
                        myFile.WriteLine(GetInvertColorFunction());
                        myFile.WriteLine(GetWordWrapFunction());
                        myFile.WriteLine(GetTextHeightFunction());

                        // These settings also decide whether WriteScript's ready handler calls
                        // CreateNumPad, CreateASCII, the switch input creators and the
                        // authorization dialog creators. The two sets of conditions need to change
                        // together.
                        if (GlobalFile.glbProject.webRemoteSettings.allowInput)
                        {
                            myFile.WriteLine(GetRequestAccessFunction());
                            myFile.WriteLine(GetNotifyAccessDeniedFunction());
                            myFile.WriteLine(GetNumpadFunction());
                            myFile.WriteLine(GetASCIIFunction());
                            myFile.WriteLine(GetSwitchInputFunction());

                            // Authorization dialogs are emitted only when password management is
                            // not deactivated, and only inside the allowInput branch.
                            if (GlobalFile.glbProject.PasswortVerwaltung != PasswortVerwaltungMode.PasswortVerwaltung_deaktiviert)
                            {
                                myFile.WriteLine(GetAuthorizationFunction());
                                myFile.WriteLine(GetAuthErrorFunction());
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // This is the only method here that reports failures; the exception text goes to
                // the global error log, and the finally block still closes whatever part of the
                // file was written.
                Exception e = ex;

                GlobalFile.WriteToErrorLog(e.ToString()); ;
            }
            finally
            {
                fileName = null;
                if (myFile != null)
                {
                    myFile.Close();
                    myFile.Dispose();

                    myFile = null;
                }
            }
        }

        /// <summary>
        /// Returns the JavaScript source of the PVAdr constructor. A PVAdr holds one process value
        /// address: group, process value number, offset, bit count and array index, plus the last
        /// value in wert.
        /// </summary>
        private static string GetPVAdrHTMLDefinition()
        {
            StringBuilder sb = null;
            try
            {
                sb = new StringBuilder();

                // The members start at 0 and are overwritten by the immediately invoked constr
                // function. The closure captures that = this, so the methods keep reading the same
                // object even when called with a different this.
                sb.AppendLine("var PVAdr = function(grNr, pvNr, off, anzahl, arrayIndex){ ");
                sb.AppendLine("       var that = this;");
                sb.AppendLine("");
                sb.AppendLine("       this.gr = 0;"); 
                sb.AppendLine("       this.pv = 0;"); 
                sb.AppendLine("       this.offset = 0;"); 
                sb.AppendLine("       this.bitanzahl = 0;"); 
                sb.AppendLine("       this.arrayIndex = 0;"); 
                sb.AppendLine("       this.wert = 0;");
                // Both picture offset flags are the strings 'true' and 'false', not booleans.
                // setPictureOffset compares against the string 'true', so assigning a boolean true
                // would never enable the offset.
                sb.AppendLine("       this.usePictureOffset = 'false';");
                sb.AppendLine("       this.usePictureArrayOffset = 'false';");
                sb.AppendLine("");
                sb.AppendLine("       function constr(){");
                sb.AppendLine("               that.gr = grNr;");
                sb.AppendLine("               that.pv = pvNr;");
                sb.AppendLine("               that.offset = off;");
                sb.AppendLine("               that.bitanzahl = anzahl;");
                sb.AppendLine("               that.arrayIndex = arrayIndex;");
                sb.AppendLine("       };constr();");
                sb.AppendLine("");
                sb.AppendLine("       this.toString = function(){");
                // The address is serialised with slashes. For example gr 3, pv 7, offset 0,
                // bitanzahl 16, arrayIndex 2 gives "3/7/0/16/2". ToWebRemoteString gives the same
                // order with commas, "3,7,0,16,2".
                sb.AppendLine("           return that.gr.toString() + '/' + that.pv.toString() + '/' + that.offset.toString() + '/' + that.bitanzahl.toString() + '/' + that.arrayIndex.toString();"); 
                sb.AppendLine("       }");
                sb.AppendLine("");
                sb.AppendLine("       this.ToWebRemoteString = function(){");
                sb.AppendLine("           return that.gr.toString() + ',' + that.pv.toString() + ',' + that.offset.toString() + ',' + that.bitanzahl.toString() + ',' + that.arrayIndex.toString();"); 
                sb.AppendLine("       }");
                sb.AppendLine("");
                // Applies the page's URL offsets. Group and process value are shifted only when
                // usePictureOffset is 'true', and the array index only when usePictureArrayOffset
                // is 'true'. For example gr 3 with grOffset 2 becomes 5. The offsets are added, so
                // each call shifts again.
                sb.AppendLine("       this.setPictureOffset = function(grOffset, pvOffset, ayOffset){");
                sb.AppendLine("           if (that.usePictureOffset == 'true'){");
                sb.AppendLine("               that.gr += grOffset;");
                sb.AppendLine("               that.pv += pvOffset;");
                sb.AppendLine("           }");
                sb.AppendLine("");
                sb.AppendLine("           if (that.usePictureArrayOffset == 'true'){");
                sb.AppendLine("               that.arrayIndex += ayOffset;");
                sb.AppendLine("           }");
                sb.AppendLine("       }");
                sb.AppendLine("}");
            }
            catch (Exception ex)
            {
            }

            return sb.ToString();
        }
        
        /// <summary>
        /// Writes the page head, with the project name as the description and the picture name as
        /// the title. A null writer writes nothing and errors are swallowed.
        /// </summary>
        private static void WriteHeader(StreamWriter sw, string projectName, string picName, int picWidth, int picHeight)
        {
            try
            {
                if (sw != null)
                {
                    sw.WriteLine("");
                    sw.WriteLine("<head>");
                    sw.WriteLine("      <meta http-equiv=\"X-UA-Compatible\" content=\"IE=edge\"/>");
                    sw.WriteLine("      <meta name=\"author\" content=\"CALLARO Generated File\">");
                    // The date meta tag uses the day-month-year format, taken from the local clock
                    // at generation time.
                    sw.WriteLine("      <meta name=\"date\" content=\"" + DateTime.Now.ToString("dd-MM-yyyy") + "\">");
                    sw.WriteLine("      <meta name=\"description\" content=\"" + projectName + "\">");
                    sw.WriteLine("      <meta name=\"keywords\" content=\"LANNETEC Industrie IT\">");
                    sw.WriteLine("");
                    sw.WriteLine("      <meta name=\"apple-mobile-web-app-capable\" content=\"yes\">");
                    sw.WriteLine("      <meta name=\"apple-mobile-web-app-status-bar-style\" content=\"black\">");
                    // The viewport width is fixed to the picture width, so a mobile browser scales
                    // the page to fit the picture's pixel width.
                    sw.WriteLine("      <meta name=\"viewport\" content = \"width = " + picWidth.ToString() + ", user-scalable=yes\">");
                    sw.WriteLine("      <title>" + picName + "</title>");
                    sw.WriteLine("");
                    sw.WriteLine("  <style>");
                    sw.WriteLine("      body{");
                    // These WebKit rules stop text selection, the long-press callout and the tap
                    // highlight, so touches on the page act like control presses rather than text
                    // interaction.
                    sw.WriteLine("          -webkit-user-select: none;                /* disable cut copy paste */");
                    sw.WriteLine("          -webkit-touch-callout: none;              /* disable callout, image save panel */");
                    sw.WriteLine("          -webkit-tap-highlight-color: transparent; /* turn off link highlight */");
                    sw.WriteLine("      }");
                    sw.WriteLine("  </style>");
                    sw.WriteLine("");
                    sw.WriteLine("  <!--generated with CALLARO " + My.MyProject.Application.Info.Version.ToString() + " at " + DateTime.Now.ToString("dd-MM-yyyy hh:mm:ss") + " -->");
                    sw.WriteLine("");
                    sw.WriteLine("</head>");
                }
            }
            catch (Exception ex)
            {
            }
        }

        /// <summary>
        /// Writes the external script and stylesheet links and the inline script that runs the
        /// page's WebSocket session. Unlike the other writers it does not check for a null writer;
        /// the resulting exception is swallowed and nothing is written.
        /// </summary>
        private static void WriteScript(StreamWriter sw)
        {
            try
            {
                // Order matters: jQuery must load before jQuery UI and before the inline
                // $(document).ready call, and field_definitions.js must load before the inline
                // script calls its functions. These file names are the ones the Create methods
                // write.
                sw.WriteLine("<link rel=\"stylesheet\" type=\"text/css\" href=\"jquery-ui.css\">");
                sw.WriteLine("<script type=\"text/javascript\" src=\"jquery.min.js\"></script>");
                sw.WriteLine("<script type=\"text/javascript\" src=\"jquery-ui.min.js\"></script>");
                sw.WriteLine("<script type=\"text/javascript\" src=\"moment.min.js\"></script>");
                sw.WriteLine("<script src=\"field_definitions.js\" type=\"text/javascript\"></script>");
                sw.WriteLine("<script src=\"rc.js\" type=\"text/javascript\"></script>");

                // The extra script tag is emitted only when at least one log view field exists.
                if (_logviewCount > 0)
                {
                    sw.WriteLine(" <script type=\"text/javascript\"language=\"javascript\" src=\"jquery-3.js\"></script>");
                }

                sw.WriteLine("<script type=\"text/javascript\">");
                sw.WriteLine("");
                sw.WriteLine("      var ws;");
                sw.WriteLine("      var fieldCount = 0;");
                // k1, k2, k3 and k4 are only starting values; the ready handler recombines them
                // into yy before the socket is opened.
                sw.WriteLine("      var k1 = \"W<Q>V\";"); 
                sw.WriteLine("      var fieldList = new Array();");
                sw.WriteLine("      var blinkFieldList = new Array();");
                sw.WriteLine("      var sysFieldList = new Array();");
                sw.WriteLine("      var blinkFieldCount = 0;");
                sw.WriteLine("      var sysFieldCount = 0;");
                sw.WriteLine("      var sessionID = \"\";");
                sw.WriteLine("      var yy = \"(C) 2021 Lannetec GmbH\";");
                sw.WriteLine("      var picName = '';");
                sw.WriteLine("      var numpad = null;");


                sw.WriteLine("      var k2 = \"T>LMD\";"); 
                sw.WriteLine("      var k4 = \"2021\";"); 
                sw.WriteLine("      var ascii = null;"); 
                sw.WriteLine("      var auth = null;"); 
                sw.WriteLine("      var authError = null;"); 
                sw.WriteLine("      var switchInputTxt = null;"); 
                sw.WriteLine("      var switchInputImg = null;");


                sw.WriteLine("      var k3 = \"T0P\";");

                sw.WriteLine("");
                // The ready handler first reassigns k1, k3, k4 and yy through the chained
                // concatenations below. Because initWebSocket runs after them, yy already holds
                // the combined value when the first message is sent.
                sw.WriteLine("      $(document).ready(function(){");
                sw.WriteLine("          k1 = \"6JQ\"+ k1;yy=k4;"); 
                sw.WriteLine("          k2 = k2;k4 = k3 + k1;"); 
                sw.WriteLine("          k3 = \":\";"); 
                sw.WriteLine("          k4 = k3 + k4;"); 
                sw.WriteLine("          yy = k4 + k1;"); 
                sw.WriteLine("          yy = k2;"); 
                sw.WriteLine("          yy = yy + k4;");

                sw.WriteLine("          initWebSocket();");

                // The input dialogs are created only under the same settings that made
                // CreateFieldDefinitions write their functions.
                if (GlobalFile.glbProject.webRemoteSettings.allowInput)
                {
                    sw.WriteLine("          numpad = CreateNumPad();");
                    sw.WriteLine("          ascii = CreateASCII();");
                    sw.WriteLine("          switchInputTxt = CreateSwitchInputTxt();");
                    sw.WriteLine("          switchInputImg = CreateSwitchInputImg();");

                    if (GlobalFile.glbProject.PasswortVerwaltung != PasswortVerwaltungMode.PasswortVerwaltung_deaktiviert)
                    {
                        sw.WriteLine("          auth = CreateAuthorizationDialog();");
                        sw.WriteLine("          authError = CreateAuthErrorDialog();");
                    }
                }

                sw.WriteLine("      });");
                sw.WriteLine("");
                sw.WriteLine("");

                // Runs after the server verifies the session. It reads the optional group, process
                // value and array offsets from the query string, calls initPV on each field with
                // its list index and the offsets, and then sends BEGINUPDATE. With an empty
                // fieldList nothing is sent.
                sw.WriteLine("      function initPVAdr(){");

                sw.WriteLine("          if (fieldList != null && fieldList.length > 0){");
                sw.WriteLine("              var grOffset = 0;");
                sw.WriteLine("              var pvOffset = 0;");
                sw.WriteLine("              var arrayOffset = 0;");
                sw.WriteLine("");

                sw.WriteLine("              var params = window.location.search;");

                sw.WriteLine("              if (params != null && params.length > 0){");
                sw.WriteLine("                  var grOffsetIndex = params.indexOf(\"groffset=\");");
                sw.WriteLine("                  var pvOffsetIndex = params.indexOf(\"pvoffset=\");");
                sw.WriteLine("                  var ayOffsetIndex = params.indexOf(\"ayoffset=\");");
                sw.WriteLine("");
                sw.WriteLine("                  if (grOffsetIndex >= 0){");
                // Adding 9 skips the nine characters of the key name and its equals sign. Each
                // value must end with a semicolon. For example "?groffset=2;" gives index 1, start
                // 10 and end 11, so the substring is "2" and grOffset is 2.
                sw.WriteLine("                      var grOffsetStart = grOffsetIndex + 9;");
                sw.WriteLine("                      var grOffsetEnd = params.indexOf(\";\", grOffsetStart);");
                sw.WriteLine("                      var grOffsetString = params.substring(grOffsetStart, grOffsetEnd);");
                sw.WriteLine("                      grOffset = parseInt(grOffsetString);");
                sw.WriteLine("                  }");
                sw.WriteLine("");
                sw.WriteLine("                  if (pvOffsetIndex >= 0){");
                sw.WriteLine("                      var pvOffsetStart = pvOffsetIndex + 9;");
                sw.WriteLine("                      var pvOffsetEnd = params.indexOf(\";\", pvOffsetStart);");
                sw.WriteLine("                      var pvOffsetString = params.substring(pvOffsetStart, pvOffsetEnd);");
                sw.WriteLine("                      pvOffset = parseInt(pvOffsetString);");
                sw.WriteLine("                  }");
                sw.WriteLine("");
                sw.WriteLine("                  if (ayOffsetIndex >= 0){");
                sw.WriteLine("                      var ayOffsetStart = ayOffsetIndex + 9;");
                sw.WriteLine("                      var ayOffsetEnd = params.indexOf(\";\", ayOffsetStart);");
                sw.WriteLine("                      var arrayOffsetString = params.substring(ayOffsetStart, ayOffsetEnd);");
                sw.WriteLine("                      arrayOffset = parseInt(arrayOffsetString);");
                sw.WriteLine("                  }");
                sw.WriteLine("              }");
                sw.WriteLine("");

                // The field's index in fieldList becomes its ID, which the server sends back in
                // UPDATEPV, SETNTEXT and ACCESS_GRANTED messages. One field that throws is
                // skipped, so the remaining fields still initialise.
                sw.WriteLine("              for (var i = 0; i < fieldList.length; i++){");
                sw.WriteLine("                  try{");
                sw.WriteLine("                      fieldList[i].initPV(i, grOffset, pvOffset, arrayOffset);");
                sw.WriteLine("                  }catch (err){}");
                sw.WriteLine("              }");

                sw.WriteLine("              if (ws != null)");
                sw.WriteLine("                  ws.send(Ex(\"BEGINUPDATE\",yy));"); 
                sw.WriteLine("          }");

                sw.WriteLine("      }");

                // Opens the WebSocket to the configured server and port with the 'chat'
                // subprotocol. An empty query string redirects to index.html. A browser without
                // WebSocket support goes to ws_error.html.
                sw.WriteLine("      function initWebSocket()");
                sw.WriteLine("      {");
                sw.WriteLine("          var params = window.location.search;");
                sw.WriteLine("          var sessionString = \"sessionid\";");
                sw.WriteLine("          var start = -1;");
                sw.WriteLine("");
                sw.WriteLine("          if (\"WebSocket\" in window)");
                sw.WriteLine("          {");
                sw.WriteLine("              if (params != null && params.length > 0)");
                sw.WriteLine("              {");
                // The session ID starts one character after "sessionid", past the equals sign, and
                // runs to the end of the query. For example "?sessionid=abc" gives index 1, start
                // 1 + 9 + 1 = 11, and sessionID "abc", so sessionid must be the last parameter.
                sw.WriteLine("                      start = params.indexOf(sessionString) + sessionString.length + 1;");
                sw.WriteLine("                      if ( start >= 0)");
                sw.WriteLine("                      {");
                sw.WriteLine("                          sessionID = params.substring(start);");
                sw.WriteLine("");

                // The scheme follows the project's HTTPS setting, wss when it is on and ws
                // otherwise. The server name is trimmed at generation time, so the address is
                // baked into the page.
                if (GlobalFile.glbProject.webRemoteSettings.httpSEnabled)
                {
                    sw.WriteLine("                          ws = new WebSocket('wss://" + GlobalFile.glbProject.webRemoteSettings.wsServer.Trim() + ":" + GlobalFile.glbProject.webRemoteSettings.wsPort.ToString() + "', 'chat');");
                }
                else
                {
                    sw.WriteLine("                          ws = new WebSocket('ws://" + GlobalFile.glbProject.webRemoteSettings.wsServer.Trim() + ":" + GlobalFile.glbProject.webRemoteSettings.wsPort.ToString() + "', 'chat');");
                }

                sw.WriteLine("                          ws.onopen = function(evt) { onOpen_WebSocket(evt) };");
                sw.WriteLine("                          ws.onclose = function(evt) { onClose_WebSocket(evt) };");
                sw.WriteLine("                          ws.onmessage = function(evt) { onMessage_WebSocket(evt) };");
                sw.WriteLine("                          ws.onerror = function(evt) { onError_WebSocket(evt) };");
                sw.WriteLine("                      }");
                sw.WriteLine("              }");
                sw.WriteLine("              else");
                sw.WriteLine("              {");
                sw.WriteLine("                  window.location = \"index.html\";");
                sw.WriteLine("              }");
                sw.WriteLine("          }");
                sw.WriteLine("          else");
                sw.WriteLine("          {");
                sw.WriteLine("                  window.location = \"ws_error.html\";");
                sw.WriteLine("          }");
                sw.WriteLine("      }");
                sw.WriteLine("");
                sw.WriteLine("      function onOpen_WebSocket(evt)");
                sw.WriteLine("      {");
                // The first message after the socket opens is SESSIONID$ followed by the ID from
                // the URL, passed through Ex with the current yy. Field initialisation waits for
                // the server's SESSIONIDVERIFIED reply.
                sw.WriteLine("              var Msg= Ex(\"SESSIONID$\" + sessionID,yy);"); 
                sw.WriteLine("              ws.send(Msg);");
                sw.WriteLine("      }");
                sw.WriteLine("");
                sw.WriteLine("      function onClose_WebSocket(evt)");
                sw.WriteLine("      {");
                // Any close, including one the server starts, sends the browser back to
                // index.html.
                sw.WriteLine("          window.location = \"index.html\";");
                sw.WriteLine("      }");
                sw.WriteLine("");
                sw.WriteLine("      function onMessage_WebSocket(evt){");
                // Every incoming frame goes through Ex with yy before it is split on '$'. The
                // first item selects the action and the rest are arguments. This local sessionID
                // hides the page-level variable of the same name.
                sw.WriteLine("          var msg = Ex(evt.data, yy);");
                sw.WriteLine("          var msgItems;");
                sw.WriteLine("          var sessionID = \"\";");
                sw.WriteLine("          var fieldID;");
                sw.WriteLine("          var authorization;");
                sw.WriteLine("");
                sw.WriteLine("          if ( msg != null ){");
                sw.WriteLine("              msgItems = msg.split(\"$\");");
                sw.WriteLine("              if (msgItems != null && msgItems.length > 0){");
                // The text after the first '$' replaces yy for all later messages. When the reply
                // holds more than one '$', the whole remainder is kept rather than the second item
                // alone. The new yy is used by the BEGINUPDATE sent from initPVAdr.
                sw.WriteLine("                  if (msgItems[0] == \"SESSIONIDVERIFIED\"){");
                sw.WriteLine("                      if (msgItems.length == 2){");
                sw.WriteLine("                          yy = msgItems[1];");
                sw.WriteLine("                      }else{");
                sw.WriteLine("                          yy = msg.substring(msg.indexOf(\"$\")+1);");
                sw.WriteLine("                      }");
                sw.WriteLine("                      initPVAdr();");
                // The format is UPDATEPV$fieldID$value1$value2 and so on. Each value from index 2
                // onward is passed to UpdatePV in order, then the field is refreshed once. IDs at
                // or beyond fieldList.length are ignored.
                sw.WriteLine("                  }else if (msgItems[0] == \"UPDATEPV\"){");
                sw.WriteLine("                      if (msgItems.length >= 3){");
                sw.WriteLine("                          fieldID = parseInt(msgItems[1]);");
                sw.WriteLine("                          if (fieldList != null && fieldList.length > fieldID){");
                sw.WriteLine("                              for (var i=2; i < msgItems.length; i++)");
                sw.WriteLine("                                  fieldList[fieldID].UpdatePV(msgItems[i]);");
                sw.WriteLine("                              fieldList[fieldID].refresh();");
                sw.WriteLine("                          }");
                sw.WriteLine("                      }");
                // SETNTEXT uses only the third item as the field's new text, then refreshes the
                // field. The same field ID bound check applies.
                sw.WriteLine("                  }else if (msgItems[0] == \"SETNTEXT\"){");
                sw.WriteLine("                      if (msgItems.length >= 3){");
                sw.WriteLine("                          fieldID = parseInt(msgItems[1]);");
                sw.WriteLine("                          if (fieldList != null && fieldList.length > fieldID){");
                sw.WriteLine("                              fieldList[fieldID].setNText(msgItems[2]);");
                sw.WriteLine("                              fieldList[fieldID].refresh();");
                sw.WriteLine("                          }");
                sw.WriteLine("                      }");
                // These three server replies leave the page for client_error.html,
                // session_invalid.html or logout.html.
                sw.WriteLine("                  }else if (msgItems[0] == \"CLIENTLIMITREACHED\"){");
                sw.WriteLine("                      window.location = \"client_error.html\";");
                sw.WriteLine("                  }else if (msgItems[0] == \"SESSIONIDINVALID\"){");
                sw.WriteLine("                      window.location = \"session_invalid.html\";");
                sw.WriteLine("                  }else if (msgItems[0] == \"LOGOUT_OK\"){");
                sw.WriteLine("                      window.location = \"logout.html\";");
                // A failed authorization passes the field ID and the required authorization value
                // to requestAccess. This is written whatever the input settings are, while
                // requestAccess itself is written only when web input is allowed.
                sw.WriteLine("                  }else if (msgItems[0] == \"AUTHORIZATION_FAILED\"){");
                sw.WriteLine("                      if (msgItems.length >= 3){");
                sw.WriteLine("                          fieldID = parseInt(msgItems[1]);");
                sw.WriteLine("                          authorization = parseInt(msgItems[2]);");
                sw.WriteLine("                          requestAccess(fieldID, authorization);");
                sw.WriteLine("                      }");
                // ACCESS_GRANTED calls the field's own AccessGranted handler after the same bound
                // check used for updates. ACCESS_DENIED needs no field ID.
                sw.WriteLine("                  }else if (msgItems[0] == \"ACCESS_GRANTED\"){");
                sw.WriteLine("                      if (msgItems.length >= 2){");
                sw.WriteLine("                          fieldID = parseInt(msgItems[1]);");
                sw.WriteLine("                          if (fieldList != null && fieldList.length > fieldID){");
                sw.WriteLine("                              fieldList[fieldID].AccessGranted();");
                sw.WriteLine("                          }");
                sw.WriteLine("                      }");
                sw.WriteLine("                  }else if (msgItems[0] == \"ACCESS_DENIED\"){");
                sw.WriteLine("                      notifyAccessDenied();");
                sw.WriteLine("                  }else{");
                sw.WriteLine("                  }");
                sw.WriteLine("              }");
                sw.WriteLine("          }");
                sw.WriteLine("      }");
                sw.WriteLine("");
                sw.WriteLine("      function onError_WebSocket(evt)");
                sw.WriteLine("      {");
                sw.WriteLine("      }");
                sw.WriteLine("");
                sw.WriteLine("</script>");
            }
            catch (Exception ex)
            {
            }
        }

        /// <summary>
        /// Writes a bgimg class whose background is this picture's PNG in the bilder subfolder. For
        /// example picNrString "5" gives ./bilder/bild_5.png. A null writer writes nothing.
        /// </summary>
        private static void WriteStyle(StreamWriter sw, string picNrString)
        {
            try
            {
                if (sw != null)
                {
                    sw.WriteLine();
                    sw.WriteLine("<style type=\"text/css\">");
                    sw.WriteLine(".bgimg{");
                    sw.WriteLine("    background-image: url('./bilder/bild_" + picNrString + ".png');");
                    sw.WriteLine("}");
                    sw.WriteLine("</style>");
                }
            }
            catch (Exception ex)
            {
            }
        }

        #endregion
    }
}
