using System;
using System.Text;
using System.Runtime.InteropServices;

namespace Talnezo.Xeneth
{
	public class DllImports
	{
		private const string DLLNAME = "Xeneth.dll";

		[DllImport(DLLNAME)]
		public static extern uint XC_OpenCamera(string cameraName, XStatusCallback callback, IntPtr user);

		[DllImport(DLLNAME)]
		public static extern uint XC_CloseCamera(uint cameraHandle);
		
		/// <summary>
		/// list is filled up to maximumLength characters, so the StringBuilder needs at least that
		/// capacity before the call.
		/// </summary>
		[DllImport(DLLNAME)]
		public static extern void XC_GetDeviceList(StringBuilder list, int maximumLength);

		[DllImport(DLLNAME)]
		public static extern IntPtr XC_HandleToCamera(uint cameraHandle);

		[DllImport(DLLNAME)]
		public static extern uint XC_CameraToHandle(IntPtr cameraPtr);
		
		/// <summary>
		/// destination must have a capacity of at least maximumLength characters.
		/// </summary>
		[DllImport(DLLNAME)]
		public static extern int XC_ErrorToString(uint errorCode, StringBuilder destination, int maximumLength);
		
		/// <summary>
		/// The native return is a one-byte bool, so it is marshalled as I1 rather than the default
		/// four-byte BOOL.
		/// </summary>
		[DllImport(DLLNAME)]
		[return: MarshalAs(UnmanagedType.I1)]
		public static extern bool XC_IsInitialised(uint cameraHandle);

		[DllImport(DLLNAME)]
		public static extern uint XC_GetWidth(uint cameraHandle);

		[DllImport(DLLNAME)]
		public static extern uint XC_GetHeight(uint cameraHandle);

		[DllImport(DLLNAME)]
		public static extern uint XC_GetMaxWidth(uint cameraHandle);

		[DllImport(DLLNAME)]
		public static extern uint XC_GetMaxHeight(uint cameraHandle);

		[DllImport(DLLNAME)]
		[return: MarshalAs(UnmanagedType.I1)]
		public static extern bool XC_IsCapturing(uint cameraHandle);

		[DllImport(DLLNAME)]
		public static extern XErrorCodes XC_StartCapture(uint cameraHandle);

		[DllImport(DLLNAME)]
		public static extern XErrorCodes XC_StopCapture(uint cameraHandle);
		
		[DllImport(DLLNAME)]
		public static extern uint XC_AddImageFilter(uint cameraHandle, XImageFilter filterCallback, IntPtr parameter);

		/// <summary>
		/// filterId is the value returned by XC_AddImageFilter or XC_FLT_Queue for the same camera
		/// handle.
		/// </summary>
		[DllImport(DLLNAME)]
		public static extern XErrorCodes XC_MsgImageFilter(uint cameraHandle, uint filterId, XFilterMessage msg, IntPtr messageParameter);

		[DllImport(DLLNAME)]
		public static extern void XC_RemImageFilter(uint cameraHandle, uint filterId);

		[DllImport(DLLNAME)]
		public static extern void XC_PriImageFilter(uint cameraHandle, uint filterId, Int32 priority);

		[DllImport(DLLNAME)]
		[return: MarshalAs(UnmanagedType.I1)]
		public static extern bool XC_IsFilterRunning(uint cameraHandle, uint filterId);

		[DllImport(DLLNAME)]
		public static extern void XC_Blit(uint cameraHandle, IntPtr deviceContext, int x, int y, int width, int height, BlitType type);

		[DllImport(DLLNAME)]
		public static extern void XC_SetColourMode(uint cameraHandle, ColourMode mode);

		[DllImport(DLLNAME)]
		public static extern ColourMode XC_GetColourMode(uint cameraHandle);


		[DllImport(DLLNAME)]
		public static extern XErrorCodes XC_LoadColourProfile(uint cameraHandle, string filename);

		/// <summary>
		/// The frame-related entry points use cdecl, set explicitly here, while the other imports
		/// use the default convention.
		/// </summary>
		[DllImport(DLLNAME, CallingConvention=CallingConvention.Cdecl)]
		public static extern IntPtr XC_GetFilterFrame(uint cameraHandle);

		[DllImport(DLLNAME)]
		public static extern FrameType XC_GetFrameType(uint cameraHandle);

		/// <summary>
		/// The buffer given to XC_GetFrame should hold this many bytes when the native frame type
		/// is requested.
		/// </summary>
		[DllImport(DLLNAME)]
		public static extern UInt32 XC_GetFrameSize(uint cameraHandle);

		[DllImport(DLLNAME)]
		public static extern byte XC_GetBitSize(uint cameraHandle);

		[DllImport(DLLNAME)]
		public static extern UInt32 XC_GetMaxValue(uint cameraHandle);

		/// <summary>
		/// The raw-pointer overload leaves the caller to own the buffer and keep it alive and large
		/// enough for size bytes for the whole call.
		/// </summary>
		[DllImport(DLLNAME, CallingConvention=CallingConvention.Cdecl)]
		public static extern XErrorCodes XC_GetFrame(uint cameraHandle, FrameType type, XGetFrameFlags flags, IntPtr buffer, UInt32 size);
		/// <summary>
		/// Same entry point as above, overloaded so managed arrays are pinned and passed as the
		/// buffer; size is in bytes, not elements.
		/// </summary>
		[DllImport(DLLNAME, CallingConvention=CallingConvention.Cdecl)]
		public static extern XErrorCodes XC_GetFrame(uint cameraHandle, FrameType type, XGetFrameFlags flags, UInt16[] buffer, UInt32 size);
		[DllImport(DLLNAME, CallingConvention=CallingConvention.Cdecl)]
		public static extern XErrorCodes XC_GetFrame(uint cameraHandle, FrameType type, XGetFrameFlags flags, UInt32[] buffer, UInt32 size);
		[DllImport(DLLNAME, CallingConvention=CallingConvention.Cdecl)]
		public static extern XErrorCodes XC_GetFrame(uint cameraHandle, FrameType type, XGetFrameFlags flags, Int32[] buffer, UInt32 size);

		[DllImport(DLLNAME)]
		public static extern UInt32 XC_GetFrameCount(uint cameraHandle);

		[DllImport(DLLNAME)]
		public static extern double XC_GetFrameRate(uint cameraHandle);
		
		[DllImport(DLLNAME)]
		public static extern XErrorCodes XC_SaveData(uint cameraHandle, string filename, uint flags);

		[DllImport(DLLNAME)]
		public static extern XErrorCodes XC_LoadSettings(uint cameraHandle, string filename);
		
		[DllImport(DLLNAME)]
		public static extern XErrorCodes XC_LoadCalibration(uint cameraHandle, string filename, XLoadCalibrationFlags flags);
		
		[DllImport(DLLNAME)]
		public static extern XErrorCodes XC_SaveSettings(uint cameraHandle, string filename);
		
		/// <summary>
		/// path must have a capacity of at least maximumLength characters.
		/// </summary>
		[DllImport(DLLNAME)]
		public static extern XErrorCodes XC_GetPath(uint cameraHandle, XDirectories directoryCode, StringBuilder path, Int32 maximumLength);

		[DllImport(DLLNAME)]
		public static extern Int32 XC_GetPropertyCount(uint cameraHandle);

		/// <summary>
		/// propertyName is an output buffer and must have a capacity of at least maximumLength
		/// characters.
		/// </summary>
		[DllImport(DLLNAME)]
		public static extern XErrorCodes XC_GetPropertyName(uint cameraHandle, Int32 index, StringBuilder propertyName, Int32 maximumLength);

		/// <summary>
		/// As with XC_GetPropertyName, propertyRange must have a capacity of at least maximumLength
		/// characters.
		/// </summary>
		[DllImport(DLLNAME)]
		public static extern XErrorCodes XC_GetPropertyRange(uint cameraHandle, string propertyName, StringBuilder propertyRange, Int32 maximumLength);

		[DllImport(DLLNAME)]
		public static extern XErrorCodes XC_GetPropertyRangeL(uint cameraHandle, string propertyName, ref Int64 low, ref Int64 high);

		[DllImport(DLLNAME)]
		public static extern XErrorCodes XC_GetPropertyRangeF(uint cameraHandle, string propertyName, ref double low, ref double high);

		[DllImport(DLLNAME)]
		public static extern XErrorCodes XC_GetPropertyType(uint cameraHandle, string propertyName, ref XPropType propertyType);

		/// <summary>
		/// category is written by the native side and must have a capacity of at least maximumLength
		/// characters.
		/// </summary>
		[DllImport(DLLNAME)]
		public static extern XErrorCodes XC_GetPropertyCategory(uint cameraHandle, string propertyName, StringBuilder category, Int32 maximumLength);

		/// <summary>
		/// propertyUnit is an output here, passed as StringBuilder like the other text outputs above.
		/// </summary>
		[DllImport(DLLNAME)]
		public static extern XErrorCodes XC_GetPropertyUnit(uint cameraHandle, string propertyName, StringBuilder propertyUnit, Int32 maximumLength);

		[DllImport(DLLNAME)]
		public static extern XErrorCodes XC_SetPropertyValue(uint cameraHandle, string propertyName, string propertyValue, string propertyUnit);

		[DllImport(DLLNAME)]
		public static extern XErrorCodes XC_SetPropertyValueL(uint cameraHandle, string propertyName, Int64 propertyValue, string propertyUnit);

		[DllImport(DLLNAME)]
		public static extern XErrorCodes XC_SetPropertyValueF(uint cameraHandle, string propertyName, double propertyValue, string propertyUnit);

		[DllImport(DLLNAME)]
		public static extern XErrorCodes XC_SetPropertyBlob(uint cameraHandle, string propertyName, string propertyValue, uint maximumLength);

		/// <summary>
		/// propertyValue is the output buffer and must have a capacity of at least maximumLength
		/// characters; the L and F variants return numbers through ref.
		/// </summary>
		[DllImport(DLLNAME)]
		public static extern XErrorCodes XC_GetPropertyValue(uint cameraHandle, string propertyName, StringBuilder propertyValue, Int32 maximumLength);

		[DllImport(DLLNAME)]
		public static extern XErrorCodes XC_GetPropertyValueL(uint cameraHandle, string propertyName, ref Int64 propertyValue);
		
		[DllImport(DLLNAME)]
		public static extern XErrorCodes XC_GetPropertyValueF(uint cameraHandle, string propertyName, ref double propertyValue);

		/// <summary>
		/// Blob output is passed as StringBuilder like the text getters and must have a capacity of
		/// at least maximumLength characters.
		/// </summary>
		[DllImport(DLLNAME)]
		public static extern XErrorCodes XC_GetPropertyBlob(uint cameraHandle, string propertyName, StringBuilder propertyValue, uint maximumLength);

		/// <summary>
		/// The flag goes to native code as one byte, matching the one-byte bools returned
		/// elsewhere.
		/// </summary>
		[DllImport(DLLNAME)]
		public static extern XErrorCodes XC_QueueProperties(uint cameraHandle, [MarshalAs(UnmanagedType.U1)] bool trueFalse);
		
		[DllImport(DLLNAME)]
		public static extern UInt32 XC_GetFrameFooterLength(uint cameraHandle);
		
		/// <summary>
		/// filterList must have a capacity of at least filterListMax characters.
		/// </summary>
		[DllImport(DLLNAME)]
		public static extern XErrorCodes XC_FLT_GetFilterList(uint cameraHandle, StringBuilder filterList, UInt32 filterListMax);

		[DllImport(DLLNAME)]
		public static extern UInt32 XC_FLT_Queue(uint cameraHandle, string filterName, string filterParameters);
	}

	public enum XPropType : uint
	{
		None		= 0,
				
		/// <summary>
		/// The low byte holds the base kind and the upper bits hold attributes; for example
		/// RWNumber is 0x301, so masking with BaseMask gives BaseNumber 0x001 and with AttrMask
		/// gives BaseRW 0x300.
		/// </summary>
		BaseMask		= 0xFF,
		AttrMask		= 0xFFFFFF00,
					 
		BaseNumber		= 0x001,
		BaseEnum		= 0x002,
		BaseBool		= 0x004,
		BaseBlob		= 0x008,
		BaseString		= 0x010,
		BaseAction		= 0x020,
		BaseRfu1		= 0x040,
		BaseRfu2		= 0x080,
					 
		BaseMinMax		= 0x2000,
		BaseReadOnce		= 0x1000,
		BaseNoPersist		= 0x0800,
		BaseNAI			= 0x0400,
		/// <summary>
		/// BaseRW is BaseReadable 0x100 combined with BaseWriteable 0x200.
		/// </summary>
		BaseRW			= 0x300,
		BaseWriteable		= 0x200,
		BaseReadable		= 0x100,

		/// <summary>
		/// The names without a prefix carry only BaseWriteable, so they are write-only, unlike the
		/// RW forms.
		/// </summary>
		Number		= BaseNumber|BaseWriteable,
		Enum		= BaseEnum|BaseWriteable,
		Bool		= BaseBool|BaseWriteable,
		Blob		= BaseBlob|BaseWriteable,
		String		= BaseString|BaseWriteable,
		Action		= BaseAction|BaseWriteable,

		RONumber	= BaseNumber|BaseReadable,
		ROEnum		= BaseEnum|BaseReadable,
		ROBool		= BaseBool|BaseReadable,
		ROBlob		= BaseBlob|BaseReadable,
		ROString	= BaseString|BaseReadable,

		RWNumber	= BaseNumber|BaseRW,
		RWEnum		= BaseEnum|BaseRW,
		RWBool		= BaseBool|BaseRW,
		RWBlob		= BaseBlob|BaseRW,
		RWString	= BaseString|BaseRW,
	}

	public enum XLoadCalibrationFlags
	{
		StartSoftwareCorrection = 0x01
	}

	public enum XDirectories
	{
		FilterData = 0,
		ScriptRoot,
		Calibrations,
		InstallDir,
		Plugins,
		CachePath,
		SdkResources,
		Xeneth,
	}

	public enum XStatusMessage
	{
		LoadLogic = 1,
		LoadVideoLogic,
		DataStorage,
		Correction,
		SelfStart,
		Message,
		LoadGrabber,
	}

	public enum XFilterMessage
	{
		Init,				/// initialize the image filter, called automatically on initialization
		Close,				/// close the image filter, called automatically before destroying
		Frame,				/// called every frame, parameter specifies current timestamp
		GetName,			/// not implemented
		GetValue,			/// called to retrieve a pixelvalue from an output of an image filter
		Save,				/// not implemented
		GetStatus,			/// not implemented
		UpdateViewPort,		/// called to resize viewport due to window resizing
		CanProceed,			/// called before processing when flag was set in init
		GetInfo,			/// called to retrieve info such input counter
		Select,				/// called on selecting the windows object using the SDK
		ProcessedFrame,		/// called when frame is ready in processi time
		/// <summary>
		/// Values from here are fixed explicitly because the native side numbers them, so new
		/// members must not shift existing ones.
		/// </summary>
		ADUToTemp = 12,		/// manually convert ADU to Temp
		Timeout,			/// call when the SDK detects a Timeout waiting for frame
		GetEN,				/// called to retrieve attributes temperature
		SetEN,				/// called for attribute changes RefTemp, ALpha and Beta
		IsBusy,				/// called to retrieve whether the image filter is busy
		SetTROI,			/// called to set the Region Of Interest for temperature calculation
		Load,				/// called when a DLL is loaded with default filename
		Unload,				/// called when unloading a DLL
		TempToADU,			/// convert Temp to ADU

		GetTValue = 21,		/// called to retrieve the temperature from an output
		Serialise = 100,    /// serialise filter settings into buffer
		Deserialise,        /// deserialise filter settings from buffer
		GetPriority,        /// retrieve the priority of the filter
		SetFilterState = 104, /// set the filter state when used in the scripting environment
		IsSerialiseDirty,   /// checks if current filter deviates from last serialized state
		StoreHandle,        /// store the handle for later lockup
		UpdateTint,         /// call to update tint low & high limit
		LinADUToTemp = 109, /// call to Linear conversion of ADU to Temperature
		LinTempToADU,       /// call to Linear conversion of Temperature to ADU
		UpdateSpan,			/// call to set the temperature span of the mode
		UpdatePalette,		/// called when the palette changed

		DrawOverlay = 200,	/// called from external app to draw overlay on current frame
		LineariseOutput,	/// called from external app to linearize thermal data for specific filter
		SetEmiMap,			/// called from external app to set the emissivity map (filename)
		SetEmiMapUser,		/// called to set the user defined emissivity map (Void pointer)
		GetEmiMap,			/// called to get actual emissivity map (pixel or filename depending on type)
		ClrEmiMap,			/// called to clear actual emissivity map 
		ClrEmiMapUser,		/// called to clear actual user emissivity map
		PushRange,			/// called to push the temperature range to the filter
		ThmFilterState,		/// called to set the thermometry state
		ThmAdjustSet,		/// called to set the thermometry adjust parameters
		ThmAdjustGet,		/// called to get the thermometry adjust parameters
		Log,				/// called to log data from application to the filter
		GetDeltaT,			/// called to get the differential temperature
		GetTintRange,		/// called to get the auto tint range

		/// <summary>
		/// Custom messages are numbered upward from this value, for example User + 1.
		/// </summary>
		User = 0x5E88		/// User events should always start here e.g. User+1
	}

	/// <summary>
	/// The native side calls this with cdecl, so the delegate passed to XC_OpenCamera must stay
	/// referenced for as long as the camera is open, or the collector may free it while native code
	/// still calls it.
	/// </summary>
	[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
	public delegate XErrorCodes XStatusCallback(IntPtr userParameter, XStatusMessage message, UInt32 progress, UInt32 total);

	/// <summary>
	/// Same lifetime rule as the status callback: keep the delegate reachable until the filter is
	/// removed with XC_RemImageFilter or the camera is closed.
	/// </summary>
	[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
	public delegate XErrorCodes XImageFilter(IntPtr cameraPtr, IntPtr userParameter, XFilterMessage progress,IntPtr total);

  	public enum BlitType
	{
		Window = 0,
		DeviceContext
	}
	
	public enum ColourMode
	{
		Mode8 = 0,
		Mode16,
		Profile,
		/// <summary>
		/// Invert is a flag bit above the mode values and can be combined with one of them, for
		/// example Mode8 | Invert.
		/// </summary>
		Invert = 0x0100
	}
	
	public enum FrameType : UInt32
	{
		Native = 0,
		Gray8Bpp,
		Gray16Bpp,
		Gray32Bpp,
		Rgba32Bpp,
		Rgb32Bpp,
		Bgra32Bpp,
		Bgr32Bpp
	}

	public enum XGetFrameFlags : uint
	{
		/// <summary>
		/// These are bit flags and may be combined in one call.
		/// </summary>
		Blocking		= 0x01,
		NoConversion	= 0x02,
		FetchPFF		= 0x04,
	}

	public enum XErrorCodes
	{
		/// <summary>
		/// Dirty is a non-error status; failures start at 10000, so a caller can test for a value
		/// of 10000 or more.
		/// </summary>
		Ok = 0,
		Dirty = 1,

		Bug = 10000,
		NoInit,
		LogicLoadFailed,
		InterfacError,
		OutOfRange,
		NotSupported,
		NotFound,
		FilterDone,
		NoFrame,
		SaveError,
		Mismatched,
		Busy,
		InvalidHandle,
		Timeout,
		Framegrabber,
		NoConversion,
		FilterSkipFrame,
		WrongVersion,
		PacketError,
		WrongFormat,
		WrongSize,
		Capstop,
		
	}
}
