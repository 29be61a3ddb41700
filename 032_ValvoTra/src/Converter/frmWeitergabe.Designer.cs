namespace Converter
{
	public partial class frmWeitergabe : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.ProgressBar pb;
		private WinFormsEx.BackgroundWorker bw;
		private System.Windows.Forms.Button btnClose;
		private string m_ProjektOrdner = "";
		private string m_Zielpfad = "";

		private bool m_CALROZOStarten = false;
		private bool m_FrageCALROZOStarten = true;
		private ICSharpCode.SharpZipLib.Checksums.Crc32 m_crc =
			new ICSharpCode.SharpZipLib.Checksums.Crc32();

		private System.Collections.Hashtable m_htCrc = new System.Collections.Hashtable();
		private System.Collections.Hashtable m_htCrcNew = new System.Collections.Hashtable();
		private int m_filesCopied = 0;
		private bool m_CALROZOKopieren = false;
		private System.ComponentModel.Container components = null;
		private bool m_initSuccess = false;

		public frmWeitergabe(string ProjektOrdner, string Zielpfad, bool CALROZOKopieren,
							bool CALROZOStarten, bool FrageCALROZOStarten)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
			
			m_CALROZOKopieren = CALROZOKopieren;

			m_ProjektOrdner = ProjektOrdner;
			m_Zielpfad = Zielpfad;
			m_CALROZOStarten = CALROZOStarten;
			m_FrageCALROZOStarten = FrageCALROZOStarten;
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(frmWeitergabe));
			this.pb = new System.Windows.Forms.ProgressBar();
			this.label1 = new System.Windows.Forms.Label();
			this.bw = new WinFormsEx.BackgroundWorker();
			this.btnClose = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// pb
			// 
			this.pb.Location = new System.Drawing.Point(22, 88);
			this.pb.Name = "pb";
			this.pb.Size = new System.Drawing.Size(248, 24);
			this.pb.TabIndex = 0;
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(26, 16);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(240, 56);
			this.label1.TabIndex = 1;
			this.label1.Text = "Projektdateien werden an Windows CE-Gerät weitergegeben...";
			this.label1.TextAlign = System.Drawing.ContentAlignment.TopCenter;
			// 
			// bw
			// 
			this.bw.WorkerReportsProgress = true;
			this.bw.WorkerSupportsCancellation = false;
			this.bw.DoWork += new WinFormsEx.DoWorkEventHandler(this.bw_DoWork);
			this.bw.RunWorkerCompleted += new WinFormsEx.RunWorkerCompletedEventHandler(this.bw_RunWorkerCompleted);
			this.bw.ProgressChanged += new WinFormsEx.ProgressChangedEventHandler(this.bw_ProgressChanged);
			// 
			// btnClose
			// 
			this.btnClose.Enabled = false;
			this.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.btnClose.Location = new System.Drawing.Point(94, 120);
			this.btnClose.Name = "btnClose";
			this.btnClose.Size = new System.Drawing.Size(104, 24);
			this.btnClose.TabIndex = 2;
			this.btnClose.Text = "&Schließen";
			this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
			// 
			// frmWeitergabe
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(292, 150);
			this.Controls.Add(this.btnClose);
			this.Controls.Add(this.label1);
			this.Controls.Add(this.pb);
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "frmWeitergabe";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Projekt weitergeben";
			this.Load += new System.EventHandler(this.frmWeitergabe_Load);
			this.ResumeLayout(false);
		}
		#endregion

		#region DataBlocks Copy
		/// <summary>
		/// DataBlocks Copy
		/// </summary>
		public void Copy(int filesCopied, int fileCount, string SourcePath, string DestinationPath, bool Overwrite)
		{
			Copy((decimal)filesCopied, (decimal)fileCount, new System.IO.DirectoryInfo(SourcePath.Trim()),
				new System.IO.DirectoryInfo(DestinationPath.Trim()),
				null, null, Overwrite);
		}

		/// <summary>
		/// DataBlocks Copy
		/// </summary>
		public void Copy(int filesCopied, int fileCount, string SourcePath, string DestinationPath, string SourceFileFilter, bool Overwrite)
		{
			Copy((decimal)filesCopied, (decimal)fileCount, new System.IO.DirectoryInfo(SourcePath.Trim()),
				new System.IO.DirectoryInfo(DestinationPath.Trim()),
				null, SourceFileFilter, Overwrite);
		}

		/// <summary>
		/// DataBlocks Copy
		/// </summary>
		public void Copy(int filesCopied, int fileCount, string SourcePath, string DestinationPath, string SourceDirectoryFilter, string SourceFileFilter, bool Overwrite)
		{
			Copy((decimal)filesCopied, (decimal)fileCount, new System.IO.DirectoryInfo(SourcePath.Trim()),
				new System.IO.DirectoryInfo(DestinationPath.Trim()),
				SourceDirectoryFilter, SourceFileFilter, Overwrite);
		}

		/// <summary>
		/// DataBlocks Copy
		/// </summary>
		public void Copy(int filesCopied, int fileCount, System.IO.DirectoryInfo SourceDirectory, System.IO.DirectoryInfo DestinationDirectory, bool Overwrite)
		{
			Copy((decimal)filesCopied, (decimal)fileCount, SourceDirectory, DestinationDirectory, null, null, Overwrite);
		}

		/// <summary>
		/// DataBlocks Copy
		/// </summary>
		public void Copy(int filesCopied, int fileCount, System.IO.DirectoryInfo SourceDirectory, System.IO.DirectoryInfo DestinationDirectory, string SourceFileFilter, bool Overwrite)
		{
			Copy((decimal)filesCopied, (decimal)fileCount, SourceDirectory, DestinationDirectory, null, SourceFileFilter, Overwrite);
		}

		#endregion
		
		
		private void bw_ProgressChanged(object sender, WinFormsEx.ProgressChangedEventArgs e)
		{
			pb.Value = e.ProgressPercentage;
			pb.Update();
		}

		private void thr_RapiInit()
		{
			try
			{
				int hr = 0;
				YaoDurant.Win32.Rapi.RAPIINIT rapiInit = new YaoDurant.Win32.Rapi.RAPIINIT();
				rapiInit.cbSize = System.Runtime.InteropServices.Marshal.SizeOf(rapiInit);
				rapiInit.heRapiInit = System.IntPtr.Zero;
				rapiInit.hrRapiInit = 0;
				hr = YaoDurant.Win32.Rapi.CeRapiInitEx(ref rapiInit);
				if (hr == (int)YaoDurant.Win32.HResult.S_OK)
				{
					YaoDurant.Win32.Rapi.CEOSVERSIONINFO rapiInfo = new YaoDurant.Win32.Rapi.CEOSVERSIONINFO();
					if(YaoDurant.Win32.Rapi.CeGetVersionEx(ref rapiInfo) == 0) {m_initSuccess = false;}
					else {m_initSuccess = true;}
				}
			}
			catch(System.Exception)
			{
			}
		}

		private void bw_RunWorkerCompleted(object sender, WinFormsEx.RunWorkerCompletedEventArgs e)
		{
			btnClose.Enabled = true;
		}

		private void frmWeitergabe_Load(object sender, System.EventArgs e)
		{
			bw.RunWorkerAsync();
		}

		private void btnClose_Click(object sender, System.EventArgs e)
		{
			this.Close();
		}
	}
}
