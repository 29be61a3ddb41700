/*
 * Opens a TCP connection to an IPv4 host, optionally wrapped in TLS, sends an HTTP upgrade
 * request, and once the reply's status code is 101 it exchanges WebSocket frames over that
 * connection. A read loop runs through BeginRead and EndRead callbacks. Before the upgrade it
 * collects the raw HTTP reply as text; after the upgrade it passes the bytes to
 * IQWebSocketRxDataHandler and queues the frames that handler returns. Callers take queued items
 * with ReadBlock. The receive callback and callers share the queue, under its SyncRoot lock, and
 * the m_RxWait event. Connect must succeed before any send; Disconnect closes everything and
 * resets the state so the object can connect again.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Net;
using System.Net.Sockets;
using System.Net.Security;
using System.Security.Cryptography.X509Certificates;
using System.Security.Authentication;
using System.IO;
using System.Threading;
using System.Collections;
using System.IO.Compression;

namespace Honeywell.Bramelin.IQ.WebSocket
{
    internal class IQWebSocket
    {
        #region Private variables
        /// <summary>
        /// Limit on how long BasicConnect waits for the TCP connect to complete; it is multiplied
        /// by 1000 for WaitOne, so 10 means 10000 ms.
        /// </summary>
        private int m_TimeOutSecs = 10;
        private string m_HostName = String.Empty;
        private UInt16 m_Port = 443;

        /// <summary>
        /// Updated by WriteBlock after each successful write, using local time; writes made with
        /// DontSetLastSent true leave it unchanged.
        /// </summary>
        private DateTime _LastSent;
        public DateTime LastSent
        {
            get { return _LastSent; }
        }

        /// <summary>
        /// Set true by BasicConnect only after the work stream exists; set false by Disconnect, or
        /// by EndRead when the peer closes or a read fails.
        /// </summary>
        private bool m_Connected = false;
        /// <summary>
        /// Volatile because the receive callback clears these flags on a pool thread while callers
        /// read them.
        /// </summary>
        private volatile bool m_WebSocketActive = false;
        private volatile bool m_WebSocketCloseReceived = false;
        private volatile bool m_WebSocketCloseSent = false;
        /// <summary>
        /// Signalled by EndConnect whether the connect succeeded or failed, so BasicConnect wakes
        /// in either case and then checks Socket.Connected.
        /// </summary>
        private ManualResetEvent m_ConWait = new ManualResetEvent(false);
        /// <summary>
        /// An auto-reset event releases one waiter per Set, so ReadBlock sets it again when more
        /// items stay queued.
        /// </summary>
        private AutoResetEvent m_RxWait = new AutoResetEvent(false);

        private Socket m_Socket = null;
        private Stream m_WorkStream = null;

        private const int MaxBufSize = 65535;
        /// <summary>
        /// Every read fills this buffer from index 0; leftover frame bytes and partial header text
        /// are kept in RxDataFrame and m_LastStr, not here.
        /// </summary>
        private byte[] m_RxBuf = new byte[MaxBufSize];
        private int m_LastRxSize = 0;
        
        private AsyncCallback m_EndRead = null;
        /// <summary>
        /// Holds HTTP reply strings queued before the upgrade and IQWebSocketFrame objects queued
        /// after it; always accessed under SyncRoot.
        /// </summary>
        private Queue m_RxQueue = new Queue();
        /// <summary>
        /// Collects the text of an HTTP reply across several reads until the blank header line and
        /// the Content-Length body bytes have all arrived.
        /// </summary>
        private string m_LastStr = String.Empty;
        /// <summary>
        /// Keeps received bytes between reads, so a frame split over two reads is returned only
        /// when it is complete.
        /// </summary>
        private IQWebSocketRxDataHandler RxDataFrame = new IQWebSocketRxDataHandler();

        public const string ContentLengthStr = "Content-Length:";
        public const string HeaderLineEndStr = "\r\n";
        public const string HeaderEndStr = "\r\n\r\n";
        #endregion

        #region Constructor
        public IQWebSocket()
        {
        }
        #endregion

        #region Public HostName
        public string Hostname
        {
            get { return m_HostName; }
        }
        #endregion

        #region Public Port
        public UInt16 Port
        {
            get { return m_Port; }
        }
        #endregion

        #region Public TimeOutSecs
        public int TimeOutSecs
        {
            get { return m_TimeOutSecs; }
            set { this.m_TimeOutSecs = value; }
        }
        #endregion

        #region Public WebSocketActive
        public bool WebSocketActive
        {
            // IsConnected can call Disconnect as a side effect, so reading this property may close
            // a dead connection.
            get { return m_WebSocketActive && IsConnected(); }
        }
        #endregion

        #region Public WebSocketCloseData
        public List<byte> WebSocketCloseData
        { get; set; }
        #endregion

        #region Public IsConnected()
        /// <summary>
        /// Checks the connection with a zero-byte send. If that fails, or the stream or socket is
        /// gone, it calls Disconnect, but only when the object still believed it was connected.
        /// </summary>
        public bool IsConnected()
        {
            bool isok = false;

            if (m_Connected)
            {
                if ((m_WorkStream != null) && (m_Socket != null) && (m_Socket.Connected))
                {
                    try
                    {
                        // The socket stays blocking: a read of the receive thread that starts while it is non-blocking fails (would block) and ends the connection.
                        byte[] tmp = new byte[1];
                        // A zero-length send puts no payload on the wire but throws if the
                        // connection has been reset.
                        m_Socket.Send(tmp, 0, 0);
                        isok = true;
                    }
                    catch (Exception)
                    {
                        // A failed send (reset or closed connection) leaves isok false.
                    }
                }

                if (!isok)
                {
                    Disconnect();
                }
            }
            return isok;
        }

        #endregion

        #region Public Disconnect()

        /// <summary>
        /// Attempts the WebSocket close handshake first, then closes the stream and the socket.
        /// Null checks let it run on an object that is already disconnected, which BasicConnect
        /// depends on before each attempt.
        /// </summary>
        public void Disconnect()
        {
            if (m_WebSocketActive)
            {
                if (m_Connected)
                {
                    if (!m_WebSocketCloseSent)
                    {
                        SendWebSocketClose();
                    }
                    // Waits up to 10 × 200 ms = 2 s for EndRead to see the peer's close frame,
                    // then continues regardless.
                    for (int i = 0; (i < 10) && (!m_WebSocketCloseReceived); i++)
                    {
                        Thread.Sleep(200);
                    }
                }
                m_WebSocketActive = false;
            }
            // Cleared here so the next connection starts without a stale close state, which would
            // make WriteFrame refuse every frame.
            m_WebSocketCloseReceived = false;
            m_WebSocketCloseSent = false;

            m_Connected = false;

            if (m_WorkStream != null)
            {
                try
                {
                    m_WorkStream.Close();
                }
                catch { }
                m_WorkStream = null;
                // With m_EndRead null, BeginRead starts no new read, which ends the receive loop
                // for this connection.
                m_EndRead = null;
            }

            if (m_Socket != null)
            {
                try
                {
                    if (m_Socket.Connected)
                        m_Socket.Shutdown(SocketShutdown.Both);
                    m_Socket.Close();
                }
                catch { }
                m_Socket = null;
            }

            m_LastRxSize = 0;
            m_ConWait.Reset();
            // Wakes any ReadBlock that is waiting, so it returns at once with whatever is still
            // queued, or null.
            m_RxWait.Set();

        }
        #endregion

        #region Private Methodes: Connection stuff
        /// <summary>
        /// Connect errors are swallowed here; BasicConnect detects failure through
        /// m_Socket.Connected. The finally block always releases the waiter.
        /// </summary>
        private void EndConnect(IAsyncResult ar)
        {
            try
            {
                Socket s = ar.AsyncState as Socket;
                if (s != null)
                {
                    s.EndConnect(ar);
                }
            }
            catch (Exception)
            {
            }
            finally
            {
                m_ConWait.Set();
            }
        }
        #endregion

        #region Private BasicConnect
        /// <summary>
        /// Makes up to three attempts, pausing 2 s before the second and third. An attempt fails
        /// and is retried when the socket does not connect, or when the TLS or plain stream setup
        /// fails. A timeout sets Count to 3, so no further attempt is made. Example: a TLS failure
        /// on attempt 1 leaves Count at 1, so the loop disconnects, sleeps 2 s and tries again.
        /// </summary>
        private bool BasicConnect(IPAddress IP, UInt16 Port, bool SSL)
        {
            int Count = 0;
            do
            {
                // Discards any socket and stream left from the previous attempt or connection.
                Disconnect();
                Count++;
                if (Count > 1)
                {
                    Thread.Sleep(2000);
                }

                IPEndPoint RemEp = new IPEndPoint(IP, (int)Port);
                // Always IPv4, which matches RawConnect choosing only InterNetwork addresses.
                m_Socket = new Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp);
                if (m_Socket != null)
                {
                    m_Socket.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, true);
                    m_Socket.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.OutOfBandInline, true);
                    m_Socket.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.KeepAlive, 5);
                    m_Socket.SetSocketOption(SocketOptionLevel.Tcp, SocketOptionName.Debug, true);

                    m_ConWait.Reset();
                    m_Socket.BeginConnect(RemEp, EndConnect, m_Socket);

                    if (m_ConWait.WaitOne(m_TimeOutSecs * 1000, false))
                    {
                        if (m_Socket.Connected)
                        {
                            bool Ok = false;
                            if (SSL)
                            {
                                Ok = StartSSL();
                            }
                            else
                            {
                                Ok = Start();
                            }

                            if (Ok)
                            {
                                // m_Connected and m_EndRead must both be set before BeginRead,
                                // because BeginRead starts nothing unless both are present.
                                m_Connected = true;

                                // Reset before the first read so a signal left over from
                                // Disconnect does not wake the ReadBlock in RawConnect before the
                                // reply arrives.
                                m_RxWait.Reset();
                                m_EndRead = this.EndRead;
                                BeginRead(0, MaxBufSize);
                            }
                        }
                    }
                    else
                    {
                        Count = 3;
                    }
                }
            } while (!m_Connected && (Count < 3));

            if (!m_Connected)
            {
                Disconnect();
            }
            return m_Connected;

        }
        #endregion

        #region Private Start()
        /// <summary>
        /// Uses the socket unencrypted. With ownsSocket false, closing the stream leaves the socket
        /// open; Disconnect closes the socket on its own.
        /// </summary>
        private bool Start()
        {
            bool retcode = true;

            m_WorkStream = new NetworkStream(m_Socket, false);

            return retcode;
        }
        #endregion

        #region Public RawConnect()
        /// <summary>
        /// Resolves the host, connects, sends the upgrade request and waits up to 2 s for the
        /// reply. The result is true only if m_WebSocketActive was set, meaning the reply's status
        /// was 101. The reply reaches the queue through EndRead's text path, because the read loop
        /// starts before m_WebSocketActive is set.
        /// </summary>
        public bool RawConnect(string HostName, UInt16 port, string SubProtocol, bool SSL)
        {
            bool isok = false;
            m_HostName = HostName;
            m_Port = port;
            WebSocketCloseData = null;

            // Cleared so that an item left from an earlier connection is not taken as the upgrade
            // reply.
            m_RxQueue.Clear();

            //DNS lookup or IP?
            IPAddress TargetIP = null;
            // A name that is not an IP literal is resolved, and the first IPv4 address is used. If
            // there is none, no connection is attempted and the method returns false.
            if (!IPAddress.TryParse(HostName, out TargetIP))
            {
                TargetIP = null;
                IPAddress[] HostIPs = Dns.GetHostEntry(HostName).AddressList;
                foreach (IPAddress IP in HostIPs)
                {
                    if (IP.AddressFamily == AddressFamily.InterNetwork)
                    {
                        TargetIP = IP;
                        break;
                    }
                }
            }

            if ((TargetIP != null) && BasicConnect(TargetIP, Port, SSL))
            {
                // Produces the request line "GET / HTTP/1.1", a Host header with the port, and the
                // requested subprotocol; the blank line at the end closes the header.
                string Str = String.Format("{0} {1} {2}\r\n" +
                                           "Host: {3}:{4}\r\n" +
                                           "Pragma: no-cache\r\n" +
                                           "Cache-Control: no-cache\r\n" +
                                           "Upgrade: websocket\r\n" +
                                           "Connection: Upgrade\r\n" +
                                           "Sec-WebSocket-Key: dGhlIHNhbXBsZSBub25jZQ==\r\n" +
                                           "Sec-WebSocket-Version: 13\r\n" +
                                           "Sec-WebSocket-Protocol: {5}\r\n\r\n",
                                           "GET",
                                           "/",
                                           "HTTP/1.1",
                                           m_HostName, m_Port,
                                           SubProtocol);

                byte[] BufConn = System.Text.Encoding.ASCII.GetBytes(Str);

                if (WriteBlock(BufConn))
                {
                    string Temp;
                    // Returns null when no complete reply arrives within 2 s, and Temp is then
                    // null, so the upgrade fails.
                    object Answer = ReadBlock(2000);
                    if (Answer is byte[])
                        Temp = DecodeBlock(Answer);
                    else
                        Temp = (string)Answer;
                    if (!String.IsNullOrEmpty(Temp))
                    {
                        string[] Lines = Temp.Split(new string[] { HeaderLineEndStr }, StringSplitOptions.None);
                        if (Lines.Length > 0)
                        {
                            // Example: "HTTP/1.1 101 Switching Protocols" splits into four tokens;
                            // the second token is "101", so the upgrade is accepted.
                            string[] FirstLinePara = Lines[0].Split(new string[] { " " }, StringSplitOptions.RemoveEmptyEntries);
                            if ((FirstLinePara.Length > 2) &&
                                (FirstLinePara[0].StartsWith("HTTP/")) &&
                                (FirstLinePara[1] == "101"))
                            {
                                m_WebSocketActive = true;
                                isok = true;
                            }
                        }
                    }
                }
                isok = true;
            }

            // The result depends only on m_WebSocketActive. Any path that did not see 101
            // disconnects and returns false.
            if (!m_WebSocketActive)
            {
                isok = false;
                Disconnect();
            }
            return isok;

        }

        #endregion

        #region Public Connect()
        /// <summary>
        /// Any exception from RawConnect, such as a failed DNS lookup in GetHostEntry, becomes a
        /// false result.
        /// </summary>
        public bool Connect(string HostName, UInt16 port, string SubProtocol, bool SSL)
        {
            bool isok = false;
            try
            {
                isok = RawConnect(HostName, port, SubProtocol, SSL);
            }
            catch
            { }
            return isok;
        }

        #endregion

        #region Private Compression & Decompression & ...

        /// <summary>
        /// Decompresses a gzip byte array and returns the result as ASCII text. The loop body runs
        /// once, ending with either a break or the NotSupportedException handler, which returns an
        /// empty string. Other exceptions pass to the caller.
        /// </summary>
        static public string DecodeBlock(object Answer)
        {
            MemoryStream outStream = new MemoryStream();
            ArraySegment<byte> UncompressedData = new ArraySegment<byte>((byte[])Answer);
            int BufferSize = 0x1000;
            byte[] Buffer = new byte[BufferSize];

            while (true)
            {
                try
                {
                    using (MemoryStream tempStream = new MemoryStream(UncompressedData.Array, UncompressedData.Offset, UncompressedData.Count))
                    {
                        using (GZipStream decompressionStream = new GZipStream(tempStream, CompressionMode.Decompress))
                        {
                            int TotalLength = 0;
                            while (true)
                            {
                                int Length = decompressionStream.Read(Buffer, 0, BufferSize);
                                if (Length == 0)
                                    break;
                                outStream.Write(Buffer, 0, Length);
                                TotalLength += Length;
                            }
                            ArraySegment<byte> cpBuf = new ArraySegment<byte>(outStream.ToArray(), 0, TotalLength);
                            outStream.Close();
                            break;
                        }
                    }
                }
                catch (NotSupportedException)
                {
                    outStream = new MemoryStream(UncompressedData.Count);
                    break;
                }
            }

            return System.Text.Encoding.ASCII.GetString(outStream.ToArray());
        }

        #endregion

        #region Private Methodes: Security / SSL etc.
        /// <summary>
        /// The server certificate is accepted only when validation reported no errors at all.
        /// </summary>
        private bool CheckCert(object Sender, X509Certificate Cert, X509Chain Chain, SslPolicyErrors CertErrs)
        {
            return CertErrs == SslPolicyErrors.None;
        }
        #endregion

        #region Private StartSSL()
        /// <summary>
        /// m_WorkStream is assigned only after a successful handshake. On failure it stays null and
        /// false is returned, so BasicConnect tries again.
        /// </summary>
        private bool StartSSL()
        {
            bool retcode = false;

            var TmpStr = new NetworkStream(m_Socket, false);

            SslStream SSLStream = new SslStream(TmpStr, false, new RemoteCertificateValidationCallback(CheckCert), null);

            try
            {
                // The server certificate is checked against m_HostName. No client certificates are
                // sent, and the final false turns off the revocation check.
                SSLStream.AuthenticateAsClient(
                        m_HostName,
                        null,
                        SslProtocols.Tls12 | SslProtocols.Default,
                        false);

                retcode = true;
                m_WorkStream = SSLStream;
            }
            catch (Exception)
            {
            }
            return retcode;
        }
        #endregion

        #region Read/Write
        /// <summary>
        /// Does nothing after Disconnect or before connecting, which is how the read loop stops.
        /// </summary>
        private void BeginRead(int Offset, int Size)
        {
            if ((m_WorkStream != null) && (m_Connected) && (m_EndRead != null))
            {
                m_WorkStream.BeginRead(m_RxBuf, Offset, Size, m_EndRead, m_WorkStream);
            }
        }

        /// <summary>
        /// Each call completes one read and starts the next one, so at most one read is
        /// outstanding. A zero-byte result or an exception marks the connection dead and starts no
        /// new read.
        /// </summary>
        private void EndRead(IAsyncResult ar)
        {
            // A read still pending on the stream of an earlier connection ends here too: only the current stream's counts,
            // and a connection made while this callback runs is not ended by it.
            if ((m_WorkStream != null) && (m_Connected) && (ar.AsyncState == m_WorkStream))
            {
                try
                {
                    int Result = ((Stream)ar.AsyncState).EndRead(ar);

                    if (Result > 0)
                    {
                        if (m_WebSocketActive)
                        {
                            if (!m_WebSocketCloseReceived)
                            {
                                // Every complete frame in the buffer is taken in this loop; a
                                // partial frame at the end stays in RxDataFrame until more bytes
                                // arrive.
                                RxDataFrame.AddRxData(m_RxBuf, Result);
                                IQWebSocketFrame WSFrame;
                                while ((WSFrame = RxDataFrame.GetWebSocketFrame()) != null)
                                {
                                    switch (WSFrame.OpCode)
                                    {
                                        // Data frames and continuation fragments are queued one by
                                        // one, with no reassembly.
                                        case 0: // Continued payload
                                        case 1: // Text Payload
                                        case 2: // Binary Payload
                                            lock (m_RxQueue.SyncRoot)
                                            {
                                                m_RxQueue.Enqueue(WSFrame);
                                                m_RxWait.Set();
                                            }
                                            break;

                                        case 0x8: //Close Frame
                                            // This flag ends Disconnect's wait, and it makes later
                                            // reads skip frame parsing.
                                            m_WebSocketCloseReceived = true;
                                            lock (m_RxQueue.SyncRoot)
                                            {
                                                m_RxQueue.Enqueue(WSFrame);
                                                m_RxWait.Set();
                                            }
                                            break;

                                        case 0x9: //Ping
                                            // Pings are answered from this callback thread and are
                                            // not queued.
                                            SendWebSocketPong();
                                            break;

                                        case 0xA: //Pong
                                            lock (m_RxQueue.SyncRoot)
                                            {
                                                m_RxQueue.Enqueue(WSFrame);
                                                m_RxWait.Set();
                                            }
                                            break;

                                        default:
                                            // An unknown opcode makes this side send a close
                                            // frame.
                                            SendWebSocketClose();
                                            break;

                                    }
                                }
                            }
                            // Always 0 here, because RxDataFrame keeps any bytes left over; the
                            // next read fills m_RxBuf from the start.
                            m_LastRxSize = 0;
                            BeginRead(m_LastRxSize, MaxBufSize - m_LastRxSize);
                        }
                        else
                        {
                            // Before the upgrade, bytes are treated as ASCII text. Each byte
                            // becomes one character, so character counts below equal byte counts.
                            m_LastStr += System.Text.Encoding.ASCII.GetString(m_RxBuf, 0, Result);
                            int PosHeadEnd = m_LastStr.IndexOf(HeaderEndStr);
                            if (PosHeadEnd != -1)
                            {
                                Int64 NumBytesExpected = 0;
                                string[] Lines = m_LastStr.Split(new string[] { HeaderLineEndStr }, StringSplitOptions.None);
                                foreach (string Line in Lines)
                                {
                                    // The header ends at the first empty line, so a Content-Length
                                    // in the body is not found.
                                    if (Line == String.Empty)
                                        break;
                                    if (Line.StartsWith(ContentLengthStr))
                                    {
                                        // A value that does not parse leaves 0, and the reply is
                                        // then queued as soon as its header is complete.
                                        Int64.TryParse(Line.Substring(ContentLengthStr.Length), out NumBytesExpected);
                                        break;
                                    }
                                }
                                if (NumBytesExpected > 0)
                                {
                                    //Data after header?
                                    int PosData = PosHeadEnd + HeaderEndStr.Length;
                                    // Example: header end at index 100 gives PosData 104; with 114
                                    // characters, 10 body bytes are in. If Content-Length is 25,
                                    // 15 bytes remain and nothing is queued yet.
                                    Int64 NumDataReceived = (m_LastStr.Length - PosData);

                                    if (NumDataReceived <= NumBytesExpected)
                                    {
                                        NumBytesExpected -= NumDataReceived;
                                    }
                                    else
                                    {
                                        NumBytesExpected = 0;
                                    }
                                }

                                if (NumBytesExpected == 0)
                                {
                                    lock (m_RxQueue.SyncRoot)
                                    {
                                        // The whole text, header and body, is queued as one
                                        // string, and m_LastStr is cleared for the next reply.
                                        m_RxQueue.Enqueue(m_LastStr);
                                        m_RxWait.Set();
                                    }

                                    m_LastStr = String.Empty;
                                    m_LastRxSize = 0;
                                }
                            }


                            BeginRead(m_LastRxSize, MaxBufSize - m_LastRxSize);
                        }
                    }
                    else if (ar.AsyncState == m_WorkStream)
                    {
                        m_Connected = false;
                        m_WebSocketActive = false;
                    }
                }
                catch (Exception)
                {
                    if (ar.AsyncState == m_WorkStream)
                    {
                        m_Connected = false;
                        m_WebSocketActive = false;
                    }
                }
            }
        }

        /// <summary>
        /// Returns a queued string or IQWebSocketFrame, or null when nothing arrives in WaitMSecs.
        /// When not connected it does not wait and returns only items already signalled.
        /// </summary>
        public object ReadBlock(int WaitMSecs)
        {
            object RetValue = null;

            if (!m_Connected)
                WaitMSecs = 0;

            if (m_RxWait.WaitOne(WaitMSecs, false))
            {
                lock (m_RxQueue.SyncRoot)
                {
                    if (m_RxQueue.Count > 0)
                    {
                        RetValue = m_RxQueue.Dequeue();
                        if (m_RxQueue.Count > 0)
                        {
                            // The auto-reset event signals once however many items were queued, so
                            // it is set again to let the next call take the next item.
                            m_RxWait.Set();
                        }
                    }
                }
            }

            return RetValue;
        }

        /// <summary>
        /// Writes synchronously on the caller's thread. A failed write disconnects and returns
        /// false; false is also returned, with nothing written, when not connected.
        /// </summary>
        private bool WriteBlock(byte[] bData, bool DontSetLastSent = false)
        {
            bool retcode = false;
            if ((m_WorkStream != null) && m_Connected)
            {
                try
                {
                    m_WorkStream.Write(bData, 0, bData.Length);
                    if (!DontSetLastSent)
                    {
                        _LastSent = DateTime.Now;
                    }
                    retcode = true;
                }
                catch (Exception)
                {
                    Disconnect();
                }
            }
            return retcode;
        }

        /// <summary>
        /// Refuses every frame once a close has been sent, or when the WebSocket is inactive. The
        /// flag is set before the write, so even a failed close write blocks further frames.
        /// </summary>
        public bool WriteFrame(IQWebSocketFrame Frame, bool DontSetLastSent = false)
        {
            bool retcode = false;
            if ((Frame != null) && (m_WebSocketActive) && (!m_WebSocketCloseSent))
            {
                if (Frame.OpCode == 0x8)
                {
                    m_WebSocketCloseSent = true;
                }
                retcode = WriteBlock(Frame.CreateTxPacket(), DontSetLastSent);
            }
            return retcode;
        }

        private bool SendWebSocketClose()
        {
            // Returns false early only when the socket is both inactive and closing; every other
            // case is left to WriteFrame's own checks.
            if (!m_WebSocketActive && m_WebSocketCloseSent)
                return false;

            IQWebSocketFrame Frame = new IQWebSocketFrame();
            Frame.FIN = true;
            Frame.OpCode = 0x8; // close
            bool retcode = WriteFrame(Frame, false);
            return retcode;
        }

        private bool SendWebSocketPong()
        {
            if (!m_WebSocketActive && m_WebSocketCloseSent)
                return false;

            IQWebSocketFrame Frame = new IQWebSocketFrame();
            Frame.FIN = true;
            Frame.OpCode = 0xA; // Pong
            bool retcode = WriteFrame(Frame, false);
            return retcode;
        }

        public bool SendWebSocketPing()
        {
            if (!m_WebSocketActive && m_WebSocketCloseSent)
                return false;

            IQWebSocketFrame Frame = new IQWebSocketFrame();
            Frame.FIN = true;
            Frame.OpCode = 0x9; // Ping
            bool retcode = WriteFrame(Frame, false);
            return retcode;
        }

        public bool SendWebSocketText(string Text)
        {
            if (!m_WebSocketActive && m_WebSocketCloseSent)
                return false;

            IQWebSocketFrame Frame = new IQWebSocketFrame();
            Frame.FIN = true;
            Frame.OpCode = 0x1; // text
            // Text is sent as UTF-8 bytes.
            byte[] arr = System.Text.Encoding.UTF8.GetBytes(Text);
            Frame.PayLoadData = arr.ToList<byte>();

            bool retcode = WriteFrame(Frame, false);
            return retcode;
        }

        public bool SendWebSocketBinary(List<byte> Data, bool DontSetLastSent = false)
        {
            if (!m_WebSocketActive && m_WebSocketCloseSent)
                return false;

            IQWebSocketFrame Frame = new IQWebSocketFrame();
            Frame.FIN = true;
            Frame.OpCode = 0x2; // binary
            // The caller's list becomes the payload, and its count becomes the payload length.
            Frame.PayLoadData = Data;

            bool retcode = WriteFrame(Frame, DontSetLastSent);
            return retcode;
        }

        #endregion
    }
}
