/*
 * Resolves a dotted IPv4 string to a host name through native Winsock and kernel32 calls. The
 * constructor starts Winsock and records whether that worked in Initialized. GetHostNameFromIP
 * then parses the address with inet_addr, looks it up with gethostbyaddr, and copies the name out
 * of the returned native host record. Every failure path returns an English message string instead
 * of throwing, so callers receive text in all cases.
 */
using System;
using System.Runtime.InteropServices;
using System.Text;

namespace ValvoTra
{
    public class HNResolver
    {
        private const long WSADescription_Len = 256;
        private const int IP_SUCCESS = 0;
        private const long SOCKET_ERROR = -1;
        private const long AF_INET = 2;
        /// <summary>
        /// Set only by the constructor; when false, GetHostNameFromIP makes no native calls and
        /// returns the initialization message.
        /// </summary>
        private bool Initialized = false;

        /// <summary>
        /// Managed mirror of the native host record filled by gethostbyaddr; only h_name is read
        /// after marshaling.
        /// </summary>
        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Ansi)]
        public class HOSTENT
        {
            public IntPtr h_name = IntPtr.Zero;
            private long h_aliases = 0;
            private Int32 h_addrtype = 0;
            private Int32 h_length = 0;
            private long h_addr_list = 0;
        }

        /// <summary>
        /// Receives Winsock details from WSAStartup; the constructor does not read them afterwards.
        /// </summary>
        public struct WSADATA
        {
            public Int16 wVersion;
            public Int16 wHighVersion;
            [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 256 + 1)] // WSADESCRIPTION_LEN+1
            public string szDescription;
            [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 257)]
            public string szSystemStatus;
            public Int32 iMaxSockets;
            public Int32 iMaxUdpDg;
            public IntPtr lpVenderInfo;
        }

        [DllImport("wsock32", EntryPoint = "WSAStartup", CharSet = CharSet.Ansi, SetLastError = true, ExactSpelling = true)]
        private static extern Int32 WSAStartup(Int16 VersionReq, ref WSADATA WSADataReturn);

        [DllImport("wsock32", EntryPoint = "WSACleanup", CharSet = CharSet.Ansi, SetLastError = true, ExactSpelling = true)]
        private static extern long WSACleanup();

        [DllImport("wsock32", EntryPoint = "inet_addr", CharSet = CharSet.Ansi, SetLastError = true, ExactSpelling = true)]
        private static extern long inet_addr([MarshalAs(UnmanagedType.VBByRefStr)] ref string s);

        [DllImport("wsock32", EntryPoint = "gethostbyaddr", CharSet = CharSet.Ansi, SetLastError = true, ExactSpelling = true)]
        private static extern IntPtr gethostbyaddr(ref long haddr, Int32 hnlen, Int32 addrtype);

        [DllImport("kernel32", EntryPoint = "lstrlenA", CharSet = CharSet.Ansi, SetLastError = true, ExactSpelling = true)]
        private static extern Int32 lstrlen(IntPtr lpString);

        public HNResolver()
        {
            WSADATA wsadPlaceholder = new WSADATA();

            // 0x201 requests Winsock 1.2, with the major version in the low byte and the minor in
            // the high byte; a nonzero result means startup failed.
            if (WSAStartup(0x201, ref wsadPlaceholder) != 0)
            {
                System.Console.WriteLine("Wsa Startup failed");
                Initialized = false;
            }
            else
            {
                Initialized = true;
            }
        }

        private void SocketsCleanup()
        {
            if (WSACleanup() != 0)
            {
                Microsoft.VisualBasic.Interaction.MsgBox("Windows Sockets error occurred in Cleanup.", Microsoft.VisualBasic.MsgBoxStyle.Exclamation, null);
            }
        }

        public string GetHostNameFromIP(string sAddress)
        {
            HOSTENT hsStruct = new HOSTENT();

            if (Initialized)
            {
                // The parsed address is compared to SOCKET_ERROR to reject text that inet_addr
                // cannot parse.
                long nAddr = inet_addr(ref sAddress);
                if (nAddr != SOCKET_ERROR)
                {
                    // Looks up the 4-byte IPv4 address in the AF_INET family; a zero pointer means
                    // no host record was found.
                    IntPtr hsLocation = gethostbyaddr(ref nAddr, 4, (int)AF_INET);
                    if (hsLocation != IntPtr.Zero)
                    {
                        // Copies the native record into hsStruct so that h_name holds the pointer
                        // to the ANSI host name.
                        Marshal.PtrToStructure(hsLocation, hsStruct);
                        // The name is measured with lstrlenA, and exactly that many bytes are
                        // copied and decoded with the system ANSI code page. For "host", nLen is 4
                        // and the extra array byte stays zero and unused.
                        int nLen = lstrlen(hsStruct.h_name);
                        byte[] bytesStr = new byte[nLen + 1];
                        Marshal.Copy(hsStruct.h_name, bytesStr, 0, nLen);
                        return Encoding.Default.GetString(bytesStr, 0, nLen);
                    }
                    else
                    {
                        return "Call to gethostbyaddr failed.";
                    }
                }
                else
                {
                    return "String passed is an invalid IP.";
                }
            }
            else
            {
                return "Sockets failed to initialize.";
            }

        }
    }
}
