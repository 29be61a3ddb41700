using System;
using System.Drawing;
using System.Windows.Forms;
using System.Runtime.InteropServices;

namespace Converter
{
/// <summary>
/// Summary description for HoverBalloon.
/// </summary>
public class HoverBalloon:System.IDisposable
{
	/// <summary>
	/// Mirrors the native TOOLINFO layout; the field order must stay as is because the struct is
	/// copied field by field into unmanaged memory.
	/// </summary>
	private struct TOOLINFO
	{
		public int	 cbSize;
		public int   uFlags;
		public IntPtr hwnd;
		public IntPtr uId;
		/// <summary>
		/// Used as a native RECT: GetClientRect writes left, top, right, bottom, which for a client
		/// area come out as 0, 0, width, height, e.g. Rectangle(0, 0, 200, 30) for a 200x30
		/// control.
		/// </summary>
		public Rectangle rect;
		public IntPtr hinst;
		[MarshalAs(UnmanagedType.LPTStr)]
		public string lpszText;
		public uint lParam;
	}

	private const string TOOLTIPS_CLASS = "tooltips_class32";
	private const int WS_POPUP = unchecked((int)0x80000000);
	private const int SWP_NOSIZE = 0x0001;
	private const int SWP_NOMOVE = 0x0002;
	private const int SWP_NOACTIVATE = 0x0010;
	private const int WM_USER = 0x0400;
	private const int TTS_ALWAYSTIP = 0x01;
	private const int TTS_NOPREFIX = 0x02;
	private const int TTS_BALLOON = 0x40;
	private const int TTF_SUBCLASS = 0x10;
	private const int TTF_TRANSPARENT = 0x0100;
	/// <summary>
	/// Message IDs: 0x432, 0x418 and 0x421.
	/// </summary>
	private const int TTM_ADDTOOL = WM_USER + 50;
	private const int TTM_SETMAXTIPWIDTH = WM_USER + 24;
	private const int TTM_SETTITLE = WM_USER + 33;

	private static readonly IntPtr HWND_TOPMOST = new IntPtr(-1);

	/// <summary>
	/// The tooltip window
	/// </summary>
	private BalloonTool m_tool = null;
	/// <summary>
	/// The maximum width of the tooltip text
	/// </summary>
	private int    m_maxWidth = 250;
	/// <summary>
	/// The text of the tooltip
	/// </summary>
	private string m_displayText = "RALVIDOR HoverBalloon Tooltip Control Display text";
	/// <summary>
	/// The title text of the tooltip
	/// </summary>
	private string m_title = "RALVIDOR HoverBalloon";
	/// <summary>
	/// The icon in the title bar of the tooltip
	/// </summary>
	private TooltipIcon m_titleIcon = TooltipIcon.None;
	
	private bool disposed = false;

	[DllImport("user32", SetLastError=true)]
	private static extern bool SetWindowPos(IntPtr hWnd, IntPtr hWndInsertAfter,
		int X, int Y, int cx, int cy, int uFlags);
	[DllImport("user32", SetLastError=true)]
	private static extern int GetClientRect(IntPtr hWnd, ref Rectangle lpRect);
	[DllImport("user32", SetLastError=true)]
	private static extern int SendMessage(IntPtr hWnd, int Msg, int wParam, 
		IntPtr lParam);

	/// <summary>
	/// When the calling assembly is not named CGlobal.strCA, m_tool stays null and SetToolTip
	/// throws NullReferenceException.
	/// </summary>
	public HoverBalloon()
	{
		//only proceed if called from the expected assembly
		if(System.Reflection.Assembly.GetCallingAssembly().GetName().Name != CGlobal.strCA)
			return ;

		m_tool = new BalloonTool();
	}

	/// <summary>
	/// Releases the tooltip window
	/// </summary>
	public void Dispose()
	{
		this.Dispose( true );
		GC.SuppressFinalize( this );
	}

	/// <summary>
	/// The disposing flag is not used; both paths destroy the window handle once.
	/// </summary>
	protected virtual void Dispose(bool disposing)
	{
		if (!this.disposed)
		{
			if (m_tool != null)
			{
				m_tool.DestroyHandle();
			}
		}
		disposed = true;
	}

	~HoverBalloon() 
	{
		Dispose(false);
	}

	/// <summary>
	/// Sets the tooltip for the specified control
	/// </summary>
	/// <param name="parent">The control for which to display the tooltip</param>
	/// <param name="tipText">The text to display for the tooltip</param>
	public void SetToolTip(Control parent,string tipText)
	{
		m_displayText = tipText;
		
		CreateParams p = new CreateParams();
		p.ClassName = TOOLTIPS_CLASS;
		// Combined style value 0x80000043.
		p.Style = WS_POPUP | TTS_ALWAYSTIP | TTS_BALLOON | TTS_NOPREFIX;
		p.Parent = parent.Handle;
		m_tool.CreateHandle(p);
		// Keeps the balloon above other windows without moving, resizing or activating it.
		SetWindowPos(m_tool.Handle, HWND_TOPMOST,
			0, 0, 0, 0, SWP_NOMOVE | SWP_NOSIZE | SWP_NOACTIVATE);

		TOOLINFO ti = new TOOLINFO();
		ti.cbSize = Marshal.SizeOf(ti);
		// With TTF_SUBCLASS the tooltip hooks the parent's messages itself, so nothing has to
		// relay mouse events; the hover area is the parent's whole client rectangle.
		ti.uFlags = TTF_SUBCLASS | TTF_TRANSPARENT;
		ti.hwnd = parent.Handle;
		ti.lpszText = m_displayText;
		GetClientRect(parent.Handle, ref ti.rect);

		IntPtr ptrStruct = Marshal.AllocHGlobal(Marshal.SizeOf(ti));
		Marshal.StructureToPtr(ti, ptrStruct, false);
		// SendMessage returns only after the tooltip has handled the message, so the buffer can be
		// freed right after.
		SendMessage(m_tool.Handle, 
			TTM_ADDTOOL, 0, ptrStruct);
		ti = (TOOLINFO)Marshal.PtrToStructure(ptrStruct, typeof(TOOLINFO));
		Marshal.FreeHGlobal(ptrStruct);

		// MaximumTextWidth, Title and TitleIcon are read here, so changes apply only to the next
		// SetToolTip call; a null or empty title sends no title at all.
		SendMessage(m_tool.Handle, 
			TTM_SETMAXTIPWIDTH, 0, new IntPtr(m_maxWidth));
		if (m_title != null && m_title != String.Empty)
		{
			IntPtr ptrTitle = Marshal.StringToHGlobalAuto(m_title);
			SendMessage(m_tool.Handle, 
				TTM_SETTITLE, (int)m_titleIcon, ptrTitle);
			Marshal.FreeHGlobal(ptrTitle);
		}
	}

	/// <summary>
	/// Gets or sets the maximum width of the tooltip text
	/// </summary>
	public int MaximumTextWidth
	{
		get { return m_maxWidth; }
		set { m_maxWidth = value;}
	}

	/// <summary>
	/// Gets or sets the title text of the tooltip
	/// </summary>
	public string Title
	{
		get { return m_title; }
		set { m_title = value; }
	}

	/// <summary>
	/// Gets or sets the title icon of the tooltip
	/// </summary>
	public TooltipIcon TitleIcon
	{
		get { return m_titleIcon; }
		set { m_titleIcon = value; }
	}

}
}
