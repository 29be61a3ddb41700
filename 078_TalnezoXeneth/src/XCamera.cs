using System.Text;
using System;

namespace Talnezo.Xeneth
{
    /// <summary>
    ///     Handle to the Xeneth Camera API, this class exposes all possible calls to the API.
    /// </summary>
    /// <remarks>
    ///     The Xeneth API simplifies camera integration on Windows platforms,
    ///     by taking care of USB and framegrabber communication.
    ///     
    ///     To open a camera you first need to request the camera list, with <see cref="GetDeviceList(StringBuilder)"/>.
    ///     You can parse <code>&lt;name&gt;|&lt;type&gt;|&lt;more about communication&gt;</code>. When you have chosen a camera, 
    ///     initialise it by constructing an XCamera object. One such object is a connection to one camera.
    ///     
    /// </remarks>
    public class XCamera
    {
        /// <summary>
        /// Zero means no open connection. Every member except Open and Close checks this first and
        /// throws InvalidHandleXenethException while it is zero.
        /// </summary>
        private uint xchandle;
        private string cameraName;
        /// <summary>
        /// The delegate is kept in a field so it stays referenced for as long as this object lives,
        /// while native code may still call it.
        /// </summary>
        private XStatusCallback statusCallback;
        private IntPtr user;

        /// <summary>
        ///     Handle to the camera, used in all API calls.
        /// </summary>
        public uint XCHANDLE { get => xchandle; private set => xchandle = value; }
        /// <summary>
        ///     Name of the camera, based on connection.
        /// </summary>
        /// <see cref="GetDeviceList(StringBuilder)"/>
        public string CameraName { get => cameraName; private set => cameraName = value; }
        /// <summary>
        ///     Callback to a method containing several hardware events specific
        ///     to the camera.
        /// </summary>
        public XStatusCallback StatusCallback { get => statusCallback; private set => statusCallback = value; }
        /// <summary>
        ///     A user-defined value (very helpful for object oriented languages).
        /// </summary>
        public IntPtr UserData { get => user; private set => user = value; }

        /// <summary>
        ///     Frame width
        /// </summary>
        /// <seealso cref="GetWidth"/>
        /// <seealso cref="MaxWidth"/>
        public uint Width { get => GetWidth(); }
        /// <summary>
        ///     Frame height
        /// </summary>
        /// <seealso cref="GetHeight"/>
        /// <seealso cref="MaxHeight"/>
        public uint Height { get => GetHeight(); }
        /// <summary>
        ///     Width of the sensor
        /// </summary>
        public uint MaxWidth { get => GetMaxWidth(); }
        /// <summary>
        ///     Height of the sensor.
        /// </summary>
        public uint MaxHeight { get => GetMaxHeight(); }
        /// <summary>
        ///     Gets whether the camera is capturing.
        /// </summary>
        public bool Capturing { get => IsCapturing(); }
        /// <summary>
        ///     Verifies if the camera is initialised.
        /// </summary>
        /// <seealso cref="IsInitialised"/>
        public bool Initialised { get => IsInitialised(); }
        /// <summary>
        ///     Gets the type of the raw frame that the camera produces.
        /// </summary>
        /// <seealso cref="GetFrameSize"/>
        public FrameType FrameType { get => GetFrameType(); }
        /// <summary>
        ///     Gets the size, in bytes, of the next available frame.
        /// </summary>
        /// <seealso cref="GetFrameType"/>
        public uint FrameSize { get => GetFrameSize(); }
        /// <summary>
        ///     Gets the number of frames received from the camera.
        /// </summary>
        /// <returns>
        ///     Number of available frames that can be retrieved by GetFrame.
        ///     Note this is not necessarily the number of frames the camera has produced,
        ///     the firmware does not communicate this.
        /// </returns>
        public uint FrameCount { get => GetFrameCount(); }
        /// <summary>
        ///     Frame rate is measure as frames/second.
        /// </summary>
        public double FrameRate { get => GetFrameRate(); }
        /// <summary>
        ///     ColourMode can be changed to represent a colour range for the camera.
        /// </summary>
        public ColourMode ColourMode { get => GetColourMode(); set => SetColourMode(value); }
        /// <summary>
        ///     Amount of bits per pixel.
        /// </summary>
        /// <seealso cref="GetBitSize"/>
        public byte BitSize { get => GetBitSize(); }
        /// <summary>
        ///     Maximum value.
        /// </summary>
        /// <seealso cref="GetMaxValue"/>
        public uint MaxValue { get => GetMaxValue(); }
        /// <summary>
        ///     Property count.
        /// </summary>
        public int PropertyCount { get => GetPropertyCount(); }
        /// <summary>
        ///     Gets the metadata length in bytes. This is part of the software protocol and has no
        ///     relation to the camera's SDI Frame Footer.
        /// </summary>
        public uint FrameFooterLength { get => GetFrameFooterLength(); }

        #region Error handler, used to determine what exception to throw

        private void HandleErrorValue(XErrorCodes errorCode)
        {
            string errMessage = "";
            // Each known code maps to a fixed message. A code not listed here leaves the message
            // empty, but it still throws below because only Ok is exempt.
            switch (errorCode)
            {
                case XErrorCodes.Ok:
                    errMessage = "Success";
                    break;
                case XErrorCodes.Dirty:
                    errMessage = "Internal";
                    break;
                case XErrorCodes.Bug:
                    errMessage = "Generic";
                    break;
                case XErrorCodes.NoInit:
                    errMessage = "Camera was not successfully initialized";
                    break;
                case XErrorCodes.LogicLoadFailed:
                    errMessage = "Invalid logic file";
                    break;
                case XErrorCodes.InterfacError:
                    errMessage = "Interface error";
                    break;
                case XErrorCodes.OutOfRange:
                    errMessage = "Provided value is incapable of being produced by the hardware";
                    break;
                case XErrorCodes.NotSupported:
                    errMessage = "Functionality not supported by this camera";
                    break;
                case XErrorCodes.NotFound:
                    errMessage = "File or data not found.";
                    break;
                case XErrorCodes.FilterDone:
                    errMessage = "Filter has finished processing, and will be removed";
                    break;
                case XErrorCodes.NoFrame:
                    errMessage = "A frame was requested by calling GetFrame, but none was available";
                    break;
                case XErrorCodes.SaveError:
                    errMessage = "Couldn't save to file";
                    break;
                case XErrorCodes.Mismatched:
                    errMessage = "Buffer size mismatch";
                    break;
                case XErrorCodes.Busy:
                    errMessage = "The API can not read a temperature because the camera is busy";
                    break;
                case XErrorCodes.InvalidHandle:
                    errMessage = "An unknown handle was passed to the C API";
                    break;
                case XErrorCodes.Timeout:
                    errMessage = "Operation timed out";
                    break;
                case XErrorCodes.Framegrabber:
                    errMessage = "Frame grabber error";
                    break;
                case XErrorCodes.NoConversion:
                    errMessage = "GetFrame could not convert the image data to the requested format";
                    break;
                case XErrorCodes.FilterSkipFrame:
                    errMessage = "Filter indicates the frame should be skipped.";
                    break;
                case XErrorCodes.WrongVersion:
                    errMessage = "Version mismatch";
                    break;
                case XErrorCodes.PacketError:
                    errMessage = "The requested frame cannot be provided because at leat one packet has been lost";
                    break;
                case XErrorCodes.WrongFormat:
                    errMessage = "The emissivity map you tried to set should be a 16 bit grayscale png";
                    break;
                case XErrorCodes.WrongSize:
                    errMessage = "The emissivity map you tried to set has the wrong dimensions (w,h)";
                    break;
                case XErrorCodes.Capstop:
                    errMessage = "Internal";
                    break;
            }

            // Ok is the only value that returns normally. Every other value, including FilterDone
            // and FilterSkipFrame, becomes a XenethException carrying the original code.
            if (errorCode != XErrorCodes.Ok)
                throw new XenethException(errMessage, errorCode);
        }

        #endregion

        /// <summary>
        ///     Returns a list of available Xeneth connections.
        /// </summary>
        /// <param name="list"></param>
        /// <seealso cref="XCamera(string)"/> 
        /// <seealso cref="XCamera.XCamera(string, XStatusCallback)"/>
        /// <seealso cref="XCamera.XCamera(string, XStatusCallback, IntPtr)"/>
        public static void GetDeviceList(StringBuilder list)
        {
            // The builder's current Capacity is passed as the maximum length, so callers must size
            // it before the call. A default-capacity builder may not fit the whole list. A null
            // builder throws NullReferenceException before reaching native code.
            DllImports.XC_GetDeviceList(list, list.Capacity);
        }

        #region Constructors

        /// <summary>
        ///     Constructor, needs the name-property from the list.
        /// </summary>
        /// <param name="cameraName">
        ///     <see cref="GetDeviceList(StringBuilder)"/>
        /// </param>
        public XCamera(string cameraName)
        {
            // An empty name is rejected as well as null, and both raise ArgumentNullException. The
            // constructor also opens the connection immediately, so a new instance is either
            // connected or has thrown.
            if (string.IsNullOrEmpty(cameraName))
                throw new ArgumentNullException("cameraName");

            // The handle must be zero before Open, because Open refuses to run over a non-zero
            // handle.
            this.XCHANDLE = 0;
            this.CameraName = cameraName;
            // No callback is registered with this constructor; UserData keeps its default of
            // IntPtr.Zero.
            this.StatusCallback = null;
            Open();
        }

        /// <summary>
        ///     Constructor containing a status callback.
        /// </summary>
        /// <param name="cameraName"><see cref="GetDeviceList(StringBuilder)"/></param>
        /// <param name="callback"><see cref="StatusCallback"/></param>
        public XCamera(string cameraName, XStatusCallback callback)
        {
            if (string.IsNullOrEmpty(cameraName))
                throw new ArgumentNullException("cameraName");

            this.XCHANDLE = 0;
            this.CameraName = cameraName;
            // A null callback is accepted and passed to the native open call as is.
            this.StatusCallback = callback;
            Open();
        }

        /// <summary>
        ///     Constructor containing a status callback and a user-defined value.
        /// </summary>
        /// <param name="cameraName"><see cref="GetDeviceList(StringBuilder)"/></param>
        /// <param name="callback"><see cref="StatusCallback"/></param>
        /// <param name="user"><see cref="UserData"/></param>
        public XCamera(string cameraName, XStatusCallback callback, IntPtr user)
        {
            if (string.IsNullOrEmpty(cameraName))
                throw new ArgumentNullException("cameraName");

            this.XCHANDLE = 0;
            this.CameraName = cameraName;
            this.StatusCallback = callback;
            // This is the only constructor that sets UserData; it is handed to the native open
            // together with the callback.
            this.UserData = user;
            Open();
        }

        #endregion

        #region Connection, errors, and status.

        /// <summary>
        ///     Opens the connection.
        /// </summary>
        public void Open()
        {
            // Opening twice would overwrite and lose the earlier native handle, so a second Open
            // without Close throws instead.
            if (XCHANDLE != 0)
                throw new XenethException("Handle to camera still open, close the connection first.", XErrorCodes.InvalidHandle);

            // The name, callback and user value stored at construction are reused, so Close
            // followed by Open reconnects to the same camera.
            this.XCHANDLE = DllImports.XC_OpenCamera(CameraName, StatusCallback, UserData);

            // A zero handle from the native open is the only failure signal here, and it is
            // reported as NoInit with the camera name.
            if (this.XCHANDLE == 0)
                throw new XenethException(string.Format("Could not open connection to '{0}'", CameraName), XErrorCodes.NoInit);
        }

        /// <summary>
        ///     Closes the connection.
        /// </summary>
        public void Close()
        {
            // Calling Close more than once is harmless. The native close only runs for a non-zero
            // handle, and the handle is reset either way.
            if (XCHANDLE != 0)
                DllImports.XC_CloseCamera(XCHANDLE);
            // Resetting to zero makes later calls throw InvalidHandleXenethException and lets Open
            // be called again.
            XCHANDLE = 0;
        }

        /// <summary>
        ///     Verifies if the camera is initialised.
        /// </summary>
        public bool IsInitialised()
        {
            // A zero handle throws here rather than returning false, so Initialised cannot be used
            // to test for a closed connection.
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            return DllImports.XC_IsInitialised(XCHANDLE);
        }

        #endregion

        #region Capture and image filters

        /// <summary>
        ///     Frame width
        /// </summary>
        /// <seealso cref="Width"/>
        /// <seealso cref="GetMaxWidth()"/>
        public uint GetWidth()
        {
            // Width and the other read-only properties call these methods on every access, so each
            // read queries the camera again and throws on a closed handle.
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            return DllImports.XC_GetWidth(XCHANDLE);
        }

        /// <summary>
        ///     Frame height
        /// </summary>
        /// <seealso cref="Height"/>
        /// <seealso cref="GetMaxHeight()"/>
        public uint GetHeight()
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            return DllImports.XC_GetHeight(XCHANDLE);
        }

        /// <summary>
        ///     Width of the sensor
        /// </summary>
        /// <seealso cref="GetWidth()"/>
        public uint GetMaxWidth()
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            return DllImports.XC_GetMaxWidth(XCHANDLE);
        }

        /// <summary>
        ///     Height of the sensor.
        /// </summary>
        /// <seealso cref="GetHeight()"/>
        public uint GetMaxHeight()
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            return DllImports.XC_GetMaxHeight(XCHANDLE);
        }

        #endregion

        #region Capturing

        /// <summary>
        ///     Gets whether the camera is capturing.
        /// </summary>
        public bool IsCapturing()
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            return DllImports.XC_IsCapturing(XCHANDLE);
        }

        /// <summary>
        ///     Starts capture.
        /// </summary>
        public void StartCapture()
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            // Native start and stop results go through HandleErrorValue, so a non-Ok result
            // surfaces as a XenethException.
            HandleErrorValue(DllImports.XC_StartCapture(XCHANDLE));
        }

        /// <summary>
        ///     Stops capture.
        /// </summary>
        public void StopCapture()
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            HandleErrorValue(DllImports.XC_StopCapture(XCHANDLE));
        }

        #endregion

        #region FilterAPI calls

        /// <summary>
        ///     Adds an image filter to the camera's image stream.
        /// </summary>
        /// <param name="flt"></param>
        /// <param name="parameter"></param>
        /// <returns>
        ///     The id of the added filter.
        /// </returns>
        public uint AddImageFilter(XImageFilter flt, IntPtr parameter)
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            // The returned id is the key for MsgImageFilter, RemImageFilter, PriImageFilter and
            // IsFilterRunning; keep it for as long as the filter is in use.
            return DllImports.XC_AddImageFilter(XCHANDLE, flt, parameter);
        }

        /// <summary>
        ///     Makes you able to pass on instructions to the filter.
        /// </summary>
        /// <param name="filterId">
        ///     Is what <see cref="AddImageFilter(XImageFilter, IntPtr)"/>
        ///     returns when adding a filter.
        /// </param>
        /// <param name="msg"></param>
        /// <param name="messageParameter"></param>
        public void MsgImageFilter(uint filterId, XFilterMessage msg, IntPtr messageParameter)
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            // A non-Ok reply from the filter, such as FilterDone, is turned into an exception
            // here.
            HandleErrorValue(DllImports.XC_MsgImageFilter(XCHANDLE, filterId, msg, messageParameter));
        }

        /// <summary>
        ///     Removes a specific filter using it's id.
        /// </summary>
        /// <param name="filterId"></param>
        public void RemImageFilter(uint filterId)
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            DllImports.XC_RemImageFilter(XCHANDLE, filterId);
        }

        /// <summary>
        ///     Prioritizes a specific filter with a higher or lower integer.
        /// </summary>
        /// <param name="filterId"></param>
        /// <param name="priority"></param>
        public void PriImageFilter(uint filterId, int priority)
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            DllImports.XC_PriImageFilter(XCHANDLE, filterId, priority);
        }

        /// <summary>
        ///     Checks if the filter is running.
        /// </summary>
        /// <param name="filterId"></param>
        public bool IsFilterRunning( uint filterId)
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            return DllImports.XC_IsFilterRunning(XCHANDLE, filterId);
        }

        /// <summary>
        ///     Draws the current frame onto a device context.
        /// </summary>
        /// <param name="deviceContext"></param>
        /// <param name="x"></param>
        /// <param name="y"></param>
        /// <param name="width"></param>
        /// <param name="height"></param>
        /// <param name="type"></param>
        public void Blit(IntPtr deviceContext, int x, int y, int width, int height, BlitType type)
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            DllImports.XC_Blit(XCHANDLE, deviceContext, x, y, width, height, type);
        }

        #endregion

        #region Colour modes

        /// <summary>
        ///     Sets the colour mode, which can instantly be set through the <see cref="ColourMode"/> property.
        /// </summary>
        /// <param name="mode"></param>
        public void SetColourMode(ColourMode mode)
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            // The ColourMode property setter calls this method, so assigning the property has the
            // same handle check.
            DllImports.XC_SetColourMode(XCHANDLE, mode);
        }

        /// <summary>
        ///     Gets the colour mode.
        /// </summary>
        public ColourMode GetColourMode()
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            return DllImports.XC_GetColourMode(XCHANDLE);
        }

        /// <summary>
        ///     Loads a colour profile from a file.
        /// </summary>
        /// <param name="filename"></param>
        public void LoadColourProfile(string filename)
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            // A missing or unreadable profile comes back as a native error code and is thrown as a
            // XenethException.
            HandleErrorValue(DllImports.XC_LoadColourProfile(XCHANDLE, filename));
        }

        #endregion

        #region Frame communication

        /// <summary>
        ///     Gets the type of the raw frame that the camera produces.
        /// </summary>
        /// <seealso cref="GetFrameSize"/>
        public FrameType GetFrameType()
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            return DllImports.XC_GetFrameType(XCHANDLE);
        }

        /// <summary>
        ///     Gets the size, in bytes, of the next available frame.
        /// </summary>
        /// <seealso cref="GetFrameType"/>
        public uint GetFrameSize()
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            // This is the size of the next available frame, so it can change between calls. Read
            // it right before allocating a buffer for GetFrame.
            return DllImports.XC_GetFrameSize(XCHANDLE);
        }

        /// <summary>
        ///     Obtain the amount of bits per pixel.
        /// </summary>
        public byte GetBitSize()
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            return DllImports.XC_GetBitSize(XCHANDLE);
        }

        /// <summary>
        ///     Obtain the maximum value.
        /// </summary>
        public uint GetMaxValue()
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            return DllImports.XC_GetMaxValue(XCHANDLE);
        }

        /// <summary>
        ///     Returns an intptr to the last image processed through the filter.
        /// </summary>
        /// <seealso cref="GetFrameType"/>
        /// <seealso cref="GetFrameSize"/>
        public IntPtr GetFilterFrame()
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            // The pointer is returned as is from native code, with no check for zero.
            return DllImports.XC_GetFilterFrame(XCHANDLE);
        }

        /// <summary>
        ///     Obtains a frame from the camera into a native buffer.
        /// </summary>
        /// <param name="type"></param>
        /// <param name="flags"></param>
        /// <param name="buffer"></param>
        /// <param name="size"></param>
        public void GetFrame(FrameType type, XGetFrameFlags flags, IntPtr buffer, uint size)
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            // Pointer overload: the caller owns the buffer and must make sure it holds at least
            // size as the native side expects. A mismatch is reported as Mismatched, and having no
            // frame ready is reported as NoFrame.
            HandleErrorValue(DllImports.XC_GetFrame(XCHANDLE, type, flags, buffer, size));
        }

        /// <summary>
        ///     Obtains a frame from the camera into an unsigned short buffer.
        /// </summary>
        /// <param name="type"></param>
        /// <param name="flags"></param>
        /// <param name="buffer"></param>
        /// <param name="size"></param>
        public void GetFrame(FrameType type, XGetFrameFlags flags, ushort[] buffer, uint size)
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            // The array overloads differ only in the element type of the managed buffer handed to
            // the native call. The size argument is passed through unchanged and is not derived
            // from the array length.
            HandleErrorValue(DllImports.XC_GetFrame(XCHANDLE, type, flags, buffer, size));
        }

        /// <summary>
        ///     Obtains a frame from the camera into an unsigned int buffer.
        /// </summary>
        /// <param name="type"></param>
        /// <param name="flags"></param>
        /// <param name="buffer"></param>
        /// <param name="size"></param>
        public void GetFrame(FrameType type, XGetFrameFlags flags, uint[] buffer, uint size)
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            HandleErrorValue(DllImports.XC_GetFrame(XCHANDLE, type, flags, buffer, size));
        }

        /// <summary>
        ///     Obtains a frame from the camera into an int buffer.
        /// </summary>
        /// <param name="type"></param>
        /// <param name="flags"></param>
        /// <param name="buffer"></param>
        /// <param name="size"></param>
        public void GetFrame(FrameType type, XGetFrameFlags flags, int[] buffer, uint size)
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            HandleErrorValue(DllImports.XC_GetFrame(XCHANDLE, type, flags, buffer, size));
        }

        /// <summary>
        ///     Gets the number of frames received from the camera.
        /// </summary>
        /// <returns>
        ///     Number of available frames that can be retrieved by GetFrame.
        ///     Note this is not necessarily the number of frames the camera has produced,
        ///     the firmware does not communicate this.
        /// </returns>
        public uint GetFrameCount()
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            // Counts frames received and available to GetFrame, not frames produced by the camera.
            return DllImports.XC_GetFrameCount(XCHANDLE);
        }

        /// <summary>
        ///     Frame rate is measure as frames/second.
        /// </summary>
        public double GetFrameRate()
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            return DllImports.XC_GetFrameRate(XCHANDLE);
        }

        #endregion

        #region File I/O

        /// <summary>
        ///     Saves data to a file.
        /// </summary>
        /// <param name="filename"></param>
        /// <param name="flags"></param>
        public void SaveData(string filename, uint flags)
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            // The flags value goes through to the native call unchanged and is not checked here.
            HandleErrorValue(DllImports.XC_SaveData(XCHANDLE, filename, flags));
        }

        /// <summary>
        ///     Load a camera settings file previously stored with <see cref="SaveSettings(string)"/>.
        /// </summary>
        /// <param name="filename"></param>
        public void LoadSettings(string filename)
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            // The settings file is expected to be one written by SaveSettings.
            HandleErrorValue(DllImports.XC_LoadSettings(XCHANDLE, filename));
        }

        /// <summary>
        ///     Loads a calibration file for the camera.
        /// </summary>
        /// <param name="filename"></param>
        /// <param name="flags"></param>
        public void LoadCalibration(string filename, XLoadCalibrationFlags flags)
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            HandleErrorValue(DllImports.XC_LoadCalibration(XCHANDLE, filename, flags));
        }

        /// <summary>
        ///     Save your current camera property settings.
        /// </summary>
        public void SaveSettings(string filename)
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            HandleErrorValue(DllImports.XC_SaveSettings(XCHANDLE, filename));
        }

        /// <summary>
        ///     Get the absolute path to a directory. Useful when loading calibration files for example.
        /// </summary>
        /// <param name="directoryCode"></param>
        /// <param name="path"></param>
        /// <param name="maximumLength"></param>
        public void GetPath(XDirectories directoryCode, StringBuilder path, int maximumLength)
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            // maximumLength is passed separately from the builder's capacity, so keep the two
            // consistent.
            HandleErrorValue(DllImports.XC_GetPath(XCHANDLE, directoryCode, path, maximumLength));
        }

        #endregion

        #region Properties

        /// <summary>
        ///     Gets the amount of available camera properties.
        /// </summary>
        /// <returns></returns>
        public int GetPropertyCount()
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            return DllImports.XC_GetPropertyCount(XCHANDLE);
        }

        /// <summary>
        ///     Gets a property by index, and stores the name in your string..
        /// </summary>
        /// <param name="index"></param>
        /// <param name="propertyName"></param>
        /// <param name="maximumLength"></param>
        public void GetPropertyName(int index, ref string propertyName, int maximumLength)
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            // The name is read into a buffer of maximumLength characters, and the native result
            // code goes through HandleErrorValue.
            StringBuilder buffer = new StringBuilder(maximumLength);
            HandleErrorValue(DllImports.XC_GetPropertyName(XCHANDLE, index, buffer, maximumLength));
            propertyName = buffer.ToString();
        }

        /// <summary>
        ///     Gets the range a specific property has.
        /// </summary>
        /// <param name="propertyName"></param>
        /// <param name="propertyRange"></param>
        /// <param name="maximumLength"></param>
        public void GetPropertyRange(string propertyName, ref string propertyRange, int maximumLength)
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            StringBuilder buffer = new StringBuilder(maximumLength);
            HandleErrorValue(DllImports.XC_GetPropertyRange(XCHANDLE, propertyName, buffer, maximumLength));
            propertyRange = buffer.ToString();
        }

        /// <summary>
        ///     Gets the lower and higher integer value of a certain property.
        /// </summary>
        /// <param name="propertyName"></param>
        /// <param name="low"></param>
        /// <param name="high"></param>
        public void GetPropertyRangeL(string propertyName, ref long low, ref long high)
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            // low and high are filled in by the native call through ref; their values are
            // meaningful only when no exception is thrown.
            HandleErrorValue(DllImports.XC_GetPropertyRangeL(XCHANDLE, propertyName, ref low, ref high));
        }

        /// <summary>
        ///     Gets the lower and higher floating point value of a certain property.
        /// </summary>
        /// <param name="propertyName"></param>
        /// <param name="low"></param>
        /// <param name="high"></param>
        public void GetPropertyRangeF(string propertyName, ref double low, ref double high)
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            HandleErrorValue(DllImports.XC_GetPropertyRangeF(XCHANDLE, propertyName, ref low, ref high));
        }

        /// <summary>
        ///     Gets the type a specific property has.
        /// </summary>
        /// <param name="propertyName"></param>
        /// <param name="propertyType"></param>
        public void GetPropertyType(string propertyName, ref XPropType propertyType)
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            HandleErrorValue(DllImports.XC_GetPropertyType(XCHANDLE, propertyName, ref propertyType));
        }

        /// <summary>
        ///     Gets the category a specific property has.
        /// </summary>
        /// <param name="propertyName"></param>
        /// <param name="category"></param>
        /// <param name="maximumLength"></param>
        public void GetPropertyCategory(string propertyName, ref string category, int maximumLength)
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            StringBuilder buffer = new StringBuilder(maximumLength);
            HandleErrorValue(DllImports.XC_GetPropertyCategory(XCHANDLE, propertyName, buffer, maximumLength));
            category = buffer.ToString();
        }

        /// <summary>
        ///     Gets the unit a specific property has.
        /// </summary>
        /// <param name="propertyName"></param>
        /// <param name="propertyUnit"></param>
        /// <param name="maximumLength"></param>
        public void GetPropertyUnit(string propertyName, ref string propertyUnit, int maximumLength)
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            StringBuilder buffer = new StringBuilder(maximumLength);
            HandleErrorValue(DllImports.XC_GetPropertyUnit(XCHANDLE, propertyName, buffer, maximumLength));
            propertyUnit = buffer.ToString();
        }

        /// <summary>
        ///     Sets a property value through strings.
        /// </summary>
        /// <param name="propertyName"></param>
        /// <param name="propertyValue"></param>
        /// <param name="propertyUnit"></param>
        public void SetPropertyValue(string propertyName, string propertyValue, string propertyUnit)
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            HandleErrorValue(DllImports.XC_SetPropertyValue(XCHANDLE, propertyName, propertyValue, propertyUnit));
        }

        /// <summary>
        ///     Sets integer property value and unit.
        /// </summary>
        /// <param name="propertyName"></param>
        /// <param name="propertyValue"></param>
        /// <param name="propertyUnit"></param>
        public void SetPropertyValueL(string propertyName, long propertyValue, string propertyUnit)
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            HandleErrorValue(DllImports.XC_SetPropertyValueL(XCHANDLE, propertyName, propertyValue, propertyUnit));
        }

        /// <summary>
        ///     Sets a property value and unit though double.
        /// </summary>
        /// <param name="propertyName"></param>
        /// <param name="propertyValue"></param>
        /// <param name="propertyUnit"></param>
        public void SetPropertyValueF(string propertyName, double propertyValue, string propertyUnit)
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            HandleErrorValue(DllImports.XC_SetPropertyValueF(XCHANDLE, propertyName, propertyValue, propertyUnit));
        }

        /// <summary>
        ///     Sets a property value blob through string.
        /// </summary>
        /// <param name="propertyName"></param>
        /// <param name="propertyValue"></param>
        /// <param name="maximumLength"></param>
        public void SetPropertyBlob(string propertyName, string propertyValue, uint maximumLength)
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            // The blob setter takes an unsigned length while the string getters above take a
            // signed one; each matches its native signature.
            HandleErrorValue(DllImports.XC_SetPropertyBlob(XCHANDLE, propertyName, propertyValue, maximumLength));
        }

        /// <summary>
        ///     Gets a property value through string.
        /// </summary>
        /// <param name="propertyName"></param>
        /// <param name="propertyValue"></param>
        /// <param name="maximumLength"></param>
        public void GetPropertyValue(string propertyName, ref string propertyValue, int maximumLength)
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            StringBuilder buffer = new StringBuilder(maximumLength);
            HandleErrorValue(DllImports.XC_GetPropertyValue(XCHANDLE, propertyName, buffer, maximumLength));
            propertyValue = buffer.ToString();
        }

        /// <summary>
        ///     Gets integer property value.
        /// </summary>
        /// <param name="propertyName"></param>
        /// <param name="propertyValue"></param>
        public void GetPropertyValueL(string propertyName, ref long propertyValue)
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            HandleErrorValue(DllImports.XC_GetPropertyValueL(XCHANDLE, propertyName, ref propertyValue));
        }

        /// <summary>
        ///     Gets a property value though double.
        /// </summary>
        /// <param name="propertyName"></param>
        /// <param name="propertyValue"></param>
        public void GetPropertyValueF(string propertyName, ref double propertyValue)
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            HandleErrorValue(DllImports.XC_GetPropertyValueF(XCHANDLE, propertyName, ref propertyValue));
        }

        /// <summary>
        ///     Gets a property value blob through string.
        /// </summary>
        /// <param name="propertyName"></param>
        /// <param name="propertyValue"></param>
        /// <param name="maximumLength"></param>
        public void GetPropertyBlob(string propertyName, ref string propertyValue, uint maximumLength)
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            StringBuilder buffer = new StringBuilder((int)maximumLength);
            HandleErrorValue(DllImports.XC_GetPropertyBlob(XCHANDLE, propertyName, buffer, maximumLength));
            propertyValue = buffer.ToString();
        }

        /// <summary>
        ///     Allows you to queue up property changes. That means they don't take effect instantly
        ///     but are cached locally until you call <see cref="QueueProperties(bool)"/> with "false" as parameter.
        /// </summary>
        /// <param name="trueFalse"></param>
        public void QueueProperties(bool trueFalse)
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            // true starts caching property changes locally, and false applies the queued changes.
            HandleErrorValue(DllImports.XC_QueueProperties(XCHANDLE, trueFalse));
        }

        #endregion

        #region Metadata

        /// <summary>
        ///     Gets the metadata length in bytes. This is part of the software protocol and has no
        ///     relation to the camera's SDI Frame Footer.
        /// </summary>
        public uint GetFrameFooterLength()
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            // The footer length describes metadata in the software protocol. It is not the
            // camera's SDI frame footer.
            return DllImports.XC_GetFrameFooterLength(XCHANDLE);
        }

        /// <summary>
        ///     Gets the filter list.
        /// </summary>
        /// <param name="filterList"></param>
        public void GetFilterList(StringBuilder filterList)
        {
            if (XCHANDLE == 0)
                throw new InvalidHandleXenethException();
            // The builder's Capacity is cast to uint and used as the maximum length, so size the
            // builder before the call. A null builder throws NullReferenceException.
            DllImports.XC_FLT_GetFilterList(XCHANDLE, filterList, (uint)filterList.Capacity);
        }

        #endregion
    }
}
