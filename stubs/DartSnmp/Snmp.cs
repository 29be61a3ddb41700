// Stand-in for the Dart.Snmp namespace of the Dart SNMP component library (not served): the
// members that 087_CALROZO c_SNMP_Server calls. Agent and Manager speak SNMP v1 and v2c over UDP
// (Ber.cs); v3 security is held but not applied, so v3 messages are refused with an exception.
using System;
using System.Collections.Generic;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using Dart.Common;
using Dart.Snmp.SimpleType;

namespace Dart.Snmp
{
    /// <summary>
    /// Models SNMP messages and runs an agent and a manager over UDP, passing each datagram through
    /// Ber. Each new message takes a rising Id from a process-wide interlocked counter and starts
    /// with the community public. Agent.Start binds a UdpClient and loops on a background thread:
    /// it decodes each datagram, stamps it with its sender, and passes it to the callback only if
    /// it is a request. Exceptions other than socket ones reach the Error event on that thread.
    /// Close ends the loop by clearing _udp before it closes the socket. CreateDefaultResponse
    /// answers from Variables by id and echoes a Set's own value; the first unknown id gets
    /// NoSuchName and its 1-based index. Send reuses the listening socket while one is open.
    /// ManagerSlave.GetResponse skips other datagrams and blocks until a Response with the
    /// request's Id arrives or the receive timeout throws.
    /// </summary>
    public enum SnmpVersion { V1 = 0, V2 = 1, V3 = 3 }

    // Error status numbers of the SNMP protocol.
    public enum ErrorStatus
    {
        NoError = 0, TooBig = 1, NoSuchName = 2, BadValue = 3, ReadOnly = 4, GenErr = 5,
        NoAccess = 6, WrongType = 7, WrongLength = 8, WrongEncoding = 9, WrongValue = 10,
        NoCreation = 11, InconsistentValue = 12, ResourceUnavailable = 13, CommitFailed = 14,
        UndoFailed = 15, AuthorizationError = 16, NotWritable = 17, InconsistentName = 18
    }

    public enum AuthenticationProtocol { None, Md5, Sha }
    public enum PrivacyProtocol { None, Des, Aes128, Aes192, Aes256, TripleDes }

    // The value is the last sub-identifier under 1.3.6.1.2.1.1 (system group).
    public enum NodeName { SysDescr = 1, SysObjectId = 2, SysContact = 4, SysName = 5, SysLocation = 6, SysServices = 7 }

    public class Variable
    {
        public Variable(string id, SnmpType value) { Id = id; Value = value; }
        public string Id { get; set; }
        public SnmpType Value { get; set; }
    }

    public class VariableCollection : List<Variable> { }

    public class VariableDictionary : Dictionary<string, Variable> { }

    public class Security
    {
        public string Username { get; set; }
        public string AuthenticationPassword { get; set; }
        public AuthenticationProtocol AuthenticationProtocol { get; set; }
        public string PrivacyPassword { get; set; }
        public PrivacyProtocol PrivacyProtocol { get; set; }
    }

    public class Passwords
    {
        public Passwords() { }
        public Passwords(string authenticationPassword, AuthenticationProtocol authenticationProtocol, string privacyPassword, PrivacyProtocol privacyProtocol)
        {
            AuthenticationPassword = authenticationPassword;
            AuthenticationProtocol = authenticationProtocol;
            PrivacyPassword = privacyPassword;
            PrivacyProtocol = privacyProtocol;
        }
        public string AuthenticationPassword { get; set; }
        public AuthenticationProtocol AuthenticationProtocol { get; set; }
        public string PrivacyPassword { get; set; }
        public PrivacyProtocol PrivacyProtocol { get; set; }
    }

    public class Engine
    {
        private readonly Dictionary<string, Passwords> _users = new Dictionary<string, Passwords>();
        public Dictionary<string, Passwords> Users { get { return _users; } }
    }

    public abstract class MessageBase
    {
        private static int _nextId;
        protected MessageBase(byte pduType)
        {
            PduType = pduType;
            Id = Interlocked.Increment(ref _nextId);
            Community = "public";
            Variables = new VariableCollection();
        }
        internal byte PduType { get; set; }
        public int Id { get; set; }
        public SnmpVersion Version { get; set; }
        public string Community { get; set; }
        public VariableCollection Variables { get; set; }
        public IPEndPoint Origin { get; internal set; }
        public Security Security { get; set; }
    }

    public abstract class RequestMessage : MessageBase
    {
        protected RequestMessage(byte pduType) : base(pduType) { }
    }

    public class GetMessage : RequestMessage
    {
        public GetMessage() : base(Ber.GetPdu) { }
        internal GetMessage(byte pduType) : base(pduType) { }
    }

    public class SetMessage : RequestMessage
    {
        public SetMessage() : base(Ber.SetPdu) { }
    }

    public class InformMessage : RequestMessage
    {
        public InformMessage() : base(Ber.InformPdu) { Version = SnmpVersion.V2; }
    }

    public class ResponseMessage : MessageBase
    {
        public ResponseMessage() : base(Ber.ResponsePdu) { }
        public ErrorStatus ErrorStatus { get; set; }
        public int ErrorIndex { get; set; }
    }

    // SNMP v1 trap: generic and specific trap number under an enterprise OID.
    public class TrapMessage : MessageBase
    {
        public TrapMessage(int genericTrap, int specificTrap, string enterprise) : base(Ber.TrapV1Pdu)
        {
            GenericTrap = genericTrap;
            SpecificTrap = specificTrap;
            Enterprise = enterprise;
            AgentAddress = "0.0.0.0";
        }
        public int GenericTrap { get; set; }
        public int SpecificTrap { get; set; }
        public string Enterprise { get; set; }
        public string AgentAddress { get; set; }
    }

    // SNMP v2c trap: snmpTrapOID.0 is the notification OID, the content follows under that OID.
    public class NotificationMessage : MessageBase
    {
        public NotificationMessage(string notificationId, string content) : base(Ber.TrapV2Pdu)
        {
            Version = SnmpVersion.V2;
            Variables.Add(new Variable("1.3.6.1.6.3.1.1.4.1.0", new ObjectIdentifier(notificationId)));
            Variables.Add(new Variable(notificationId, new OctetString(content)));
        }
    }

    public class MessageEventArgs : EventArgs
    {
        public MessageEventArgs(MessageBase[] messages, object state) { Messages = messages; State = state; }
        public MessageBase[] Messages { get; private set; }
        public object State { get; private set; }
    }

    public class Mib
    {
        public Variable CreateVariable(NodeName name, string value)
        {
            string id = "1.3.6.1.2.1.1." + ((int)name).ToString() + ".0";
            switch (name)
            {
                case NodeName.SysObjectId: return new Variable(id, new ObjectIdentifier(value));
                case NodeName.SysServices: return new Variable(id, new Integer(int.Parse(value)));
                default: return new Variable(id, new OctetString(value));
            }
        }
    }

    public delegate void RequestReceivedCallback(Agent agent, RequestMessage request, object state);
    public delegate void ManagerWorker(ManagerSlave slave, object state);

    // Base of Agent and Manager: raises Message/Error for what a worker thread hands over.
    public abstract class ComponentBase
    {
        public event EventHandler<MessageEventArgs> Message;
        public event EventHandler<ComponentErrorEventArgs> Error;
        public event EventHandler<UserStateEventArgs> UserState;

        public void Marshal(MessageBase[] messages, object state)
        {
            var h = Message;
            if (h != null) h(this, new MessageEventArgs(messages, state));
        }

        public void Marshal(Exception ex)
        {
            var h = Error;
            if (h != null) h(this, new ComponentErrorEventArgs(ex));
        }

        public void Marshal(object userState)
        {
            var h = UserState;
            if (h != null) h(this, new UserStateEventArgs(userState));
        }
    }

    public class Agent : ComponentBase
    {
        private readonly VariableDictionary _variables = new VariableDictionary();
        private readonly Mib _mib = new Mib();
        private readonly Engine _engine = new Engine();
        private UdpClient _udp;
        private Thread _thread;

        public Agent() { LocalEndPoint = new IPEndPoint(IPAddress.Any, 161); }

        public IPEndPoint LocalEndPoint { get; set; }
        public VariableDictionary Variables { get { return _variables; } }
        public Mib Mib { get { return _mib; } }
        public Engine AuthoritativeEngine { get { return _engine; } }

        // Listens on LocalEndPoint and hands each decoded request to the callback on a worker thread.
        public void Start(RequestReceivedCallback callback, object state)
        {
            _udp = new UdpClient(LocalEndPoint);
            _thread = new Thread(() =>
            {
                while (_udp != null)
                {
                    try
                    {
                        IPEndPoint from = new IPEndPoint(LocalEndPoint.AddressFamily == AddressFamily.InterNetworkV6 ? IPAddress.IPv6Any : IPAddress.Any, 0);
                        byte[] data = _udp.Receive(ref from);
                        MessageBase msg = Ber.Decode(data);
                        msg.Origin = from;
                        RequestMessage req = msg as RequestMessage;
                        if (req != null) callback(this, req, state);
                    }
                    catch (SocketException) { if (_udp == null) break; }
                    catch (ObjectDisposedException) { break; }
                    catch (Exception ex) { Marshal(ex); }
                }
            });
            _thread.IsBackground = true;
            _thread.Start();
        }

        public void Close()
        {
            UdpClient u = _udp;
            _udp = null;
            if (u != null) u.Close();
        }

        // Response with the agent's current values; a Set stores nothing (the caller does that).
        public ResponseMessage CreateDefaultResponse(RequestMessage request)
        {
            ResponseMessage resp = new ResponseMessage();
            resp.Id = request.Id;
            resp.Version = request.Version;
            resp.Community = request.Community;
            resp.Origin = request.Origin;
            for (int i = 0; i < request.Variables.Count; i++)
            {
                Variable v = request.Variables[i];
                Variable known;
                if (_variables.TryGetValue(v.Id, out known))
                {
                    resp.Variables.Add(new Variable(v.Id, request is SetMessage ? v.Value : known.Value));
                }
                else
                {
                    resp.Variables.Add(new Variable(v.Id, new Null()));
                    if (resp.ErrorStatus == ErrorStatus.NoError)
                    {
                        resp.ErrorStatus = ErrorStatus.NoSuchName;
                        resp.ErrorIndex = i + 1;
                    }
                }
            }
            return resp;
        }

        public int Send(MessageBase message, IPEndPoint destination)
        {
            byte[] data = Ber.Encode(message);
            if (_udp != null) return _udp.Send(data, data.Length, destination);
            using (UdpClient u = new UdpClient(destination.AddressFamily)) return u.Send(data, data.Length, destination);
        }

        public int Send(MessageBase message, string host, int port)
        {
            IPAddress[] addr = Dns.GetHostAddresses(host);
            return Send(message, new IPEndPoint(addr[0], port));
        }
    }

    public class Manager : ComponentBase
    {
        public Manager() { Timeout = 5000; }
        public int Timeout { get; set; }

        // Runs the worker on a pool thread with a slave that sends requests synchronously.
        public void Start(ManagerWorker worker, object state)
        {
            ThreadPool.QueueUserWorkItem(s => worker(new ManagerSlave(this), state));
        }
    }

    public class ManagerSlave
    {
        internal ManagerSlave(Manager manager) { Manager = manager; }
        public Manager Manager { get; private set; }

        public ResponseMessage GetResponse(RequestMessage request, string host, int port)
        {
            IPAddress[] addr = Dns.GetHostAddresses(host);
            IPEndPoint dest = new IPEndPoint(addr[0], port);
            byte[] data = Ber.Encode(request);
            using (UdpClient u = new UdpClient(dest.AddressFamily))
            {
                u.Client.ReceiveTimeout = Manager.Timeout;
                u.Send(data, data.Length, dest);
                while (true)
                {
                    IPEndPoint from = new IPEndPoint(IPAddress.Any, 0);
                    byte[] answer = u.Receive(ref from);
                    ResponseMessage resp = Ber.Decode(answer) as ResponseMessage;
                    if (resp != null && resp.Id == request.Id)
                    {
                        resp.Origin = from;
                        return resp;
                    }
                }
            }
        }
    }
}
