using System;

namespace Talnezo.Xeneth
{
    /// <summary>
    ///     Exception class, parent of all Xeneth API exceptions.
    /// </summary>
    public class XenethException : Exception
    {
        private XErrorCodes errorCode;

        /// <summary>
        /// Carries the native error code so callers can branch on the code rather than on the
        /// message text.
        /// </summary>
        public XenethException(string message, XErrorCodes errorCode) : base(message)
        {
            ErrorCode = errorCode;
        }

        public XErrorCodes ErrorCode { get => errorCode; set => errorCode = value; }
    }

    /// <summary>
    ///     If you try to work with a handle to a camera that hasn't been opened yet,
    ///     this exception will be thrown.
    /// </summary>
    public class InvalidHandleXenethException : XenethException
    {
        /// <summary>
        /// Raised by this wrapper itself before any native call when the handle is zero, so no
        /// native error lookup is involved.
        /// </summary>
        public InvalidHandleXenethException() : base("Invalid camera handle.", XErrorCodes.InvalidHandle)
        {
        }
    }
}
