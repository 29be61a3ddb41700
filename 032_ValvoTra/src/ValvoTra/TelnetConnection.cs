/*
 * Opens a TCP connection to a telnet server and exchanges plain text with it while answering the
 * server's option negotiation. Read drains the bytes available through ParseTelnet, which turns
 * data bytes into characters and replies on the same stream to IAC option requests, then sleeps
 * TimeOutMs and repeats while more data has arrived. WriteLine sends ASCII text ending in CR LF.
 * Login chains these: read the banner, send the user name, require a prompt ending in a colon,
 * send the password and collect the reply. Close releases the stream and client, after which Read
 * returns null and writes are ignored.
 */
using System;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace ValvoTra
{
    class TelnetConnection
    {
        TcpClient _tcpClient;
        NetworkStream _tcpStream ;
        /// <summary>
        /// Pause in milliseconds after each parse pass in Read; it sets both the minimum time a
        /// read takes and how long the server must stay silent before the read ends.
        /// </summary>
        private int TimeOutMs;

        public TelnetConnection(string server, int port)
        {
            TimeOutMs = 1000;
            // Connects synchronously in the constructor, so an unreachable host makes construction
            // throw rather than producing an unconnected instance.
            _tcpClient = new TcpClient(server, port);
            _tcpStream = _tcpClient.GetStream();

        }


        /// <summary>
        /// Connection status
        /// </summary>
        public bool IsConnected
        {
            get
            {
                // Null after Close, so a closed connection reports false; otherwise this is the
                // socket's state as of its last I/O, not a live check.
                if (_tcpClient != null) 
                    return _tcpClient.Connected;
                else 
                    return false;
            }
        }

        /// <summary>
        /// Login procedure for the telnet connection.
        /// If you receive a password failure, reopen the telnet connection and try again.
        /// LanneTec does not need a password.
        /// </summary>
        /// <param name="Username"></param>
        /// <param name="Password"></param>
        /// <param name="LoginTimeOutMs"></param>
        /// <returns></returns>
        public string Login(string Username, string Password, int LoginTimeOutMs)
        {
            // The login reads use LoginTimeOutMs as their quiet period; the previous value is
            // saved so it can be put back at the end.
            int oldTimeOutMs = TimeOutMs;
            TimeOutMs = LoginTimeOutMs;
            string s = Read();

            WriteLine(Username);
            // If both reads return null because the socket is closed, concatenation still yields
            // an empty string, so the check below throws instead of failing on null.
            s += Read();

            // Only the trailing text is checked: after trimming trailing whitespace the
            // accumulated output must end in a colon, as a password prompt would.
            if (!(s.TrimEnd().EndsWith(":")))
            {
                // This throw skips the restore below, so TimeOutMs stays at LoginTimeOutMs after a
                // failed login.
                throw new Exception("Failed to connect : no password prompt");
            }
            WriteLine(Password);


            // Whatever the server prints after the password is returned for the caller to judge;
            // no success check is made here.
            s += Read();

            TimeOutMs = oldTimeOutMs;

            return s;
        }

         /// <summary>
        /// Write a line to the server (an end of line character will be added)
        /// </summary>
        /// <param name="cmd">Line to write</param>
        public void WriteLine(String cmd)
        {
            // CR LF is the telnet line ending; Write adds no line ending of its own.
            Write(cmd + "\r\n");
        }

        /// <summary>
        /// Write to the server
        /// </summary>
        /// <param name="cmd">String to write</param>
        private void Write(String cmd)
        {
            // When the client is closed or disconnected the text is dropped silently, with no
            // error.
            if (_tcpClient != null && _tcpClient.Connected && _tcpStream != null)
            {
                // ASCII encoding turns any character above 127 into a question mark before the
                // bytes are written.
                Byte[] bytes = System.Text.Encoding.ASCII.GetBytes(cmd.Replace("\0xFF", "\0xFF\0xFF"));
                _tcpStream.Write(bytes, 0, bytes.Length);
                bytes = null;
            }
        }

        /// <summary>
        /// Read from the telnet server
        /// </summary>
        /// <returns>Server response</returns>
        public String Read()
        {
            // Returns null, not an empty string, when there is no connected client.
            if (_tcpClient != null && _tcpClient.Connected)
            {
                StringBuilder sb = new StringBuilder();
                // Each pass drains the bytes available now and then sleeps; the loop ends only
                // after a full sleep during which nothing new arrived. With the default 1000 ms, a
                // reply arriving in two bursts 500 ms apart is collected in one call that lasts at
                // least 2 s.
                do
                {                   
                    ParseTelnet(sb);                    
                    System.Threading.Thread.Sleep(TimeOutMs);
                }
                while (_tcpClient.Available > 0);

                return sb.ToString();
            }
            else
                return null;
        }

        /// <summary>
        /// Read a string and respond to any telnet commands
        /// </summary>
        /// <param name="sb">String to parse</param>
        private void ParseTelnet(StringBuilder sb)
        {
            // Only bytes already buffered are consumed, so an empty buffer returns at once; the
            // extra ReadByte calls for a command's second and third bytes block until those bytes
            // arrive.
            while (_tcpClient.Available > 0)
            {
                int input = _tcpStream.ReadByte();
                int ch = input;
                // -1 means the stream has ended; the byte is skipped.
                if (ch != -1)
                {
                    // 255 is the telnet IAC byte that starts a command rather than data.
                    if (ch == 255)
                    {
                        // Read the next input character.
                        input = _tcpStream.ReadByte();
                        int ch2 = input;
                        if (ch2 == -1)
                        {
                            // End of stream right after IAC leaves the drain loop.
                            break;
                        }
                        // Check what the next character is.
                        switch (ch2)
                        {
                            // WILL, WONT, DO and DONT each carry a one-byte option code that is
                            // read next and answered.
                            case 251:
                            case 252:
                            case 253:
                            case 254:
                                {
                                    // If we are performing Telnet options, send the response.
                                    int input2 = _tcpStream.ReadByte();
                                    if (input2 == -1)
                                    {
                                        return;
                                    }
                                    // Every reply begins with IAC, then a verb, then the same
                                    // option code.
                                    _tcpStream.WriteByte(255);
                                    // Option 3 is accepted: DO 3 gets WILL 3, and WILL, WONT or
                                    // DONT 3 gets DO 3.
                                    if (input2 == 3)
                                    {
                                        if (ch2 == 253)
                                        {
                                            _tcpStream.WriteByte(251);
                                        }
                                        else
                                        {
                                            _tcpStream.WriteByte(253);
                                        }
                                    }
                                    else if (ch2 == 253)
                                    {
                                        // Every other option is refused: DO x gets WONT x, and
                                        // WILL, WONT or DONT x gets DONT x; for example 255 253 24
                                        // is answered with 255 252 24.
                                        _tcpStream.WriteByte(252);
                                    }
                                    else
                                    {
                                        _tcpStream.WriteByte(254);
                                    }
                                    _tcpStream.WriteByte(Convert.ToByte(input2));
                                    break;
                                }
                            // IAC IAC is an escaped data byte 255, appended as the character with
                            // code 255; any other second byte after IAC is dropped and parsing
                            // continues with the next byte.
                            case 255:
                                {
                                    if (ch2 == 255)
                                    {
                                        sb.Append(Convert.ToChar(ch2));
                                    }
                                    break;
                                }
                        }
                    }
                    else
                    {
                        // Each data byte becomes the char with the same code, so bytes above 127
                        // map to Latin-1 characters.
                        sb.Append(Convert.ToChar(input));
                    }
                }
            }
        }

        /// <summary>
        /// Close the telnet connection
        /// </summary>
        public void Close()
        {
            // Nulling both fields makes later IsConnected, Read and Write calls see a closed
            // connection; calling Close again does nothing more.
            try
            {
                if (_tcpStream != null)
                {
                    _tcpStream.Close();
                    _tcpStream.Dispose();
                    _tcpStream = null;
                }

                if (_tcpClient != null)
                {
                    _tcpClient.Close();
                    _tcpClient = null;
                }
            }
            catch (Exception ex)
            {
                // Errors while closing are logged, not rethrown, so Close does not throw to its
                // caller.
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
        }

    }
}
