/*
 * Gathers native Windows calls behind one static module, mostly as direct P/Invoke declarations
 * for GDI drawing, window regions, cursors, window text and process memory. A few public wrappers
 * take long or int values, convert them to IntPtr or int, and turn native results into long or 0/1
 * values. Others check the platform first, choosing the Windows CE or desktop library or skipping
 * the native call. GDI handles created through these declarations (memory DCs, pens, regions)
 * belong to the caller, who frees them with the matching DeleteDC, DeleteObject or ReleaseDC
 * declared here.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra{

	/// <summary>
	/// StandardModule lets Visual Basic callers use these members without qualifying them with the
	/// class name.
	/// </summary>
	[StandardModule]
	internal sealed class ModApi
	{
        #region DLLImport and stuff

        /// <summary>
        /// Raster-operation code passed as dwRop to BitBlt or StretchBlt to copy source pixels
        /// straight to the destination. It is a mutable static field, so any code can change the
        /// value later calls see.
        /// </summary>
        static public int SRCCOPY = 0x00CC0020;		//Pour la fonction BitBlt

		/// <summary>
		/// The memory DC returned here belongs to the caller and is freed with DeleteDC, not
		/// ReleaseDC.
		/// </summary>
		[DllImport("gdi32", SetLastError = true, CharSet = System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling = true)]

		public static extern IntPtr CreateCompatibleDC(IntPtr hdc);

		[DllImport("gdi32", ExactSpelling = true, CharSet = System.Runtime.InteropServices.CharSet.Ansi, SetLastError = true)]
		public static extern int BitBlt(IntPtr hDestDC, int x, int y, int nWidth, int nHeight, IntPtr hSrcDC, int xSrc, int ySrc, int dwRop);
		
        //Stretch SrcDC to destDC
		[DllImport("gdi32.dll", SetLastError = true, CharSet = System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling = true)]
		public static extern bool StretchBlt(IntPtr hdcDest, int nXOriginDest, int nYOriginDest, int nWidthDest, int nHeightDest, IntPtr hdcSrc, int nXOriginSrc, int nYOriginSrc, int nWidthSrc, int nHeightSrc, int dwRop);
		
        /// <summary>
        /// ReleaseDC is for DCs obtained from a window, such as those from IntGetDCEx, not for
        /// memory DCs.
        /// </summary>
        [DllImport("user32.dll", SetLastError = true, CharSet = System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling = true)]
		public static extern int ReleaseDC(IntPtr hWnd, IntPtr hDC);
		
        [DllImport("gdi32.dll", SetLastError = true, CharSet = System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling = true)]
		public static extern bool DeleteDC(IntPtr hdc);
		
        /// <summary>
        /// Returns the object previously selected into the DC. Selecting it back before
        /// DeleteObject keeps a GDI object from being deleted while it is still selected.
        /// </summary>
        [DllImport("gdi32.dll", SetLastError = true, CharSet = System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling = true)]
		public static extern IntPtr SelectObject(IntPtr hDC, IntPtr hObj);
		
        //Used for deleting bitmaps
        [DllImport("gdi32.dll", SetLastError = true, CharSet = System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling = true)]
		public static extern bool DeleteObject(IntPtr hObj);


		#region "Stretch Blt Related Parts"
		/// <summary>
		/// Every argument is taken as a 64-bit long and converted to the native parameter sizes
		/// before the native call.
		/// </summary>
		public static long TransparentBlt(long hdcDest, long nXOriginDest, long nYOriginDest, long nWidthDest, long hHeightDest, long hdcSrc, long nXOriginSrc, long nYOriginSrc, long nWidthSrc, long nHeightSrc, long crTransparent)
		{
			// Each long count is cast to int and each handle is wrapped in IntPtr. In a 32-bit
			// process, new IntPtr throws OverflowException for a handle beyond the int range. The
			// native bool comes back as 1 or 0, so callers can test it like a Win32 BOOL.
			return Win32_TransparentBlt(new IntPtr(hdcDest), (int)nXOriginDest, (int)nYOriginDest, (int)nWidthDest, (int)hHeightDest, new IntPtr(hdcSrc), (int)nXOriginSrc, (int)nYOriginSrc, (int)nWidthSrc, (int)nHeightSrc, (int)crTransparent) ? 1 : 0;
		}

		[DllImport("msimg32.dll", EntryPoint = "TransparentBlt", SetLastError = true, CharSet = System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling = true)]
		private static extern bool Win32_TransparentBlt(IntPtr hdcDest, int nXOriginDest, int nYOriginDest, int nWidthDest, int hHeightDest, IntPtr hdcSrc, int nXOriginSrc, int nYOriginSrc, int nWidthSrc, int nHeightSrc, int crTransparent);
		#endregion

		#region "GetCursorPos Stuff"
		#region "WindowsAPIStructures"
		/// <summary>
		/// Two sequential ints, matching the native POINT layout; GetCursorPos fills them with the
		/// cursor position in screen coordinates.
		/// </summary>
		public struct PointApi
		{
			public int x;
			public int y;
		}
		#endregion
		
		[DllImport("user32.dll", EntryPoint = "GetCursorPos")]
		public static extern int Win32_GetCursorPos(ref PointApi p);
		
		[DllImport("coredll.dll", EntryPoint = "GetCursorPos")]
		public static extern int WinCE_GetCursorPos(ref PointApi p);
		
		public static int GetCursorPos(ref PointApi p)
		{
			// DllImport binds on first call, so only the library for the running platform (coredll
			// on Windows CE, user32 elsewhere) is ever loaded. Both return nonzero on success.
			if (System.Environment.OSVersion.Platform == PlatformID.WinCE) {
				return WinCE_GetCursorPos(ref p);
			} else {
				return Win32_GetCursorPos(ref p);
			}
		}
		
		#endregion
		
		/// <summary>
		/// Passing -1 for both sizes asks Windows to trim the process working set, as ReduceMemory
		/// does.
		/// </summary>
		[DllImport("kernel32.dll", EntryPoint = "SetProcessWorkingSetSize")]
		public static extern void Win32_SetProcessWorkingSetSize(IntPtr hProcess, int dwMinimumWorkingSetSize, int dwMaximumWorkingSetSize);
		
		[DllImport("user32.dll", EntryPoint = "GetSysColor")]
		public static extern int Win32_GetSysColor(int nIndex);
		
		
		public static long HideCaret(long hwnd)
		{
			// The int result is widened to long; nonzero means the caret was hidden.
			return Win32_HideCaret(new IntPtr(hwnd));
		}

		[DllImport("user32.dll", EntryPoint = "HideCaret")]
		private static extern int Win32_HideCaret(IntPtr hwnd);
		
		public static long SendMessage(int hwnd, int wMsg, int wParm, ref string lParm)
		{
			// VBByRefStr passes lParm as a writable ANSI buffer and copies any change back into
			// the caller's string. The int handle and wParam become IntPtr, and the pointer-sized
			// result is returned as long.
			return Win32_SendMessageText(new IntPtr(hwnd), wMsg, new IntPtr(wParm), ref lParm).ToInt64();
		}

		[DllImport("user32.dll", EntryPoint = "SendMessage", CharSet = System.Runtime.InteropServices.CharSet.Ansi)]
		private static extern IntPtr Win32_SendMessageText(IntPtr hWnd, int wMsg, IntPtr wParam, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lParam);
		
		#region "GetTextFromActiveWindow Stuff"
		[DllImport("user32", SetLastError = true, CharSet = System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling = true)]
		private static extern IntPtr GetForegroundWindow();
		
		[DllImport("user32", EntryPoint = "GetWindowTextA", SetLastError = true, CharSet = System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling = true)]
		private static extern int GetWindowText(IntPtr hwnd, [MarshalAs (UnmanagedType.VBByRefStr)] ref string lpString, int cch);
		
		[DllImport("user32", EntryPoint = "GetWindowTextLengthA", SetLastError = true, CharSet = System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling = true)]
		private static extern int GetWindowTextLength(IntPtr hwnd);
		#endregion
		
		[DllImport("user32")]
		private static extern int GetGuiResources(IntPtr hProcess, int uiFlags);
		
		
		public static string GetTextFromActiveWindow()
		{
            IntPtr hwnd;

            hwnd = default(IntPtr);
			hwnd = GetForegroundWindow();
			// One extra slot leaves room for the terminating null. For a title "Abc", the length
			// is 3, so len is 4 and a four-space buffer is allocated.
			int len = (GetWindowTextLength(hwnd) + 1);
			string res = Microsoft.VisualBasic.Strings.Space(len);
			GetWindowText(hwnd, ref res, len);
			// Removes the null characters the native call writes into the buffer, so "Abc\0" comes
			// back as "Abc".
			res = Microsoft.VisualBasic.Strings.Replace(res, "\0", "", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);
			return res;
		}
		
		public static System.Drawing.Color GetColorFromInt(int colorValue)
		{
            Color color;

            Color res;
			try
			{
				// On a little-endian machine, bytes[0] is the lowest byte. So 0x000000FF gives
				// bytes {255,0,0,0}, read below as red 255, green 0, blue 0.
				byte[] bytes = BitConverter.GetBytes(colorValue);

				// A high byte of 0x80 marks a system-colour value: the low byte is used as the
				// GetSysColor index and the returned colour is split the same way. FromArgb with
				// three arguments always gives an opaque colour.
				if ((bytes[3] == 128))
				{
					bytes = BitConverter.GetBytes(Win32_GetSysColor(bytes[0]));
					color = Color.FromArgb(bytes[0], bytes[1], bytes[2]);
				}
				else
				{
					color = Color.FromArgb(bytes[0], bytes[1], bytes[2]);
				}
				
				res = color;
				
			}
			catch (Exception ex)
			{
                // Records the exception in the Visual Basic error state, then rethrows it
                // unchanged.
                ProjectData.SetProjectError(ex); 
                throw; 
            }
			return res;
		}

		public static int GetUsedHandles(int value)
		{
			// value selects the counter: 0 counts GDI objects, 1 counts USER objects for this
			// process. Without Windows (user32) there is no such count, and 0 is returned.
			if (Environment.OSVersion.Platform != PlatformID.Win32NT)
				return 0;
			// GetGuiResources counts the handles of this process only.
			return GetGuiResources(System.Diagnostics.Process.GetCurrentProcess().Handle, value);
		}

		public static void ReduceMemory()
		{
			try
			{
			
				// Collects first and waits for finalizers, so objects freed by finalizers are gone
				// before the working set is trimmed.
				GC.Collect();
				GC.WaitForPendingFinalizers();
				
				if (Environment.OSVersion.Platform == PlatformID.Win32NT)
				{
					Win32_SetProcessWorkingSetSize(System.Diagnostics.Process.GetCurrentProcess().Handle, -1, -1);
				}
			
			}
			catch (Exception exc)
			{
                // Any failure is recorded and then cleared, so ReduceMemory never throws.
                ProjectData.SetProjectError(exc); 
                Exception ex = exc; 
                ProjectData.ClearProjectError(); 
            }
		}
	#endregion

		#region "Cursor Stuff"
		[DllImport("user32.dll", EntryPoint = "LoadCursorFromFile")]
		private static extern IntPtr LoadCursorFromFileUser32(string lpFileName);

		// Ohne user32 (Mono unter Linux) bleibt der Zeiger Null, wie bei einer fehlenden Datei.
		public static IntPtr LoadCursorFromFile(string lpFileName)
		{
			// Only a missing library or entry point is turned into IntPtr.Zero; any other
			// exception still reaches the caller.
			try { return LoadCursorFromFileUser32(lpFileName); }
			catch (EntryPointNotFoundException) { return IntPtr.Zero; }
			catch (DllNotFoundException) { return IntPtr.Zero; }
		}
		#endregion

		#region "Region Stuff"

		[DllImportAttribute("user32.dll", EntryPoint = "SendMessage", CharSet = CharSet.Auto, SetLastError = true, CallingConvention = System.Runtime.InteropServices.CallingConvention.Winapi)]
		private static extern IntPtr SendMessage([In()] IntPtr hWnd, int wMsg, [In()] IntPtr wParam, [In()] IntPtr lParam);
	
		[DllImportAttribute("user32.dll", EntryPoint = "GetCapture", CallingConvention = System.Runtime.InteropServices.CallingConvention.Winapi)]
		public static extern IntPtr Win32_GetCapture();
		/// <summary>
		/// The destination region must already exist; its previous content is replaced by the
		/// combination of the two source regions.
		/// </summary>
		[DllImportAttribute("gdi32.dll", EntryPoint = "CombineRgn", CallingConvention = System.Runtime.InteropServices.CallingConvention.Winapi)]
		public static extern int Win32_CombineRgn([In()] IntPtr hDestRgn, [In()] IntPtr hSrcRgn1, [In()] IntPtr hSrcRgn2, int nCombineMode);
		/// <summary>
		/// The returned region belongs to the caller until a successful SetWindowRgn, after which
		/// the system owns it and it must not be deleted.
		/// </summary>
		[DllImportAttribute("gdi32.dll", EntryPoint = "CreateRectRgn", CallingConvention = System.Runtime.InteropServices.CallingConvention.Winapi)]
		public static extern IntPtr Win32_CreateRectRgn(int nLeftRect, int nTopRect, int nRightRect, int nBottomRect);
		[DllImportAttribute("user32.dll", EntryPoint = "SetWindowRgn", CallingConvention = System.Runtime.InteropServices.CallingConvention.Winapi)]
		public static extern int Win32_SetWindowRgn([In()] IntPtr hWnd, [In()] IntPtr hRgn, int bRedraw);

		#endregion

		#region "Oscilloscope Stuff"
		
		#region "Desktop Stuff"
		[DllImportAttribute("user32.dll", EntryPoint="GetDesktopWindow", CharSet=CharSet.Auto, ExactSpelling=true, CallingConvention=CallingConvention.Winapi)] 
		public static extern IntPtr GetDesktopWindow();
		#endregion

		#region "Draw Ellipse in Oscilloscope"

		/// <summary>
		/// HandleRef keeps the managed owner of the DC alive until the native call returns.
		/// </summary>
		[DllImportAttribute("gdi32.dll", EntryPoint="Ellipse", CharSet=CharSet.Auto, ExactSpelling=true, SetLastError=true, CallingConvention=CallingConvention.Winapi)] 
		public static extern bool IntEllipse([InAttribute()] System.Runtime.InteropServices.HandleRef hDc, int x1, int y1, int x2, int y2);
		/// <summary>
		/// Returns the previous drawing mode, which callers can restore afterwards.
		/// </summary>
		[DllImportAttribute("gdi32.dll", EntryPoint="SetROP2", CharSet=CharSet.Auto, ExactSpelling=true, SetLastError=true, CallingConvention=CallingConvention.Winapi)] 
		public static extern int SetROP2([InAttribute()] System.Runtime.InteropServices.HandleRef hDC, int nDrawMode);
		[DllImportAttribute("gdi32.dll", EntryPoint="SetBkColor", CharSet=CharSet.Auto, ExactSpelling=true, SetLastError=true)] 
		public static extern int SetBkColor([InAttribute()] System.Runtime.InteropServices.HandleRef hDC, int clr);
		/// <summary>
		/// The pen belongs to the caller and must be freed with DeleteObject once it is no longer
		/// selected into any DC.
		/// </summary>
		[DllImportAttribute("gdi32.dll", EntryPoint="CreatePen", CharSet=CharSet.Auto, ExactSpelling=true, SetLastError=true)] 
		public static extern IntPtr IntCreatePen(int nStyle, int nWidth, int crColor);
		/// <summary>
		/// A DC obtained here is freed with ReleaseDC.
		/// </summary>
		[DllImportAttribute("user32.dll", EntryPoint="GetDCEx", CharSet=CharSet.Auto, ExactSpelling=true)] 
		public static extern IntPtr IntGetDCEx([InAttribute()] System.Runtime.InteropServices.HandleRef hWnd, [InAttribute()] System.Runtime.InteropServices.HandleRef hrgnClip, int flags);
		/// <summary>
		/// Stock objects belong to the system and are not passed to DeleteObject.
		/// </summary>
		[DllImportAttribute("gdi32.dll", EntryPoint="GetStockObject", CharSet=CharSet.Auto, ExactSpelling=true, SetLastError=true, CallingConvention=CallingConvention.Winapi)] 
		public static extern IntPtr GetStockObject(int nIndex);

		#endregion

		
		#endregion
	}

}
