/*
 * Writes the static error and status pages into a given directory, for WebSocket errors, logout,
 * connection errors, an invalid session and an authorization error. Each method writes one UTF-8
 * HTML file and saves one PNG under the directory's "images" subfolder. Nothing is written when
 * the path is null or the directory does not exist. Any exception is swallowed, and the writer is
 * closed in finally. The methods share no state; only the connection-error page reads the global
 * project's remote settings.
 */
using System;
using System.IO;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using ValvoTra.My.Resources;

namespace ValvoTra {
    internal static partial class ModHTML {
        private static void CreateWSErrorHTML(string path) {
            StreamWriter ws = null;
            string filename = null;
            try {
                if (path != null && Directory.Exists(path)) {
                    filename = Path.Combine(path, "ws_error.html");
                    // Passing false overwrites any existing page on every call.
                    ws = new StreamWriter(filename, false, System.Text.Encoding.UTF8);
                    ws.Write(Resources.ws_error);
                    // The "images" subfolder is not created here, so the save throws if it is
                    // missing. The exception is swallowed, and the HTML is still flushed when the
                    // writer closes in finally.
                    Resources.error_websockets.Save(Path.Combine(path, "images/error-websockets.png"));
                }
            } catch (Exception ex) {
                // SetProjectError followed at once by ClearProjectError records the error and then
                // discards it, so the caller gets no sign of failure.
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            } finally {
                filename = null;
                // Closing here flushes the buffered HTML even when the image save above failed;
                // the null check covers an early exit before the writer was opened.
                if (ws != null) {
                    ws.Close();
                    ws.Dispose();
                    ws = null;
                }
            }
        }

        private static void CreateLogoutHTML(string path) {
            StreamWriter ws = null;
            string filename = null;
            try {
                if (path != null && Directory.Exists(path)) {
                    filename = Path.Combine(path, "logout.html");
                    ws = new StreamWriter(filename, false, System.Text.Encoding.UTF8);
                    ws.Write(Resources.logout);
                    // The logout page gets its own image file, unlike the connection-error page,
                    // which reuses the WebSocket image.
                    Resources.error_logout.Save(Path.Combine(path, "images/error-logout.png"));
                }
            } catch (Exception ex) {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            } finally {
                filename = null;
                if (ws != null) {
                    ws.Close();
                    ws.Dispose();
                    ws = null;
                }
            }
        }

        private static void CreateConnectionErrorHTML(string path) {
            StreamWriter ws = null;
            string filename = null;
            try {
                if (path != null && Directory.Exists(path)) {
                    filename = Path.Combine(path, "connection_error.html");
                    ws = new StreamWriter(filename, false, System.Text.Encoding.UTF8);
                    ws.Write(Resources.connection_error.Replace("xxx.xxx.xxx.xxx", GlobalFile.glbProject.webRemoteSettings.wsServer.Trim() + ":" + GlobalFile.glbProject.webRemoteSettings.wsPort.ToString()));
                    // This saves the same image file as CreateWSErrorHTML, so whichever of the two
                    // runs later overwrites it.
                    Resources.error_websockets.Save(Path.Combine(path, "images/error-websockets.png"));
                }
            } catch (Exception ex) {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            } finally {
                filename = null;
                if (ws != null) {
                    ws.Close();
                    ws.Dispose();
                    ws = null;
                }
            }
        }

        private static void CreateSessionInvalidHTML(string path) {
            StreamWriter ws = null;
            string filename = null;
            try {
                if (path != null && Directory.Exists(path)) {
                    filename = Path.Combine(path, "session_invalid.html");
                    ws = new StreamWriter(filename, false, System.Text.Encoding.UTF8);
                    ws.Write(Resources.session_invalid);
                    // The session page pairs with its own error-session-id image.
                    Resources.error_session_id.Save(Path.Combine(path, "images/error-session-id.png"));
                }
            } catch (Exception ex) {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            } finally {
                filename = null;
                if (ws != null) {
                    ws.Close();
                    ws.Dispose();
                    ws = null;
                }
            }
        }

        private static void CreateAuthorizationErrorDialog(string path) {
            StreamWriter ws = null;
            string filename = null;
            try {
                if (path != null && Directory.Exists(path)) {
                    filename = Path.Combine(path, "authError.html");
                    ws = new StreamWriter(filename, false, System.Text.Encoding.UTF8);
                    // loopTo is just a second reference to the same writer; nulling it later does
                    // not close anything.
                    StreamWriter loopTo = ws;
                    loopTo.WriteLine("<!DOCTYPE html>");
                    loopTo.WriteLine("<html>");
                    loopTo.WriteLine("<head>");
                    loopTo.WriteLine("      <title>Authorization-Error</title>");
                    loopTo.WriteLine("</head>");
                    loopTo.WriteLine();
                    loopTo.WriteLine("<body>");
                    loopTo.WriteLine("    <div id=\"mainAuthErrorDiv\" style=\"position:absolute;\">");
                    // Clicking the image calls dialog('close') on a script object named authError,
                    // which the hosting page must supply.
                    loopTo.WriteLine("        <img src=\"images/authError.png\" onclick=\"authError.dialog('close');\">");
                    loopTo.WriteLine("    </div>");
                    loopTo.WriteLine("</body>");
                    loopTo.WriteLine("</html>");
                    loopTo = null;
                    // The image name matches the src written above, so the markup resolves only
                    // when the page and image share this directory layout.
                    Resources.authError.Save(Path.Combine(path, "images/authError.png"));
                }
            } catch (Exception ex) {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            } finally {
                filename = null;
                if (ws != null) {
                    ws.Close();
                    ws.Dispose();
                    ws = null;
                }
            }
        }
    }
}
