/*
 * Runs HTTP-style requests over one WebSocket connection: request headers are built as text and
 * sent as binary frames, and each reply frame is parsed back into a status code, content type and
 * body. Connect opens the socket and then logs in by sending a GET for the system time, using a
 * Basic authorization built from the client name and the MD5 hex of the password. Cookies set by
 * any parsed reply are kept and sent with each later request and acknowledgement. The server can
 * also push POST frames to an event stream path; these are acknowledged and raised through
 * OnOutOfOrderData. GetAnswer and TestDataReceived share one lock, so they never read frames at
 * the same time.
 */
using Honeywell.Bramelin.IQ.WebSocket;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Threading;
using System.Security;
using System.Xml;

namespace Honeywell.Isom.ThirdParty.IsomHelperLib
{
    /// <summary>
    /// Carries the body of a POST frame pushed by the server to the event stream path; Content is
    /// null when the frame had no body or its Content-Length did not fit the payload.
    /// </summary>
    public class OutOfOrderEventArgs : EventArgs
    {
        public byte[] Content { get; set; }
    }
    public class IsomHelper
    {
        /// <summary>
        /// Receives every line passed to Log, including sent and received headers and bodies.
        /// </summary>
        public event EventHandler<LogEventArgs> OnLogging;

        public bool IsWebSocketActive
        {
            get
            {
                return this.WebSocket.WebSocketActive;
            }
        }

        public DateTime LastSent
        {
            get
            {
                return this.WebSocket.LastSent;
            }
        }

        /// <summary>
        /// Copies the handler into a local first, so a subscriber removed between the null check
        /// and the call cannot cause a null reference.
        /// </summary>
        public void Log(string p)
        {
            var handler = OnLogging;
            if (handler != null)
            {
                handler(this, new LogEventArgs { Message = p });
            }
        }

        /// <summary>
        /// Raised for each pushed POST frame, whether GetAnswer or TestDataReceived read it;
        /// handlers run on the reading thread while the read lock is held.
        /// </summary>
        public event EventHandler<OutOfOrderEventArgs> OnOutOfOrderData;

        IQWebSocket WebSocket = new IQWebSocket();

        const string IsomUriSession = "/ISOM/System/session/";
        const string IsomUriSystemtime = "/ISOM/System/time";

        /// <summary>
        /// Base64 Basic credential set by Login; it is sent on requests until a 2xx answer clears
        /// it, and later requests then rely on the cookies alone.
        /// </summary>
        private string AuthStr = string.Empty;
        /// <summary>
        /// Cookies gathered from Set-Cookie headers, keyed by name so a repeated name overwrites
        /// the old value; Disconnect and Login empty it.
        /// </summary>
        Dictionary<string, string> Cookies = new Dictionary<string, string>();
        /// <summary>
        /// Milliseconds passed to ReadBlock when waiting for an answer.
        /// </summary>
        int AnswerTimeout = 15000;

        public string LoggingString = string.Empty;

        /// <summary>
        /// Stamped on connect, on each successful send and on pushed frames seen by
        /// TestDataReceived.
        /// </summary>
        private DateTime LastOutOfOrderOrSentData = new DateTime();


        public IsomHelper()
        {
        }

        /// <summary>
        /// MD5 of the UTF-8 bytes, as lowercase hex without separators: BitConverter gives 16 bytes
        /// as "AB-CD-…" (47 chars), and removing dashes and lowering leaves 32 hex characters.
        /// </summary>
        static string GetHash(string toHash)
        {
            byte[] bData = new System.Security.Cryptography.MD5CryptoServiceProvider().ComputeHash(Encoding.UTF8.GetBytes(toHash));
            byte[] bResult = bData;

            string hexstring = BitConverter.ToString(bResult);
            hexstring = hexstring.Replace("-", "");

            hexstring = hexstring.ToLower();
            return hexstring;
        }

        /// <summary>
        /// Disconnect runs first so no cookies or credential from an earlier session leak into the
        /// new login; returns false if either the socket connect or the login fails.
        /// </summary>
        public bool Connect(string ip, UInt16 port, string client, string password)
        {
            Disconnect();

            Log(string.Format("Try to connect... Timeout:{0}", AnswerTimeout));

            bool rc = WebSocket.Connect(ip, port, "honeywell.isom.http", true);
            if (rc)
            {
                // The time is stamped before login so the connection counts as active from the
                // moment the socket opens.
                LastOutOfOrderOrSentData = DateTime.Now;

                rc = Login(client, password);
            }
            return rc;
        }

        /// <summary>
        /// Auth and cookies are cleared even if the socket was already down, leaving a clean state
        /// for the next Connect.
        /// </summary>
        public void Disconnect()
        {
            if (WebSocket.WebSocketActive)
            {
                WebSocket.Disconnect();
            }
            AuthStr = string.Empty;
            Cookies.Clear();
        }


        /// <summary>
        /// The password is never sent itself: the credential is base64 of "client:md5hex", e.g.
        /// "user:" plus 32 hex digits. Login counts as successful only if the time request returns
        /// a 2xx answer with a body.
        /// </summary>
        private bool Login(string client, string password)
        {
            string authText = String.Format("{0}:{1}", client, GetHash(password));

            AuthStr = System.Convert.ToBase64String(Encoding.ASCII.GetBytes(authText));
            Cookies.Clear();

            return !string.IsNullOrEmpty(GetTime());
        }

        /// <summary>
        /// Close data is set to the same session DELETE before sending, and Disconnect runs whether
        /// or not the DELETE was answered with a 2xx status.
        /// </summary>
        public bool Logout()
        {
            Log("Logout");

            var cmd = ReqCmd.DELETE;
            var uri = IsomUriSession;
            var info = "Logout";
            var contenttype = string.Empty;
            byte[] content;
            WebSocket.WebSocketCloseData = BuildReqHeader(cmd, uri, 0, null);

            bool rc = this.ExecSimple(cmd, info, uri, null, out contenttype, out content, true);
            Disconnect();
            return rc;
        }

        /// <summary>
        /// Returns null unless the request got a 2xx status; the body is decoded as ASCII, so an
        /// answer without a body would make GetString fail on null.
        /// </summary>
        public string GetTime()
        {
            string rc = null;
            var cmd = ReqCmd.GET;
            var uri = IsomUriSystemtime;
            var info = "Get Time";
            string contenttype = string.Empty;
            byte[] content = null;

            if (ExecSimple(cmd, info, uri, null, out contenttype, out content, true))
            {
                rc = Encoding.ASCII.GetString(content);
            }

            return rc;
        }

        #region private methods

        /// <summary>
        /// Parses one frame payload as an HTTP message: a status line yields a reply, while a POST
        /// line marks pushed data. Returns true whenever a blank-line header terminator was found,
        /// even if the first line matched neither form. rc is set true only once a status code
        /// parses, or to the ack send result for pushed data.
        /// </summary>
        private bool ProcessFrame(out int RetCode, out int ContentLength, out string ContentType, out byte[] Content, ref bool rc, IQWebSocketFrame Frame, out bool OutOfOrderData)
        {
            RetCode = 0;
            ContentLength = 0;
            ContentType = string.Empty;
            Content = null;
            OutOfOrderData = false;

            int headerendindex = FindHeaderEndIndex(Frame.PayLoadData);
            if (headerendindex != -1)
            {
                // The payload is copied to an array once so the header and body can be sliced by
                // index.
                byte[] bytes = Frame.PayLoadData.ToArray();
                string strHeader = Encoding.ASCII.GetString(bytes, 0, headerendindex);
                Log("<- " + strHeader);
                var lines = strHeader.Split(new string[] { "\r\n" }, StringSplitOptions.RemoveEmptyEntries);
                if (lines.Length > 0)
                {
                    // Needs at least three space-separated parts, e.g. "HTTP/1.1 200 OK" or "POST
                    // /path HTTP/1.1"; anything shorter is ignored.
                    var parts = lines[0].Split(new string[] { " " }, StringSplitOptions.RemoveEmptyEntries);
                    if (parts.Length > 2)
                    {
                        if (parts[0].StartsWith("HTTP/"))
                        {
                            if (int.TryParse(parts[1], out RetCode))
                            {
                                rc = true; //no timeout when receiving data

                                for (int headercounter = 1; headercounter < lines.Length; headercounter++)
                                {
                                    // Splitting on every colon keeps only the text up to the next
                                    // colon: "Content-Type: application/json" gives the name and "
                                    // application/json", which is trimmed below.
                                    var subparts = lines[headercounter].Split(new string[] { ":" }, StringSplitOptions.RemoveEmptyEntries);
                                    if (subparts.Length > 1)
                                    {
                                        switch (subparts[0].Trim())
                                        {
                                            case "Content-Type":
                                                ContentType = subparts[1].Trim();

                                                // For HTML replies the length is taken as everything
                                                // after the header; a Content-Length header that
                                                // comes later overrides it, because whichever header
                                                // appears last wins.
                                                if (ContentType == "text/html")
                                                {
                                                    ContentLength = bytes.Length - headerendindex;
                                                }

                                                break;
                                            case "Content-Length":
                                                // A value that does not parse sets ContentLength to
                                                // 0, which leaves Content null below.
                                                int.TryParse(subparts[1], out ContentLength);
                                                break;
                                            case "Set-Cookie":
                                                // Every name=value pair on the line is stored,
                                                // attributes included, so "a=1; Path=/" adds both
                                                // "a" and "Path"; pairs without exactly one value
                                                // part are skipped.
                                                var cookies = subparts[1].Split(new string[] { ";" }, StringSplitOptions.RemoveEmptyEntries);
                                                for (int i = 0; i < cookies.Length; i++)
                                                {
                                                    var cookieparts = cookies[i].Split(new string[] { "=" }, StringSplitOptions.RemoveEmptyEntries);
                                                    if (cookieparts.Length == 2)
                                                    {
                                                        string key = cookieparts[0].Trim();
                                                        string value = cookieparts[1].Trim();
                                                        if (Cookies.ContainsKey(key))
                                                        {
                                                            Cookies[key] = value;
                                                        }
                                                        else
                                                        {
                                                            Cookies.Add(key, value);
                                                        }
                                                    }
                                                }
                                                break;
                                            default:
                                                break;
                                        }
                                    }
                                }

                                //Content behind the header

                                if ((ContentLength > 0) && (ContentLength <= (bytes.Length - headerendindex)))
                                {
                                    Content = new byte[ContentLength];

                                    // The body is copied only when 0 < length <= bytes after the
                                    // header: with a 100-byte payload and header end at 60, a
                                    // length of 40 is copied but a length of 50 leaves Content
                                    // null.
                                    Array.Copy(bytes, headerendindex, Content, 0, ContentLength);

                                    Log("<- " + Encoding.ASCII.GetString(Content, 0, ContentLength));
                                }
                            }
                        }
                        else if (parts[0].StartsWith("POST"))
                        {
                            // Any POST line counts as pushed data, so GetAnswer keeps reading, but
                            // only the event stream path is parsed and acknowledged.
                            OutOfOrderData = true;

                            if (parts[1].StartsWith("/ISOM/EventMgmt/EventStreams/1/"))
                            {
                                for (int headercounter = 1; headercounter < lines.Length; headercounter++)
                                {
                                    var subparts = lines[headercounter].Split(new string[] { ":" }, StringSplitOptions.RemoveEmptyEntries);
                                    if (subparts.Length > 1)
                                    {
                                        switch (subparts[0].Trim())
                                        {
                                            case "Content-Type":
                                                ContentType = subparts[1].Trim();
                                                break;
                                            case "Content-Length":
                                                int.TryParse(subparts[1], out ContentLength);
                                                break;
                                            case "Set-Cookie":
                                                var cookies = subparts[1].Split(new string[] { ";" }, StringSplitOptions.RemoveEmptyEntries);
                                                for (int i = 0; i < cookies.Length; i++)
                                                {
                                                    var cookieparts = cookies[i].Split(new string[] { "=" }, StringSplitOptions.RemoveEmptyEntries);
                                                    if (cookieparts.Length == 2)
                                                    {
                                                        string key = cookieparts[0].Trim();
                                                        string value = cookieparts[1].Trim();
                                                        if (Cookies.ContainsKey(key))
                                                        {
                                                            Cookies[key] = value;
                                                        }
                                                        else
                                                        {
                                                            Cookies.Add(key, value);
                                                        }
                                                    }
                                                }
                                                break;
                                            default:
                                                break;
                                        }
                                    }
                                }

                                //Content behind the header

                                if ((ContentLength > 0) && (ContentLength <= (bytes.Length - headerendindex)))
                                {
                                    Content = new byte[ContentLength];

                                    Array.Copy(bytes, headerendindex, Content, 0, ContentLength);

                                    Log("<- " + Encoding.ASCII.GetString(Content, 0, ContentLength));
                                }

                                //Send Answer

                                var ackheader = BuildAckHeader(200);
                                // The ack carries the current credential and cookies; its send
                                // result replaces rc, so a failed ack makes the frame count as
                                // unanswered.
                                rc = WebSocket.SendWebSocketBinary(ackheader, true);
                                if (rc)
                                {
                                    Log("Ack sent succeeded");
                                }
                                else
                                {
                                    Log("Ack sent failed");
                                }
                            }
                        }
                    }
                }
            }
            return headerendindex != -1;
        }

        /// <summary>
        /// Returns the index just past the first CRLFCRLF, which is where the body starts: for
        /// bytes "A\r\n\r\nB" the match is at 1 and 5 is returned. Returns -1 for fewer than four
        /// bytes or no match.
        /// </summary>
        private int FindHeaderEndIndex(List<byte> Data)
        {
            int rc = -1;

            if (Data.Count >= 4)
            {
                for (int counter = 0; counter <= (Data.Count - 4); counter++)
                {
                    if ((Data[counter] == 0x0d) && (Data[counter + 1] == 0x0a) && (Data[counter + 2] == 0x0d) && (Data[counter + 3] == 0x0a))
                    {
                        rc = counter + 4;
                        break;
                    }
                }
            }
            return rc;
        }

        /// <summary>
        /// Blocks for up to WaitMSec per frame and keeps reading while frames are pushed POSTs, so
        /// a server event arriving before the reply does not end the wait. Returns true only if a
        /// reply status line was parsed; RetCode stays 444 and ContentLength -1 when nothing was
        /// parsed.
        /// </summary>
        public bool GetAnswer(int WaitMSec, out int RetCode, out int ContentLength, out string ContentType, out byte[] Content)
        {
            bool rc = false;
            RetCode = 444;
            ContentLength = -1;
            ContentType = string.Empty;
            Content = null;
            bool OutOfOrderData = false;

            if (WebSocket.WebSocketActive)
            {
                lock (syncReadObject)
                {
                    do
                    {
                        var frame = WebSocket.ReadBlock(WaitMSec) as IQWebSocketFrame;

                        if (frame != null)
                        {
                            // Only text and binary frames are parsed; other opcodes are passed
                            // over without changing the loop flag.
                            if ((frame.OpCode == (sbyte)0x2) || (frame.OpCode == (sbyte)0x1))
                            {
                                ProcessFrame(out RetCode, out ContentLength, out ContentType, out Content, ref rc, frame, out OutOfOrderData);

                                if (OutOfOrderData)
                                {
                                    var handler = OnOutOfOrderData;
                                    if (handler != null)
                                    {
                                        handler(this, new OutOfOrderEventArgs { Content = Content });
                                    }
                                }
                                else
                                {
                                    // A 401 reply drops the connection and clears the credential
                                    // and cookies, so later requests fail until Connect is called
                                    // again.
                                    if (RetCode == (int)System.Net.HttpStatusCode.Unauthorized)
                                    {
                                        Disconnect();
                                    }
                                }
                            }
                        }
                        else
                        {
                            // A read that returns no frame is treated as a lost connection: the
                            // loop ends and the socket is closed.
                            OutOfOrderData = false;

                            Disconnect();
                        }
                    } while (OutOfOrderData);
                }
            }
            return rc;
        }

        /// <summary>
        /// Builds the reply to a pushed POST as "HTTP/1.1 200 OK" with the same Authorization and
        /// Cookie lines a request would carry, ended by the blank line.
        /// </summary>
        private List<byte> BuildAckHeader(int Result)
        {
            StringBuilder sHeader = new StringBuilder();

            sHeader.AppendFormat("HTTP/1.1 {0} OK\r\n", Result);

            if (!string.IsNullOrEmpty(AuthStr))
            {
                sHeader.AppendFormat("Authorization:Basic {0}\r\n", AuthStr);
            }

            if (Cookies.Count > 0)
            {
                StringBuilder cookieheader = new StringBuilder();
                foreach (var item in Cookies)
                {
                    if (!string.IsNullOrEmpty(item.Key))
                    {
                        if (cookieheader.Length > 0)
                        {
                            cookieheader.Append(";");
                        }
                        // Cookies are joined with ";" and no space, e.g. "a=1;b=2"; entries with
                        // an empty name are skipped.
                        cookieheader.AppendFormat("{0}={1}", item.Key, item.Value);
                    }
                }
                sHeader.AppendFormat("Cookie: {0}\r\n", cookieheader.ToString());
            }

            sHeader.Append("\r\n");
            string sBuild = sHeader.ToString();

            return Encoding.ASCII.GetBytes(sBuild).ToList();
        }

        /// <summary>
        /// Public wrapper returning the header as ASCII bytes, used for the close data and for
        /// callers that send headers through SendWebSocketBinary.
        /// </summary>
        public List<byte> BuildReqHeader(ReqCmd Cmd, string URI, int ContentLength, string ContentType)
        {
            string sHeaderString = BuildReqHeaderString(Cmd, URI, ContentLength, ContentType);
            return StringToListByte(sHeaderString);
        }

        private List<byte> StringToListByte(string s)
        {
            return Encoding.ASCII.GetBytes(s).ToList();
        }

        /// <summary>
        /// Masks the credential to "***" up to the end of its line, so request headers can be
        /// logged; received headers are logged as they are.
        /// </summary>
        private static string HideAuthorization(string header)
        {
            if (string.IsNullOrEmpty(header))
            {
                return header;
            }
            return System.Text.RegularExpressions.Regex.Replace(header, @"Authorization:Basic [^\r\n]*", "Authorization:Basic ***");
        }

        /// <summary>
        /// The method name comes from ReqCmd.ToString(), so enum names are written verbatim into
        /// the request line. Content-Length and Content-Type are added only for a positive length,
        /// and the header always ends with a blank line.
        /// </summary>
        private string BuildReqHeaderString(ReqCmd Cmd, string URI, int ContentLength, string ContentType)
        {
            StringBuilder sHeader = new StringBuilder();

            sHeader.AppendFormat("{0} {1} HTTP/1.1\r\n", Cmd.ToString(), URI);
            // Host is taken from the socket's own hostname and port, so it matches whatever
            // Connect was given.
            sHeader.AppendFormat("Host:{0}:{1}\r\n", WebSocket.Hostname, WebSocket.Port);

            sHeader.Append("Accept:application/json\r\n");

            sHeader.Append("Connection:Keep-Alive\r\n");
            sHeader.Append("Pragma:no-cache\r\n");
            sHeader.Append("Cache-Control:no-cache\r\n");
            if (ContentLength > 0)
            {
                sHeader.AppendFormat("Content-Length:{0}\r\n", ContentLength);
                if (!string.IsNullOrEmpty(ContentType))
                {
                    sHeader.AppendFormat("Content-Type:{0}\r\n", ContentType);
                }
            }
            if (!string.IsNullOrEmpty(AuthStr))
            {
                sHeader.AppendFormat("Authorization:Basic {0}\r\n", AuthStr);
            }
            if (Cookies.Count > 0)
            {
                StringBuilder cookieheader = new StringBuilder();
                foreach (var item in Cookies)
                {
                    if (!string.IsNullOrEmpty(item.Key))
                    {
                        if (cookieheader.Length > 0)
                        {
                            cookieheader.Append(";");
                        }
                        cookieheader.AppendFormat("{0}={1}", item.Key, item.Value);
                    }
                }
                sHeader.AppendFormat("Cookie: {0}\r\n", cookieheader.ToString());
            }

            sHeader.Append("\r\n");

            return sHeader.ToString();
        }

        /// <summary>
        /// Returns true for any 2xx status. Otherwise it logs the body and, for an HTML 401, also
        /// logs the text of the second child node under html/body.
        /// </summary>
        public bool ExecSimple(ReqCmd reqCmd, string info, string URI, string JsonDataOut, out string ContentType, out byte[] Content, bool GetWaitForAnswer)
        {
            bool rc = false;
            int iRetCode = -1;
            Content = null;
            ContentType = null;

            iRetCode = ExecSimpleCmd(reqCmd, URI, JsonDataOut, out ContentType, out Content, GetWaitForAnswer);

            //Exception
            if ((URI.StartsWith("/ISOM/StorageMgmt/Files/100/config/")) && (iRetCode == 500))
            {
                System.Threading.Thread.Sleep(5000);

                iRetCode = 200;
            }

            // Integer division keeps the hundreds digit: 204 / 100 is 2, so any 2xx counts; the
            // initial 444 and -1 do not.
            if (iRetCode / 100 == 2)
            {
                rc = true;
            }
            else
            {
                if (Content != null)
                {
                    string sResult = Encoding.ASCII.GetString(Content);
                    Log(string.Format("Response: {0}", sResult));

                    if ((ContentType == "text/html") && (iRetCode == 401))
                    {
                        XmlDocument doc = new XmlDocument();
                        try
                        {
                            // Markup that is not well-formed XML throws here; doc is then null and
                            // nothing extra is logged.
                            doc.LoadXml(sResult);
                        }
                        catch (XmlException)
                        {
                            doc = null;
                        }
                        XmlNode node = (doc != null) ? doc.SelectSingleNode("html/body") : null;
                        if ((node != null) && (node.FirstChild != null) && (node.FirstChild.NextSibling != null))
                        {
                            string sText = node.FirstChild.NextSibling.Value;
                            Log(sText);
                        }
                    }
                }
            }
            return rc;
        }

        /// <summary>
        /// Returns the parsed status code, or 444 when the URI is empty, the socket is down, the
        /// send fails or no answer is waited for, so a call without waiting always makes ExecSimple
        /// report false.
        /// </summary>
        private int ExecSimpleCmd(ReqCmd reqCmd, string URI, string JsonDataOut, out string ContentType, out byte[] Content, bool WaitForAnswer)
        {
            int rc = 444;
            ContentType = string.Empty;
            Content = null;
            byte[] data = null;
            List<byte> datalist = null;

            if (!string.IsNullOrEmpty(JsonDataOut))
            {
                // The JSON is encoded as ASCII, so Content-Length counts one byte per character
                // and any non-ASCII character is sent as '?'.
                data = Encoding.ASCII.GetBytes(JsonDataOut);
                if (data != null)
                {
                    datalist = data.ToList();
                }
            }

            if ((!string.IsNullOrEmpty(URI)) && (WebSocket.WebSocketActive))
            {
                List<byte> request;

                if (datalist != null && (datalist.Count > 0))
                {
                    //Send Header with Content

                    string sHeader = BuildReqHeaderString(reqCmd, URI, datalist.Count, "application/json");

                    Log("-> " + HideAuthorization(sHeader));
                    Log("-> " + JsonDataOut);

                    request = StringToListByte(sHeader);

                    // The body goes straight after the header's blank line in the same frame,
                    // which is how ProcessFrame on the other side finds it.
                    request.AddRange(datalist);
                }
                else
                {
                    //Send request with request line only

                    string sHeader = BuildReqHeaderString(reqCmd, URI, 0, null);

                    Log("-> " + HideAuthorization(sHeader));

                    request = StringToListByte(sHeader);
                }

                // Send Close fram

                WebSocket.WebSocketCloseData = BuildReqHeader(ReqCmd.DELETE, IsomUriSession, 0, null);

                // Send request

                if (WebSocket.SendWebSocketBinary(request, false))
                {
                    LastOutOfOrderOrSentData = DateTime.Now;

                    //Wait for result

                    if (WaitForAnswer)
                    {
                        int ContentLength;

                        bool answered = GetAnswer(AnswerTimeout, out rc, out ContentLength, out ContentType, out Content);

                        if (answered)
                        {
                            if (rc / 100 == 2)
                            {
                                // After the first 2xx answer the Basic credential is dropped; the
                                // cookies collected from the reply then authenticate later
                                // requests.
                                AuthStr = string.Empty;

                                Log(reqCmd.ToString() + ": Ok");
                            }
                            else
                            {
                                Log(reqCmd.ToString() + ": Error");
                            }
                        }
                        else
                        {
                            Log(reqCmd.ToString() + ": *** No Answer ***");
                        }
                    }
                }
            }
            return rc;
        }

        /// <summary>
        /// Lets callers refresh the socket's close data with the current credential and cookies
        /// without sending a request.
        /// </summary>
        public void BuildCloseData()
        {
            WebSocket.WebSocketCloseData = BuildReqHeader(ReqCmd.DELETE, IsomUriSession, 0, null);
        }

        /// <summary>
        /// Sends caller-built bytes without waiting; pair it with a GetAnswer overload to read the
        /// reply.
        /// </summary>
        public bool SendWebSocketBinary(List<byte> header)
        {
            var rc = WebSocket.SendWebSocketBinary(header, false);
            if (rc)
            {
                LastOutOfOrderOrSentData = DateTime.Now;
            }
            return rc;
        }

        /// <summary>
        /// Waits the default timeout and logs the result, naming the status through HttpStatusCode;
        /// like ExecSimpleCmd, a 2xx answer clears the credential.
        /// </summary>
        public void GetAnswer(out int RetCode, out int ContentLength, out string ContentType, out byte[] Content)
        {
            if (GetAnswer(AnswerTimeout, out RetCode, out ContentLength, out ContentType, out Content))
            {
                Log(string.Format("Get: RetCode={0} / Length={1} / Type={2} / Content={3}", RetCode, ContentLength, ContentType, (Content != null) ? Encoding.ASCII.GetString(Content) : ""));

                if (RetCode / 100 == 2)
                {
                    AuthStr = string.Empty;

                    Log("Get: Ok");
                }
                else
                {
                    Log(string.Format("Get: Error {0}({1})", RetCode, (System.Net.HttpStatusCode)RetCode));
                }
            }
            else
            {
                Log("Get: *** No Answer ***");
            }
        }

        /// <summary>
        /// Reads without taking the read lock, so it can compete with GetAnswer or TestDataReceived
        /// for the same frames.
        /// </summary>
        public IQWebSocketFrame ReadBlock(int time)
        {
            return WebSocket.ReadBlock(time) as IQWebSocketFrame;
        }
        readonly object syncReadObject = new object();

        /// <summary>
        /// Polls for one frame with a 10 ms wait, for use between requests so pushed events are
        /// acknowledged and raised even when no reply is awaited.
        /// </summary>
        public void TestDataReceived()
        {
            lock (syncReadObject)
            {
                var block = WebSocket.ReadBlock(10) as IQWebSocketFrame;

                if (block != null)
                {
                    string s = string.Empty;
                    switch (block.OpCode)
                    {
                        case (sbyte)0x0:
                            s = "Continue Frame received";
                            break;
                        case (sbyte)0x1:
                            s = "Text Frame received ";
                            byte[] bytes = block.PayLoadData.ToArray();
                            // Text frames are only logged here, not parsed as HTTP as GetAnswer
                            // does.
                            s += Encoding.UTF8.GetString(bytes, 0, bytes.Length);
                            break;
                        case (sbyte)0x2:
                            s = "Binary Frame received";

                            int RetCode, ContentLength;
                            string ContentType;
                            byte[] Content;
                            bool answered = false;
                            bool OutOfOrderData;
                            if (ProcessFrame(out RetCode, out ContentLength, out ContentType, out Content, ref answered, block, out OutOfOrderData))
                            {
                                // A parsed binary frame is not logged again, since ProcessFrame
                                // already logged its header.
                                s = "";
                                if (OutOfOrderData)
                                {
                                    LastOutOfOrderOrSentData = DateTime.Now;


                                    var handler = OnOutOfOrderData;
                                    if (handler != null)
                                    {
                                        handler(this, new OutOfOrderEventArgs { Content = Content });
                                    }
                                }
                            }
                            break;
                    }

                    if (!string.IsNullOrEmpty(s))
                    {
                        Log(s);
                    }
                }
            }
        }
        #endregion
    }

    /// <summary>
    /// Member names are written verbatim as the HTTP method, so renaming one changes the request
    /// line sent.
    /// </summary>
    public enum ReqCmd
    {
        GET,
        POST,
        PUT,
        DELETE
    }
}
