// Stand-in for the Dart.Common namespace of the Dart SNMP component library (not served):
// the event argument types that 087_CALROZO c_SNMP_Server handles.
using System;

namespace Dart.Common
{
    public class ComponentErrorEventArgs : EventArgs
    {
        private readonly Exception _exception;
        public ComponentErrorEventArgs(Exception exception) { _exception = exception; }
        public Exception GetException() { return _exception; }
    }

    public class UserStateEventArgs : EventArgs
    {
        public UserStateEventArgs(object state) { State = state; }
        public object State { get; private set; }
    }
}
