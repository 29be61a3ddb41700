using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Printing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace Microsoft.VisualBasic.PowerPacks.Printing {
/// <summary>
/// Component to print forms, controls, and graphical content of forms.
/// </summary>
[ToolboxBitmap(typeof(PrintForm), "Microsoft.VisualBasic.PowerPacks.Printing.PrintForm.bmp")]
[LocalizableDescription("DescriptionPrintForm")]
public class PrintForm : Component {

#region Variables & Declarations

	internal static System.Resources.ResourceManager ResourceManager {
		get {
			if (s_ResourceManager == null) {
				s_ResourceManager = new System.Resources.ResourceManager("Microsoft.VisualBasic.PowerPacks", typeof(PrintForm).Assembly);
			}
			return s_ResourceManager;
		}
	}

	private static System.Resources.ResourceManager s_ResourceManager = null;


	#region Component Designer generated code

    private IContainer components;

	[DebuggerNonUserCode()]
	public PrintForm(IContainer container) : this() {
		//Required for Windows.Forms Class Composition Designer support

		container.Add(this);
	}

	[DebuggerNonUserCode()]
	public PrintForm() {
		InitializeComponent();
	}

	[DebuggerNonUserCode()]
	public PrintForm(Form parentForm) {
		InitializeComponent();
		if (parentForm == null) {
			throw new ArgumentNullException(ResourceManager.GetString("ExceptionStr_PrintForm_FormParameterInvalid"));
		}
		m_Form = parentForm;
	}

	[DebuggerNonUserCode()]
	protected override void Dispose(bool disposing) {
		try {
			if (disposing && (components != null)) {
				components.Dispose();
			}
		} finally {
			base.Dispose(disposing);
		}
	}

	/// <summary>
	/// Required by the Component Designer
	/// </summary>
	[DebuggerStepThrough()]
	private void InitializeComponent() {
		components = new System.ComponentModel.Container();
	}
	#endregion

#endregion Variables & Declarations

#region PrintFormPrintDoc

	private sealed class PrintFormPrintDoc : PrintDocument {

		public event System.Drawing.Printing.PrintEventHandler OnBeginPrintEvent;
		public event System.Drawing.Printing.PrintEventHandler OnEndPrintEvent;
		public event System.Drawing.Printing.QueryPageSettingsEventHandler OnQueryPageSettingsEvent;

		protected override void OnBeginPrint(PrintEventArgs e) {
			if (OnBeginPrintEvent != null) OnBeginPrintEvent.Invoke(this, e);
			base.OnBeginPrint(e);
		}

		protected override void OnEndPrint(PrintEventArgs e) {
			if (OnEndPrintEvent != null) OnEndPrintEvent.Invoke(this, e);
			base.OnEndPrint(e);
		}

		protected override void OnQueryPageSettings(QueryPageSettingsEventArgs e) {
			if (OnQueryPageSettingsEvent != null) OnQueryPageSettingsEvent.Invoke(this, e);
			base.OnQueryPageSettings(e);
		}
	}

	///<summary>
	/// Print Document that handles printing
	/// </summary>
	private PrintFormPrintDoc m_PrintDoc {
		get { return _m_PrintDoc; }
		[MethodImpl(MethodImplOptions.Synchronized)]
		set {
			if (_m_PrintDoc != null) {
				_m_PrintDoc.PrintPage -= OnPrintDocPrintPage;
				_m_PrintDoc.OnQueryPageSettingsEvent -= OnPrintDocOnQueryPageSettings;
				_m_PrintDoc.OnEndPrintEvent -= OnPrintDocOnEndPrint;
				_m_PrintDoc.OnBeginPrintEvent -= OnPrintDocOnBeginPrint;
			}
			_m_PrintDoc = value;
			if (_m_PrintDoc != null) {
				_m_PrintDoc.PrintPage += OnPrintDocPrintPage;
				_m_PrintDoc.OnQueryPageSettingsEvent += OnPrintDocOnQueryPageSettings;
				_m_PrintDoc.OnEndPrintEvent += OnPrintDocOnEndPrint;
				_m_PrintDoc.OnBeginPrintEvent += OnPrintDocOnBeginPrint;
			}
		}
	}

	private PrintFormPrintDoc _m_PrintDoc;

	private PrintFormPrintDoc PrintDoc {
		get {
			if (m_PrintDoc == null) {
				m_PrintDoc = new PrintFormPrintDoc();
			}
			return m_PrintDoc;
		}
	}

#endregion PrintFormPrintDoc

#region Protected Methods


	protected virtual void OnBeginPrint(PrintEventArgs e) {
		if (BeginPrint != null) BeginPrint.Invoke(PrintDoc, e);
	}

	protected virtual void OnEndPrint(PrintEventArgs e) {
		if (EndPrint != null) EndPrint.Invoke(PrintDoc, e);
	}

	protected virtual void OnQueryPageSettings(QueryPageSettingsEventArgs e) {
		if (QueryPageSettings != null) QueryPageSettings.Invoke(PrintDoc, e);
	}
#endregion 

#region Private Methods

	private void OnPrintDocOnBeginPrint(object sender, PrintEventArgs e) {
		OnBeginPrint(e);
	}

	private void OnPrintDocOnEndPrint(object sender, PrintEventArgs e) {
		OnEndPrint(e);
	}

	private void OnPrintDocOnQueryPageSettings(object sender, QueryPageSettingsEventArgs e) {
		OnQueryPageSettings(e);
	}

	private void OnPrintDocPrintPage(object sender, PrintPageEventArgs e) {
		Bitmap bm = Bitmap.FromHbitmap(this.m_hbmpDIBSection);
		e.Graphics.Clip = new Region(e.MarginBounds);
		if (m_UseBitBlkMethod) {
			e.Graphics.DrawImageUnscaled(bm, e.MarginBounds);
		} else {
			e.Graphics.DrawImage(bm, e.MarginBounds.Left, e.MarginBounds.Top, m_BoundRect, GraphicsUnit.Pixel);
		}
	}

	private void PrintDispatcher(bool in_ClientOnly) {

		try {

			System.Drawing.Printing.PrinterSettings prin = new System.Drawing.Printing.PrinterSettings();



			if (PrinterSettings.InstalledPrinters.Count == 0 & prin.IsValid != true) {

				PrintDialog ObjPrintDialog = new PrintDialog();

				ObjPrintDialog.ShowDialog();

			}



			if (PrinterSettings.InstalledPrinters.Count == 0 & prin.IsValid != true) {

				throw new InvalidPrinterException(prin);

			}



			//Create Device Bitmap

			m_hbmpDIBSection = CaptureFormImage(Form, in_ClientOnly);



			switch (m_PrintAction) {
				case PrintAction.PrintToFile:

					if (PrintFileName == null) {

						//Display PrintDialog to ask the user the Printer's Name
						PrintDialog ObjPrintDialog = new PrintDialog();
						ObjPrintDialog.PrintToFile = true;
						ObjPrintDialog.AllowPrintToFile = true;
						ObjPrintDialog.Document = PrintDoc;
						if (ObjPrintDialog.ShowDialog() != DialogResult.OK) {
							return;
						}
					}

					if ((PrintFileName != null)) {
						if (IsValidFileName(PrintFileName) == false) {
							throw new System.IO.IOException(ResourceManager.GetString("ExceptionStr_PrintForm_PrintFileNameInvalid"));
						}
						PrintDoc.PrinterSettings.PrintToFile = true;
						PrintDoc.PrinterSettings.PrintFileName = PrintFileName;

						System.IO.FileStream strm = new System.IO.FileStream(PrintFileName, System.IO.FileMode.Create);
						strm.Close();

						System.IO.File.Delete(PrintFileName);
					}

					//Perform Printing
					PrintDoc.Print();

					break;

				case PrintAction.PrintToPreview:

					//Perform PrintPreview
					PrintPreviewDialog ObjPrintPreviewDialog = new PrintPreviewDialog();
					ObjPrintPreviewDialog.Document = PrintDoc;
					ObjPrintPreviewDialog.ShowDialog();

					break;

				case PrintAction.PrintToPrinter:

					//Perform Print
					PrintDoc.Print();

					break;

			}

		} finally {

			if (m_hbmpDIBSection != System.IntPtr.Zero) {

				int retValue = Win32API.DeleteObject(m_hbmpDIBSection);
				m_hbmpDIBSection = System.IntPtr.Zero;

			}

		}

	}

	/// <summary>
	/// Captures Visual Content of the in_Form control as Device Independent Bitmap (DIB) of object type HBITMAP.
	/// </summary>
	///
	/// <param name="in_Form">Form control to be captured as an HBITMAP object.</param>
	/// <param name="in_ClientOnly">If TRUE, only interior content of Form Control is captured.</param>
	/// <returns>
	/// If successful, returns an HBITMAP object containing a bitmap with Device Independent bitmap (DIB). 
	/// Otherwise, an exception is thrown.
	/// </returns>
	///	
	private System.IntPtr CaptureFormImage(Form in_Form, bool in_ClientOnly)
	{

		Point OrigScrollPosition = new Point();
		Size OrigFormSize = new Size();
		System.IntPtr RetValue = default(System.IntPtr);
		System.IntPtr hTargetWnd = default(System.IntPtr);
		System.IntPtr hScreenDC = default(System.IntPtr);
		System.IntPtr hMemDC = default(System.IntPtr);
		System.IntPtr hbmpDIBSection = default(System.IntPtr);
		Win32API.BITMAPINFOHEADER ObjBmpInfo = new Win32API.BITMAPINFOHEADER();
		System.IntPtr hOldBmp = default(System.IntPtr);
		int retval = 0;

		try {

			//Backup original AutoScroll position and form sizing.
			if (m_VisibleClientAreaOnly == false) {
				OrigScrollPosition = in_Form.AutoScrollPosition;
				OrigFormSize = in_Form.Size;

				//Make guess about target form size, based on DisplayRectangle.

				//This value is guessed form size difference. There is know way to get form's outerwindow size including
				//margins and menus and title bars.
				int TempOffsetWidth = in_Form.DisplayRectangle.Width - in_Form.ClientRectangle.Width;
				int TempOffsetHeight = in_Form.DisplayRectangle.Height - in_Form.ClientRectangle.Height;

				//Change form size temporarily to make sure it has enough space to accomodate contents
				//and no more. This step has to be performed so that bitblt call (at surface level) to retrieve
				//Client bitmap can go fast. If bitmaps different in size, memory gets allocated and system
				//becomes slow.
				in_Form.Size = new Size(OrigFormSize.Width + TempOffsetWidth, OrigFormSize.Height + TempOffsetHeight);
			}

			//Retrieve the clientRectangle of form. This is relative rect.
			Rectangle ClientRect = Form.ClientRectangle;

			//Retrieve screen position form its client rect info. Now we have captured in ClientScreenRect exact dimensions excluding non client areas.
			Rectangle ClientScreenRect = Form.RectangleToScreen(ClientRect);

			//Retrieve the form Window rectangle.
			Rectangle WinRect = Form.Bounds;

			//Convert the form bounds from parent client coordinates to screen coordinates.
			if (Form.Parent != null)
				WinRect = Form.Parent.RectangleToScreen(WinRect);

			//Retrieve the client rectangle within Form
			Rectangle SrcClientScreenRect = ClientScreenRect;
			//Retrieve form rectangle with respect to screen.
			Rectangle SrcScreenWinRect = WinRect;

			if (m_UseBitBlkMethod == true) {

				//Bring everything within screen display area
				//There is very low probability that ParentControl would be nothing, all we get here is Nothing when form is not loaded.
				Control ParentControl = Form.Parent;
				if (ParentControl != null) {
					Rectangle ParentScreenClientRect = ParentControl.RectangleToScreen(ParentControl.ClientRectangle);
					SrcClientScreenRect = System.Drawing.Rectangle.Intersect(ClientScreenRect, ParentScreenClientRect);
					SrcScreenWinRect = System.Drawing.Rectangle.Intersect(WinRect, ParentScreenClientRect);
				}

				//If screen display area is rectangular rectangle as it has been till PPro9 version of PrintForm,
				//this step is redundent. However, if screen resolution is "virtual", this steps becomes necessary.

				IntPtr hTaskBar = Win32API.FindWindow("Shell_TrayWnd", null);
				if (hTaskBar != System.IntPtr.Zero) {
					Win32API.RECT ObjTaskBarWinRect = new Win32API.RECT();
					Win32API.GetWindowRect(hTaskBar, ref ObjTaskBarWinRect);
					Rectangle TaskBarWinRect = new System.Drawing.Rectangle(ObjTaskBarWinRect.Left, ObjTaskBarWinRect.Top, ObjTaskBarWinRect.Right - ObjTaskBarWinRect.Left, ObjTaskBarWinRect.Bottom - ObjTaskBarWinRect.Top);
					//Now remove task bar from visible area.
					SrcClientScreenRect = Difference(SrcClientScreenRect, TaskBarWinRect);
					SrcScreenWinRect = Difference(SrcScreenWinRect, TaskBarWinRect);
				}
			}

			if (in_ClientOnly == true) {
				if (m_UseBitBlkMethod == true) {
					//Calculate bound rect for printing
					m_BoundRect.X = SrcClientScreenRect.X - ClientScreenRect.X;
					m_BoundRect.Y = SrcClientScreenRect.Y - ClientScreenRect.Y;
					m_BoundRect.Width = SrcClientScreenRect.Width;
					m_BoundRect.Height = SrcClientScreenRect.Height;
				} else {
					//Calculate bound rect for printing
					m_BoundRect.X = SrcClientScreenRect.X - WinRect.X;
					m_BoundRect.Y = SrcClientScreenRect.Y - WinRect.Y;
					m_BoundRect.Width = SrcClientScreenRect.Width;
					m_BoundRect.Height = SrcClientScreenRect.Height;
				}
			} else {
				if (m_UseBitBlkMethod == true) {
					//Create bounding rectangle
					m_BoundRect.X = SrcScreenWinRect.X - ClientScreenRect.X;
					m_BoundRect.Y = SrcScreenWinRect.Y - ClientScreenRect.Y;
					m_BoundRect.Width = SrcScreenWinRect.Width;
					m_BoundRect.Height = SrcScreenWinRect.Height;
				} else {
					m_BoundRect.X = SrcScreenWinRect.X - WinRect.X;
					m_BoundRect.Y = SrcScreenWinRect.Y - WinRect.Y;
					m_BoundRect.Width = SrcScreenWinRect.Width;
					m_BoundRect.Height = SrcScreenWinRect.Height;
				}
			}

			hTargetWnd = in_Form.Handle;
			hScreenDC = Win32API.GetDC(hTargetWnd);
			if (hScreenDC == System.IntPtr.Zero) {
				throw new System.Exception(ResourceManager.GetString("ExceptionStr_GetDC_Unexpected"));
			}

			hMemDC = Win32API.CreateCompatibleDC(hScreenDC);
			if (hMemDC == System.IntPtr.Zero) {
				throw new System.Exception(ResourceManager.GetString("ExceptionStr_CreateCompatibleDC_Unexpected"));
			}

			ObjBmpInfo.biSize = (uint)(System.Runtime.InteropServices.Marshal.SizeOf(ObjBmpInfo));
			ObjBmpInfo.biWidth = in_Form.Width;
			ObjBmpInfo.biHeight = in_Form.Height;
			ObjBmpInfo.biPlanes = 1;
			ObjBmpInfo.biBitCount = 24;
			ObjBmpInfo.biCompression = 0;
			ObjBmpInfo.biSizeImage = 0;
			ObjBmpInfo.biXPelsPerMeter = 0;
			ObjBmpInfo.biYPelsPerMeter = 0;
			ObjBmpInfo.biClrUsed = 0;
			ObjBmpInfo.biClrImportant = 0;

			System.IntPtr pbits = default(System.IntPtr);
			hbmpDIBSection = Win32API.CreateDIBSection(hScreenDC, ref ObjBmpInfo, (uint)Win32API.DIB_RGB_COLORS, ref pbits, System.IntPtr.Zero, 0);
			if (hbmpDIBSection == System.IntPtr.Zero) {
				throw new System.Exception(ResourceManager.GetString("ExceptionStr_CreateDIBSection_Unexpected"));
			}

			hOldBmp = Win32API.SelectObject(hMemDC, hbmpDIBSection);

			retval = Win32API.PatBlt(hMemDC, 0, 0, ObjBmpInfo.biWidth, ObjBmpInfo.biHeight, Win32API.WHITENESS);
			if (m_UseBitBlkMethod == true) {
				retval = Win32API.BitBlt(hMemDC, 0, 0, m_BoundRect.Width, m_BoundRect.Height, hScreenDC, m_BoundRect.X, m_BoundRect.Y, Win32API.SRCCOPY);
				if (retval == 0) {
					throw new System.Exception(ResourceManager.GetString("ExceptionStr_BitBlt_Unexpected"));
				}
			} else {
				//This draws every displayable thing in form into device context given.
				//All effects, colors, scrolls are completely captured.

				Win32API.SendMessage(hTargetWnd, WM_PRINT, hMemDC, Win32API.PRF_CHILDREN + Win32API.PRF_CLIENT + Win32API.PRF_ERASEBKGND + Win32API.PRF_NONCLIENT);
			}

			RetValue = hbmpDIBSection;

		} finally {

			//Some members of this Finally block have no structured exception handling implemented.
			//This decision of not to treat their return values has been made to avoid hogging application with message
			//boxes that get spawned and or get disposed way too fast on top of acutal form image captured that needs to be printed. 
			//If someone creates a LoggingErrPerform type of thing into VBAAL (as lightweight componont or library),
			//porting calls to itmight be a good idea. This is a frariy safe way to rollback changes done to the system. 
			//I am very reluctant in adding Retval checks in every single invokation of GDI32 APIs since no feasibly 
			//sane reason for failure of a method is possible and hence, I do not intend to explainto you.

			//Delete the bitmap that was previously selected into the device context
			if (hOldBmp != System.IntPtr.Zero) {
				retval = Win32API.DeleteObject(hOldBmp);
			}

			//If the handle to the window from the form is not zero, 
			//and the screen device context is not zero, then release 
			//the screen device context.
			if ((hScreenDC != System.IntPtr.Zero & hTargetWnd != System.IntPtr.Zero)) {
				retval = Win32API.ReleaseDC(hTargetWnd, hScreenDC);
			}

			//If the memory device is not zero, then remove the 
			//memory device context.
			if (hMemDC != System.IntPtr.Zero) {
				retval = Win32API.DeleteDC(hMemDC);
			}

			//Restore original AutoScroll position and form sizing as the last step.
			if (m_VisibleClientAreaOnly == false) {
				in_Form.Size = OrigFormSize;
				in_Form.AutoScrollPosition = new Point(-(OrigScrollPosition.X), -(OrigScrollPosition.Y));
			}
		}

		return RetValue;

	}

	/// <summary>
	/// Get the difference between "a" and "b"
	/// </summary>
	///
	/// <param name="a">Target Rectangle</param>
	/// <param name="b">Source Rectangle</param>
	/// <returns>
	/// Returns Rectangle that has been taken out from Given Rectangle.
	/// </returns>
	///	
	private Rectangle Difference(Rectangle a, Rectangle b) {
		Rectangle Intersection = System.Drawing.Rectangle.Intersect(a, b);

		if (!Intersection.IsEmpty) {
			if (Intersection.Top > a.Top)
				a.Height = Intersection.Top - a.Top;
			if (Intersection.Bottom < a.Bottom) {
				a.Height = a.Bottom - Intersection.Bottom;
				a.Y = Intersection.Bottom;
			}
			if (Intersection.Left > a.Left)
				a.Width = Intersection.Left - a.Left;
			if (Intersection.Right < a.Right) {
				a.Width = a.Right - Intersection.Right;
				a.X = Intersection.Right;
			}
		}
		return a;
	}

	/// <summary>
	/// Checks whether the given name can be used as a print file name.
	/// </summary>
	///
	/// <param name="in_FileName">File name to check</param>
	/// <returns>
	/// Returns false if the name is a directory or a device path, otherwise true.
	/// </returns>
	///	
	private bool IsValidFileName(string in_FileName) {
		string TempString = System.IO.Path.GetFullPath(in_FileName);
		if (System.IO.Directory.Exists(TempString)) {
			return false;
			//It is not possible to have WD$ or LTT1 file
		} else if (TempString.StartsWith("\\\\.\\", StringComparison.Ordinal)) {
			return false;
		} else {
			return true;
		}

	}
#endregion

#region Public Properties and Events

	[Browsable(false)]
	public event PrintEventHandler BeginPrint;

	[Browsable(false)]
	public event PrintEventHandler EndPrint;

	[Browsable(false)]
	public event QueryPageSettingsEventHandler QueryPageSettings;

	/// <summary>
	/// Sets file name of document object.
	/// </summary>
	///
	[LocalizableDescription("PropertyDescriptionStr_PrintForm_DocumentName")]
	[Browsable(true)]
	public string DocumentName {
		get { return PrintDoc.DocumentName; }
		set { PrintDoc.DocumentName = value; }
	}

	/// <summary>
	/// Gets and sets PrintDocument's Form.
	/// </summary>
	///
	/// <remarks>
	/// If Component is initialized with Form, IDE sets this property.
	/// </remarks>
	[Browsable(false)]
	public Form Form {
		get {
			if ((m_Form == null) && (Container != null)) {
				foreach (Component ObjCurrentComponent in Container.Components) {
					if (ObjCurrentComponent is Form) {
						m_Form = (Form)ObjCurrentComponent;
						break;
					}
				}
			}
			return m_Form;
		}
		set { m_Form = value; }
	}

	private Form m_Form;


	/// <summary>
	/// Sets where the output will be shown. For example a file, printer or print preview.
	/// </summary>
	/// <remarks>
	/// If not set, the output will be send to the printer
	/// </remarks>
	[Browsable(true)]
	[LocalizableDescription("PropertyDescriptionStr_PrintForm_PrintAction")]
	public PrintAction PrintAction {
		get { return m_PrintAction; }
		set {
			switch (value) {
				case PrintAction.PrintToPrinter:
				case PrintAction.PrintToPreview:
				case PrintAction.PrintToFile:
					m_PrintAction = value;
					break;
				default:
					throw new System.ArgumentOutOfRangeException("value");
			}
		}
	}

	/// <summary>
	/// If PrintAction is set to PrintToFile, PrintFileName specify the name of the file to create
	/// </summary>
	/// <remarks>
	/// This property must be set if the PrintAction property is set to PrintToFile
	/// </remarks>
	[LocalizableDescription("PropertyDescriptionStr_PrintForm_PrintFileName")]
	[Browsable(true)]
	public string PrintFileName {
		get { return m_PrintFileName; }
		set { m_PrintFileName = value; }
	}

	/// <summary>
	/// Provides access to the printer settings of the PrintDocument object on which this
	/// component is based.
	/// </summary>
	/// <remarks>
	/// You get the "Printer settings" objects from this property
	/// </remarks>
	[Browsable(false)]
	public PrinterSettings PrinterSettings {
		get { return PrintDoc.PrinterSettings; }
		set { PrintDoc.PrinterSettings = value; }
	}
#endregion Public Properties and Events

#region Member Declaration

	private const int WM_PRINT = 0x0317;

	private string m_PrintFileName;
	private bool m_UseBitBlkMethod;
	private IntPtr m_hbmpDIBSection = IntPtr.Zero;
	private Rectangle m_BoundRect;
	private bool m_VisibleClientAreaOnly;
	//Control sizes and number of Controls that are visible becomes screwed when we use BitBlt method.
	//It is certain that we need to use BitBlt to avoid limitation of 10 clippingregion per API call.

	private PrintAction m_PrintAction = PrintAction.PrintToPrinter;
	//Indicates action to be performed. 

#endregion Member Declaration

#region Public Enums

	/// <summary>
	/// Enum explaining number of options for Print Function
	/// </summary>
	public enum PrintOption {
		CompatibleModeClientAreaOnly = 0,
		CompatibleModeFullWindow = 1,
		ClientAreaOnly = 2,
		FullWindow = 3,
		Scrollable = 4
	}

#endregion

#region Public Methods

	/// <summary>
	/// Prints the form.
	/// The Form property has to be set to the form to be printed before using this method.
	/// </summary>
	///
	/// <remarks>
	/// This is simply a shortcut method to Print(m_Form, PrintForm.PrintOption.CompatibleModeClientAreaOnly)
	/// </remarks>
	///
	/// <exception cref="System.Exception">Thrown if the Form property is not set</exception>
	///
	public void Print()
	{
		if (Form == null) {
			throw new Exception(ResourceManager.GetString("ExceptionStr_PrintForm_PropertyFormNotSet"));
		}
		Print(Form, PrintOption.CompatibleModeClientAreaOnly);

	}

	/// <summary>
	/// Prints the form.
	/// </summary>
	///
	/// <param name="printForm">Form to be printed. IF this property is not set before printing code is executed, Exception is raised.</param>
	///
	/// <param name="printFormOption">Option indicating how Printing needs to be done.</param>
	///
	/// <remarks>
	/// See PrintForm.PrintOption for a description of the different options avaliable.
	/// </remarks>
	///
	/// <exception cref="System.Exception">Thrown if assigned form is not visible or focused and you are using the CompatibleModeClientAreaOnly or ClientAreaOnly Option.</exception>
	///
	public void Print(Form printForm, PrintOption printFormOption)
	{

		if (printForm == null) {
			throw new ArgumentNullException(ResourceManager.GetString("ExceptionStr_PrintForm_FormParameterInvalid"));
		}

		bool PrintAsListView = true;
		bool PrintVisibleClientAreaOnly = true;
		bool RequireFormShouldBeActive = true;

		switch (printFormOption) {
			case PrintOption.CompatibleModeClientAreaOnly:
			case PrintOption.CompatibleModeFullWindow:
			case PrintOption.ClientAreaOnly:
			case PrintOption.FullWindow:
			case PrintOption.Scrollable:

				if (printFormOption == PrintOption.CompatibleModeFullWindow) {
					PrintAsListView = false;
				} else if (printFormOption == PrintOption.ClientAreaOnly) {
					RequireFormShouldBeActive = false;
				} else if (printFormOption == PrintOption.FullWindow) {
					RequireFormShouldBeActive = false;
					PrintAsListView = false;
				} else if (printFormOption == PrintOption.Scrollable) {
					RequireFormShouldBeActive = false;
					PrintVisibleClientAreaOnly = false;
				}

				if (RequireFormShouldBeActive == true) {
					if ((printForm.Visible == false) | (printForm.ContainsFocus == false)) {
						throw new Exception(ResourceManager.GetString("ExceptionStr_PrintForm_FormNotVisibleOrUnfocused"));
					}
				}

				//Hold Backup of Form.
				Form HoldFormBackup = this.Form;

				this.Form = printForm;

				//No Bit Blt now.
				//The earlier Screen Scraping approach is now replaced by form(client)/control(s) Handle based capturing.
				m_UseBitBlkMethod = false;
				m_VisibleClientAreaOnly = PrintVisibleClientAreaOnly;

				if (RequireFormShouldBeActive == true)
					m_UseBitBlkMethod = true;


				try {
					PrintDispatcher(PrintAsListView);

				} finally {
					//Restore Form.
					this.Form = HoldFormBackup;
				}

				break;
			default:
				throw new System.ArgumentOutOfRangeException("printFormOption");
		}

	}

	#endregion   //Public Methods
}
internal sealed class LocalizableDescriptionAttribute : System.ComponentModel.DescriptionAttribute {
	public LocalizableDescriptionAttribute(string in_ResID) : base(PrintForm.ResourceManager.GetString(in_ResID)) {}
}
}
