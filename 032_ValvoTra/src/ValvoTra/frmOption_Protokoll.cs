/*
 * Shows the 16 protocol rows of the global project in a grid, along with a process-variable
 * address, a folder and one extra flag, and copies the edits back into the project only when OK is
 * pressed. On Load the form translates its texts, fills the picture and DB combo lists and creates
 * the 16 rows. It then copies the project values into the cells and restores column widths and
 * order from an XML settings file. Each checkbox column maps to one 16-bit field of Protok5, where
 * bit n stands for row n and getBit and setBit do the conversion; pictures travel through
 * pictureList into Protok1, and DB choices go into DB_Protokollsegmente. Grid events keep each
 * row's picture cell in step with whether the row has any output, keep MDB and CSV exclusive per
 * row and record the chosen picture number. Closing saves the window state and column layout and
 * may offer to set the project's Proto flag to 1.
 */
using ValvoTra.My;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using System.Xml;
namespace ValvoTra
{
	/// <summary>
	/// Dialog whose controls are created in InitializeComponent; the constructor hooks the form
	/// events and allocates pictureList before that designer code runs.
	/// </summary>
	[DesignerGenerated()]
	public class frmOption_Protokoll : Form
	{
		//Form overrides dispose to clean up the component list.
		[DebuggerNonUserCode()]
		protected override void Dispose(bool disposing)
		{
			try {
				if (disposing && components != null) {
					components.Dispose();
				}
			} finally {
				// Placing the base call in finally means the form is disposed even if disposing
				// the component list throws.
				base.Dispose(disposing);
			}
		}

		//Required by the Windows Form Designer
		private System.ComponentModel.IContainer components;
		/// <summary>
		/// The setter moves the three grid handlers from the old grid to the new one, so the
		/// assignment in InitializeComponent is what connects them; the button properties below
		/// follow the same pattern for their own events.
		/// </summary>
		internal virtual DataGridView dgvProtokoll {
			get { return _dgvProtokoll; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				DataGridViewEditingControlShowingEventHandler EditingControlShowingEventHandler = dgvProtokoll_EditingControlShowing;
				EventHandler CurrentCellDirtyStateChangedEventHandler = dgvProtokoll_CurrentCellDirtyStateChanged;
				DataGridViewCellEventHandler CellContentClickEventHandler = dgvProtokoll_CellContentClick;
				if (_dgvProtokoll != null) {
					_dgvProtokoll.EditingControlShowing -= EditingControlShowingEventHandler;
					_dgvProtokoll.CurrentCellDirtyStateChanged -= CurrentCellDirtyStateChangedEventHandler;
					_dgvProtokoll.CellContentClick -= CellContentClickEventHandler;
				}
				_dgvProtokoll = value;
				if (_dgvProtokoll != null) {
					_dgvProtokoll.EditingControlShowing += EditingControlShowingEventHandler;
					_dgvProtokoll.CurrentCellDirtyStateChanged += CurrentCellDirtyStateChangedEventHandler;
					_dgvProtokoll.CellContentClick += CellContentClickEventHandler;
				}
			}
		}
		private DataGridView _dgvProtokoll;
		internal virtual Button btnFolder {
			get { return _btnFolder; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				EventHandler ClickEventHandler = btnFolder_Click;
				if (_btnFolder != null) {
					_btnFolder.Click -= ClickEventHandler;
				}
				_btnFolder = value;
				if (_btnFolder != null) {
					_btnFolder.Click += ClickEventHandler;
				}
			}
		}
		private Button _btnFolder;
		internal virtual Button btnCancel {
			get { return _btnCancel; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				EventHandler ClickEventHandler = btnCancel_Click;
				if (_btnCancel != null) {
					_btnCancel.Click -= ClickEventHandler;
				}
				_btnCancel = value;
				if (_btnCancel != null) {
					_btnCancel.Click += ClickEventHandler;
				}
			}
		}
		private Button _btnCancel;
		internal virtual Button btnOK {
			get { return _btnOK; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				EventHandler ClickEventHandler = btnOK_Click;
				if (_btnOK != null) {
					_btnOK.Click -= ClickEventHandler;
				}
				_btnOK = value;
				if (_btnOK != null) {
					_btnOK.Click += ClickEventHandler;
				}
			}
		}
		private Button _btnOK;
		internal virtual TextBox txtOrdner {
			get { return _txtOrdner; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _txtOrdner = value; }
		}
		private TextBox _txtOrdner;
		/// <summary>
		/// Left click and right mouse-up are wired separately: the first picks a PV address, the
		/// second offers to clear it.
		/// </summary>
		internal virtual Button btnPVAdr {
			get { return _btnPVAdr; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				MouseEventHandler MouseUpEventHandler = btnPVAdr_MouseUp;
				MouseEventHandler MouseClickEventHandler = btnPVAdr_MouseClick;
				if (_btnPVAdr != null) {
					_btnPVAdr.MouseUp -= MouseUpEventHandler;
					_btnPVAdr.MouseClick -= MouseClickEventHandler;
				}
				_btnPVAdr = value;
				if (_btnPVAdr != null) {
					_btnPVAdr.MouseUp += MouseUpEventHandler;
					_btnPVAdr.MouseClick += MouseClickEventHandler;
				}
			}
		}
		private Button _btnPVAdr;
		internal virtual Label lblOrdner {
			get { return _lblOrdner; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _lblOrdner = value; }
		}
		private Label _lblOrdner;
		internal virtual Label lblPVAddr {
			get { return _lblPVAddr; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _lblPVAddr = value; }
		}
		private Label _lblPVAddr;
		internal virtual CheckBox chkMGD {
			get { return _chkMGD; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _chkMGD = value; }
		}
		private CheckBox _chkMGD;
		internal virtual FolderBrowserDialog fbdFolder {
			get { return _fbdFolder; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _fbdFolder = value; }
		}
		private FolderBrowserDialog _fbdFolder;
		internal virtual DataGridViewComboBoxColumn clmPic {
			get { return _clmPic; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _clmPic = value; }
		}
		private DataGridViewComboBoxColumn _clmPic;
		internal virtual DataGridViewCheckBoxColumn clmASCII {
			get { return _clmASCII; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _clmASCII = value; }
		}
		private DataGridViewCheckBoxColumn _clmASCII;
		internal virtual DataGridViewCheckBoxColumn clmMDB {
			get { return _clmMDB; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _clmMDB = value; }
		}
		private DataGridViewCheckBoxColumn _clmMDB;
		internal virtual DataGridViewCheckBoxColumn clmCSV {
			get { return _clmCSV; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _clmCSV = value; }
		}
		private DataGridViewCheckBoxColumn _clmCSV;
		internal virtual DataGridViewComboBoxColumn clmDB {
			get { return _clmDB; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _clmDB = value; }
		}
		private DataGridViewComboBoxColumn _clmDB;
		internal virtual DataGridViewCheckBoxColumn clmPrinter {
			get { return _clmPrinter; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _clmPrinter = value; }
		}
		private DataGridViewCheckBoxColumn _clmPrinter;
		internal virtual DataGridViewCheckBoxColumn clmUpdate {
			get { return _clmUpdate; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _clmUpdate = value; }
		}
		private DataGridViewCheckBoxColumn _clmUpdate;

		/// <summary>
		/// Picture number for each grid row, 1-based (the stored Protok1 value plus one) and
		/// indexed by row 0 to 15; getProtocolPictures fills it, picking a picture updates it and
		/// setProtocolPictures writes it back.
		/// </summary>
		private short[] pictureList;

		//NOTE: The following procedure is required by the Windows Form Designer
		//It can be modified using the Windows Form Designer.  
		//Do not modify it using the code editor.
		[DebuggerStepThrough()]
		private void InitializeComponent()
		{
			DataGridViewCellStyle DataGridViewCellStyle1 = new DataGridViewCellStyle();
			ComponentResourceManager resources = new ComponentResourceManager(typeof(frmOption_Protokoll));
			this.dgvProtokoll = new DataGridView();
			this.btnFolder = new Button();
			this.btnCancel = new Button();
			this.btnOK = new Button();
			this.txtOrdner = new TextBox();
			this.btnPVAdr = new Button();
			this.lblOrdner = new Label();
			this.lblPVAddr = new Label();
			this.chkMGD = new CheckBox();
			this.fbdFolder = new FolderBrowserDialog();
			this.clmPic = new DataGridViewComboBoxColumn();
			this.clmASCII = new DataGridViewCheckBoxColumn();
			this.clmMDB = new DataGridViewCheckBoxColumn();
			this.clmCSV = new DataGridViewCheckBoxColumn();
			this.clmDB = new DataGridViewComboBoxColumn();
			this.clmPrinter = new DataGridViewCheckBoxColumn();
			this.clmUpdate = new DataGridViewCheckBoxColumn();
			((System.ComponentModel.ISupportInitialize)(this.dgvProtokoll)).BeginInit();
			this.SuspendLayout();
			//
			//dgvProtokoll
			//
			this.dgvProtokoll.AllowUserToAddRows = false;
			this.dgvProtokoll.AllowUserToDeleteRows = false;
			this.dgvProtokoll.AllowUserToOrderColumns = true;
			this.dgvProtokoll.AllowUserToResizeRows = false;
			this.dgvProtokoll.Anchor = ((System.Windows.Forms.AnchorStyles)(AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right));
			this.dgvProtokoll.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.dgvProtokoll.Columns.AddRange(new DataGridViewColumn[] {
				this.clmPic,
				this.clmASCII,
				this.clmMDB,
				this.clmCSV,
				this.clmDB,
				this.clmPrinter,
				this.clmUpdate
			});
			DataGridViewCellStyle1.Alignment = DataGridViewContentAlignment.MiddleLeft;
			DataGridViewCellStyle1.BackColor = SystemColors.Window;
			DataGridViewCellStyle1.Font = new Font("Microsoft Sans Serif", 8.25f, FontStyle.Regular, GraphicsUnit.Point, Conversions.ToByte(0));
			DataGridViewCellStyle1.ForeColor = SystemColors.ControlText;
			DataGridViewCellStyle1.SelectionBackColor = SystemColors.Window;
			DataGridViewCellStyle1.SelectionForeColor = SystemColors.ControlText;
			DataGridViewCellStyle1.WrapMode = DataGridViewTriState.False;
			this.dgvProtokoll.DefaultCellStyle = DataGridViewCellStyle1;
			this.dgvProtokoll.EditMode = DataGridViewEditMode.EditOnEnter;
			this.dgvProtokoll.Location = new Point(9, 9);
			this.dgvProtokoll.MultiSelect = false;
			this.dgvProtokoll.Name = "dgvProtokoll";
			this.dgvProtokoll.RowHeadersWidth = 50;
			this.dgvProtokoll.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing;
			this.dgvProtokoll.SelectionMode = DataGridViewSelectionMode.CellSelect;
			this.dgvProtokoll.Size = new Size(690, 396);
			this.dgvProtokoll.StandardTab = true;
			this.dgvProtokoll.TabIndex = 0;
			//
			//btnFolder
			//
			this.btnFolder.Anchor = ((System.Windows.Forms.AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
			this.btnFolder.Location = new Point(662, 417);
			this.btnFolder.Name = "btnFolder";
			this.btnFolder.Size = new Size(35, 20);
			this.btnFolder.TabIndex = 126;
			this.btnFolder.Text = "...";
			this.btnFolder.UseVisualStyleBackColor = true;
			//
			//btnCancel
			//
			this.btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
			this.btnCancel.Image = My.Resources.Resources.btnCancel_24;
			this.btnCancel.Location = new Point(589, 444);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Size = new Size(108, 29);
			this.btnCancel.TabIndex = 125;
			this.btnCancel.Text = "*btnCancel";
			this.btnCancel.TextAlign = ContentAlignment.MiddleRight;
			this.btnCancel.TextImageRelation = TextImageRelation.ImageBeforeText;
			this.btnCancel.UseVisualStyleBackColor = true;
			//
			//btnOK
			//
			this.btnOK.Anchor = ((System.Windows.Forms.AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
			this.btnOK.Image = My.Resources.Resources.btnOK_24;
			this.btnOK.Location = new Point(474, 444);
			this.btnOK.Name = "btnOK";
			this.btnOK.Size = new Size(108, 29);
			this.btnOK.TabIndex = 124;
			this.btnOK.Text = "*btnOK";
			this.btnOK.TextAlign = ContentAlignment.MiddleRight;
			this.btnOK.TextImageRelation = TextImageRelation.ImageBeforeText;
			this.btnOK.UseVisualStyleBackColor = true;
			//
			//txtOrdner
			//
			this.txtOrdner.Anchor = ((System.Windows.Forms.AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
			this.txtOrdner.Location = new Point(364, 418);
			this.txtOrdner.Name = "txtOrdner";
			this.txtOrdner.Size = new Size(292, 20);
			this.txtOrdner.TabIndex = 123;
			//
			//btnPVAdr
			//
			this.btnPVAdr.Anchor = ((System.Windows.Forms.AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left)));
			this.btnPVAdr.Location = new Point(83, 416);
			this.btnPVAdr.Name = "btnPVAdr";
			this.btnPVAdr.Size = new Size(108, 23);
			this.btnPVAdr.TabIndex = 122;
			this.btnPVAdr.Text = "0/0/0/0";
			this.btnPVAdr.UseVisualStyleBackColor = true;
			//
			//lblOrdner
			//
			this.lblOrdner.Anchor = ((System.Windows.Forms.AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
			this.lblOrdner.AutoSize = true;
			this.lblOrdner.Location = new Point(307, 421);
			this.lblOrdner.Name = "lblOrdner";
			this.lblOrdner.Size = new Size(129, 13);
			this.lblOrdner.TabIndex = 121;
			this.lblOrdner.Text = "*frmOption_Prot_lblOrdner";
			//
			//lblPVAddr
			//
			this.lblPVAddr.Anchor = ((System.Windows.Forms.AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left)));
			this.lblPVAddr.AutoSize = true;
			this.lblPVAddr.Location = new Point(6, 421);
			this.lblPVAddr.Name = "lblPVAddr";
			this.lblPVAddr.Size = new Size(127, 13);
			this.lblPVAddr.TabIndex = 120;
			this.lblPVAddr.Text = "*frmOption_Prot_lblPVAdr";
			//
			//chkMGD
			//
			this.chkMGD.Anchor = ((System.Windows.Forms.AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left)));
			this.chkMGD.AutoSize = true;
			this.chkMGD.Location = new Point(232, 420);
			this.chkMGD.Name = "chkMGD";
			this.chkMGD.Size = new Size(149, 17);
			this.chkMGD.TabIndex = 127;
			this.chkMGD.Tag = "";
			this.chkMGD.Text = "*frmOption_Prot_chkMGD";
			this.chkMGD.UseVisualStyleBackColor = true;
			//
			//clmPic
			//
			this.clmPic.DisplayStyleForCurrentCellOnly = true;
			this.clmPic.HeaderText = "*frmOption_Prot_PROZESSBILD";
			this.clmPic.Name = "clmPic";
			this.clmPic.Width = 250;
			//
			//clmASCII
			//
			this.clmASCII.HeaderText = "*frmOption_Prot_chkASCII";
			this.clmASCII.Name = "clmASCII";
			this.clmASCII.Width = 75;
			//
			//clmMDB
			//
			this.clmMDB.HeaderText = "*frmOption_Prot_chkMDB";
			this.clmMDB.Name = "clmMDB";
			this.clmMDB.Width = 75;
			//
			//clmCSV
			//
			this.clmCSV.HeaderText = "*frmOption_Prot_chkCSV";
			this.clmCSV.Name = "clmCSV";
			this.clmCSV.Width = 75;
			//
			//clmDB
			//
			this.clmDB.DisplayStyleForCurrentCellOnly = true;
			this.clmDB.HeaderText = "*frmOption_Prot_chkDB";
			this.clmDB.Name = "clmDB";
			//
			//clmPrinter
			//
			this.clmPrinter.HeaderText = "*frmOption_Prot_chkPrinter";
			this.clmPrinter.Name = "clmPrinter";
			this.clmPrinter.Width = 75;
			//
			//clmUpdate
			//
			this.clmUpdate.HeaderText = "*frmOption_Prot_chkUpdate";
			this.clmUpdate.Name = "clmUpdate";
			this.clmUpdate.Width = 75;
			//
			//frmOption_Protokoll
			//
			this.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = Color.FromArgb(Conversions.ToInteger(222), Conversions.ToInteger(222), Conversions.ToInteger(222));
			this.ClientSize = new Size(709, 479);
			this.Controls.Add(this.chkMGD);
			this.Controls.Add(this.btnFolder);
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.btnOK);
			this.Controls.Add(this.txtOrdner);
			this.Controls.Add(this.btnPVAdr);
			this.Controls.Add(this.lblOrdner);
			this.Controls.Add(this.lblPVAddr);
			this.Controls.Add(this.dgvProtokoll);
			this.Icon = (Icon)resources.GetObject("$this.Icon");
			this.KeyPreview = true;
			this.Name = "frmOption_Protokoll";
			this.ShowInTaskbar = false;
			this.Text = "*frmOption_Prot";
			((System.ComponentModel.ISupportInitialize)(this.dgvProtokoll)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		/// <summary>
		/// Hooks the form events and gives pictureList one slot per grid row before the controls
		/// exist.
		/// </summary>
		public frmOption_Protokoll()
		{
			this.FormClosing += this.frmOption_Prot_FormClosing;
			this.HelpRequested += this.frmOption_Protokoll_HelpRequested;
			this.KeyUp += this.frmOption_Protokoll_KeyUp;
			this.Load += this.frmOption_Prot_Load;
			pictureList = new short[16];
			InitializeComponent();
		}

		#region private Sub und Functions

		/// <summary>
		/// Runs on every way of closing, whether OK, Cancel or Escape, so window state and column
		/// layout are saved even when the edited settings are discarded.
		/// </summary>
		private void frmOption_Prot_FormClosing(object sender, FormClosingEventArgs e)
		{
			GlobalFile.SaveFormState(this);

			//Einstellungen für Datagridview speichern
			saveCellSettings();

			// This reads the project values, so after OK it sees the PV just stored, and after
			// Cancel it sees the PV stored before; answering Yes sets Proto to 1.
			if (GlobalFile.glbProject.ProtokollPV.BitAnzahl > 0 && GlobalFile.glbProject.Proto == 0) {
				MsgBoxResult MsgAnswer = Interaction.MsgBox(GlobalFile.Language.GetString("*Prot_not_activated") + "\r\n\r\n" + GlobalFile.Language.GetString("*Prot_activate_now"), MsgBoxStyle.Information | MsgBoxStyle.YesNo);
				if (MsgAnswer == MsgBoxResult.Yes) {
					GlobalFile.glbProject.Proto = 1;
				}
			}
		}

		//Interne F1 Help - Aufrufe:
		private void frmOption_Protokoll_HelpRequested(object sender, HelpEventArgs hlpevent)
		{
			GlobalFile.CallHelp(this, 7150);
		}

		private void frmOption_Protokoll_KeyUp(object sender, KeyEventArgs e)
		{
			switch (e.KeyCode) {
				// KeyPreview is set in InitializeComponent, so Escape reaches this handler even
				// while a grid cell or the text box has focus; closing this way discards edits
				// just like Cancel.
				case Keys.Escape:
					Close();
					break;
			}
		}

		private void frmOption_Prot_Load(object sender, EventArgs e)
		{
			// Designer texts starting with an asterisk act as lookup keys; each is replaced by its
			// translation for the form, for every direct child control and for every column
			// header.
			Text = GlobalFile.Language.GetString(Text);
			foreach (Control c in Controls) {
				c.Text = GlobalFile.Language.GetString(c.Text);
			}
			foreach (DataGridViewColumn c in dgvProtokoll.Columns) {
				c.HeaderCell.Value = GlobalFile.Language.GetString(Conversions.ToString(c.HeaderCell.Value));
			}
			List<string> bilder = new List<string>();
			// CompareString treats null as an empty string, so the picture list is built only when
			// the project has a non-empty name; the same kind of test in the loop skips pictures
			// without a background picture.
			if (Operators.CompareString(GlobalFile.glbProject.Projectname, null, false) != 0) {
				for (int i = 0; i <= 9998; i++) {
					// Only the first 256 pictures (index 0..255) that have a background picture
					// are offered, matching the byte range stored in Protok1. The label format
					// "0000 name" is parsed back in dgvProtokoll_CurrentCellDirtyStateChanged.
					if (Operators.CompareString(GlobalFile.glbProject.BildBackgroundPicture[i], null, false) != 0 && i <= 255) {
						// The label number is one higher than the array index: for i = 4 and
						// BildNamen[4] = "Tank" the item is "0005 Tank".
						string temp = Strings.Format(i + 1, "0000") + " " + GlobalFile.glbProject.BildNamen[i];
						if (Operators.CompareString(temp, string.Empty, false) != 0)
							bilder.Add(temp);
					}
				}
			}

			//DB-Objekte
			GetDBConnections();

			//Wegen NC und CALROZO.NET Compact+ muss die Spalte clmMDB unsichtbar gemacht werden
			if (GlobalFile.glbProject.CALROZOVersion == CALROZO_Version.CALROZO_DotNetCompactPlus) {
				// The column is only hidden; its cells still exist, so load and store go on
				// handling the MDB bits.
				if (dgvProtokoll.Columns["clmMDB"] != null) {
					dgvProtokoll.Columns["clmMDB"].Visible = false;
				}
				// The flag is still loaded into and saved from the disabled checkbox.
				chkMGD.Enabled = false;
			}

			//DB-Objekte
			if (GlobalFile.glbProject.CALROZOVersion == CALROZO_Version.CALROZO_DotNetPro || GlobalFile.glbProject.CALROZOVersion == CALROZO_Version.CALROZO_DotNetCompactPlus || GlobalFile.glbProject.CALROZOVersion == CALROZO_Version.CALROZO_DotNet_Server || GlobalFile.glbProject.CALROZOVersion == CALROZO_Version.CALROZO_DotNet_Embedded_C) {
				// The DB column is shown only for the four listed versions; setDB still builds
				// Protok5[6] from its cells while it is hidden.
				dgvProtokoll.Columns["clmDB"].Visible = true;
			} else {
				dgvProtokoll.Columns["clmDB"].Visible = false;
			}

			//Protokolle mit Vorgaben füllen (die Bilder vor den Zeilen, wie die DB-Objekte: Mono gleicht
			// die Auswahl jeder leeren Zelle ab und scheitert daran)
			((DataGridViewComboBoxColumn)dgvProtokoll.Columns[0]).Items.AddRange(bilder.ToArray());
			dgvProtokoll.RowCount = 16;
			for (int i = 0; i <= 15; i++) {
				// Row header n labels row index n-1, which is bit position n in the Protok5 masks.
				dgvProtokoll.Rows[i].HeaderCell.Value = Conversions.ToString(i + 1);
			}
			bilder = null;
			dgvProtokoll.Columns["clmPic"].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
			dgvProtokoll.Columns["clmASCII"].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
			dgvProtokoll.Columns["clmMDB"].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
			dgvProtokoll.Columns["clmCSV"].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
			dgvProtokoll.Columns["clmDB"].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
			dgvProtokoll.Columns["clmPrinter"].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
			dgvProtokoll.Columns["clmUpdate"].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;

			// loadSettings needs the rows and combo items created above; LoadFormState and
			// loadCellSettings come after it, so the stored window and column layout override the
			// designer values.
			loadSettings();

			GlobalFile.LoadFormState(this);

			//Einstellungen für Datagridview laden
			loadCellSettings();

		}

		/// <summary>
		/// Fills the DB column's item list with an empty entry followed by the ToString text of
		/// every non-null project DB connection; getDB later restores only segments found in this
		/// list. Errors are only logged.
		/// </summary>
		private void GetDBConnections()
		{
			try {
				//Die Daten zu Spalte clmDB in dgvProtokoll in der SE - Tabelle Nachrichtenerzeugung einfügen
				DataGridViewComboBoxColumn c = ((DataGridViewComboBoxColumn)dgvProtokoll.Columns["clmDB"]);
				if ((c != null)) {

					//leerer Eintrag soll auch dabei sein!
					c.Items.Add(string.Empty);

					//jetzt noch die Segmente zu DB-Objekten einfügen
					if (GlobalFile.glbProject.dbConnections != null && GlobalFile.glbProject.dbConnections.Count > 0) {
						int j = (GlobalFile.glbProject.dbConnections.Count - 1);
						for (int i = 0; i <= j; i++) {
							if (GlobalFile.glbProject.dbConnections[i] != null) {
								c.Items.Add(GlobalFile.glbProject.dbConnections[i].ToString());
							}
						}
					}

				}
				return;
			} catch (Exception ex) {
				GlobalFile.WriteToErrorLog(ex.ToString());
			}
		}


		private void btnOK_Click(object sender, EventArgs e)
		{
			// The change flag is set on every OK, even when nothing was edited.
			GlobalFile.SetChangeFlag(true);
			storeSettings();

			//Falls die Protokolle Bilder für 3D Slider oder andere Interaktive Steuerelemente verwenden
			//müssen alle Abhängigkeiten neu verdrahtet werden
			if (GlobalFile.frmPictureListe0 != null) {
				GlobalFile.frmPictureListe0.AddProjekt2List();
			}
			if (GlobalFile.frm_ProjectTreeview0 != null) {
				GlobalFile.frm_ProjectTreeview0.VonAussenAktualisieren();
			}
			this.Close();
		}

		private void btnCancel_Click(object sender, EventArgs e)
		{
			this.Close();
		}

		private void btnFolder_Click(object sender, EventArgs e)
		{
			// Only an OK result copies the chosen path; the text box can also be typed into, and
			// storeSettings takes its text as it stands.
			DialogResult qResult = fbdFolder.ShowDialog();
			if (qResult == DialogResult.OK) {
				txtOrdner.Text = fbdFolder.SelectedPath;
			}
		}

		/// <summary>
		/// Column indexes are looked up by name; user reordering changes only DisplayIndex, so
		/// these indexes stay valid.
		/// </summary>
		private void loadSettings()
		{
			//Spaltenindizes holen
			int colPic = dgvProtokoll.Columns["clmPic"].Index;
			int colASCII = dgvProtokoll.Columns["clmASCII"].Index;
			int colMDB = dgvProtokoll.Columns["clmMDB"].Index;
			int colCSV = dgvProtokoll.Columns["clmCSV"].Index;
			int colDB = dgvProtokoll.Columns["clmDB"].Index;
			int colPrint = dgvProtokoll.Columns["clmPrinter"].Index;
			int colUpdate = dgvProtokoll.Columns["clmUpdate"].Index;

			// Protok5[5] holds the checkbox state as 1 or 0; any value other than 1 shows as
			// unchecked.
			if (GlobalFile.glbProject.Protok5[5] == 1) {
				chkMGD.Checked = true;
			} else {
				chkMGD.Checked = false;
			}

			// Pictures are loaded last because getProtocolPictures calls isProtActive, which reads
			// the checkbox and DB cells filled by the calls before it.
			try {
				btnPVAdr.Text = GlobalFile.MakeStringFromPV(GlobalFile.glbProject.ProtokollPV);
				// Trailing blanks are trimmed for the text box, but the folder dialog gets the
				// stored value unchanged.
				txtOrdner.Text = GlobalFile.glbProject.Protok6[0].TrimEnd();
				fbdFolder.SelectedPath = GlobalFile.glbProject.Protok6[0];

				// ASCII
				getASCII(colASCII);

				// MDB
				getMDB(colMDB);

				// CSV
				getCSV(colCSV);

				// DB
				getDB(colDB);

				//Drucker
				getPrinter(colPrint);

				// Update
				getUpdate(colUpdate);

				//Bilder
				getProtocolPictures(colPic);

			} catch (Exception ex) {
				// Any exception shows its full text, and the columns after the failing step are
				// left unloaded.
				Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly);
			}
		}

		/// <summary>
		/// Each set method rebuilds its whole mask from all 16 rows, so rows that are unchecked
		/// clear their bits.
		/// </summary>
		private void storeSettings()
		{
			//Spaltenindizes holen
			int colASCII = dgvProtokoll.Columns["clmASCII"].Index;
			int colMDB = dgvProtokoll.Columns["clmMDB"].Index;
			int colCSV = dgvProtokoll.Columns["clmCSV"].Index;
			int colDB = dgvProtokoll.Columns["clmDB"].Index;
			int colPrint = dgvProtokoll.Columns["clmPrinter"].Index;
			int colUpdate = dgvProtokoll.Columns["clmUpdate"].Index;

			if (chkMGD.Checked) {
				GlobalFile.glbProject.Protok5[5] = 1;
			} else {
				GlobalFile.glbProject.Protok5[5] = 0;
			}

			// Until this point the PV address lives only in the button text; MakePVFromString
			// turns it back into a PV.
			GlobalFile.glbProject.ProtokollPV = GlobalFile.MakePVFromString(btnPVAdr.Text);
			GlobalFile.glbProject.Protok6[0] = txtOrdner.Text;

			// Update
			setUpdate(colUpdate);

			//Drucker
			setPrinter(colPrint);

			// CSV
			setCSV(colCSV);

			// MDB
			setMDB(colMDB);

			// DB
			setDB(colDB);

			// ASCII
			setASCII(colASCII);

			//Bilder
			setProtocolPictures();

			//PV als Variable im VDF einsortieren und am besten auch gleich Namen vergeben:
			if (GlobalFile.glbProject.ProtokollPV.BitAnzahl > 0) {
				// When the PV has bits, its VDF entry is named "PROTOCOLL PV" and its 16 bits "BIT
				// 1" to "BIT 16". Each name is written only if it is empty or
				// VarWiz_OverwriteGlobalnames is set; otherwise existing names stay.
				string globalname = GlobalFile.glbProject.VDF[GlobalFile.glbProject.ProtokollPV.GR, (int)GlobalFile.glbProject.ProtokollPV.PV].GlobalName;
				if (globalname.Length < 1 || GlobalFile.VarWiz_OverwriteGlobalnames || StringType.StrCmp(globalname, null, false) == 0) {
					GlobalFile.glbProject.VDF[GlobalFile.glbProject.ProtokollPV.GR, (int)GlobalFile.glbProject.ProtokollPV.PV].GlobalName = "PROTOCOLL PV";
				}
				for (int i = 0; i <= 15; i++) {
					globalname = GlobalFile.glbProject.VDF[GlobalFile.glbProject.ProtokollPV.GR, (int)GlobalFile.glbProject.ProtokollPV.PV].BitNamen[i];
					if (globalname.Length < 1 || GlobalFile.VarWiz_OverwriteGlobalnames || StringType.StrCmp(globalname, null, false) == 0) {
						GlobalFile.glbProject.VDF[GlobalFile.glbProject.ProtokollPV.GR, (int)GlobalFile.glbProject.ProtokollPV.PV].BitNamen[i] = "BIT " + (i + 1).ToString();
					}
				}
			}

		}

		/// <summary>
		/// Each get method copies one Protok5 mask into a checkbox column, where bit n sets row
		/// n-1. The slots are 0 ASCII, 1 MDB, 2 printer, 3 update and 4 CSV.
		/// </summary>
		private void getUpdate(int colNr)
		{
			// Update
			for (int i = 1; i <= 16; i++) {
				if (getBit(GlobalFile.glbProject.Protok5[3], (short)i)) {
					((DataGridViewCheckBoxCell)dgvProtokoll[colNr, i - 1]).Value = true;
				} else {
					((DataGridViewCheckBoxCell)dgvProtokoll[colNr, i - 1]).Value = false;
				}
			}
		}

		private void getPrinter(int colNr)
		{
			//Drucker
			for (int i = 1; i <= 16; i++) {
				// Same mapping as getUpdate, taken from Protok5[2].
				if (getBit(GlobalFile.glbProject.Protok5[2], (short)i)) {
					((DataGridViewCheckBoxCell)dgvProtokoll[colNr, i - 1]).Value = true;
				} else {
					((DataGridViewCheckBoxCell)dgvProtokoll[colNr, i - 1]).Value = false;
				}
			}
		}

		private void getCSV(int colNr)
		{
			// CSV
			for (int i = 1; i <= 16; i++) {
				if (getBit(GlobalFile.glbProject.Protok5[4], (short)i)) {
					((DataGridViewCheckBoxCell)dgvProtokoll[colNr, i - 1]).Value = true;
				} else {
					((DataGridViewCheckBoxCell)dgvProtokoll[colNr, i - 1]).Value = false;
				}
			}
		}

		private void getMDB(int colNr)
		{
			// MDB
			for (int i = 1; i <= 16; i++) {
				if (getBit(GlobalFile.glbProject.Protok5[1], (short)i)) {
					((DataGridViewCheckBoxCell)dgvProtokoll[colNr, i - 1]).Value = true;
				} else {
					((DataGridViewCheckBoxCell)dgvProtokoll[colNr, i - 1]).Value = false;
				}
			}
		}

		private void getASCII(int colNr)
		{
			// ASCII
			for (int i = 1; i <= 16; i++) {
				if (getBit(GlobalFile.glbProject.Protok5[0], (short)i)) {
					((DataGridViewCheckBoxCell)dgvProtokoll[colNr, i - 1]).Value = true;
				} else {
					((DataGridViewCheckBoxCell)dgvProtokoll[colNr, i - 1]).Value = false;
				}
			}
		}

		/// <summary>
		/// Example: Protok1[2] = 4 gives pictureList[2] = 5, and if row 3 is active and
		/// BildNamen[4] is "Tank", the cell shows "0005 Tank", the same format as the combo items.
		/// </summary>
		private void getProtocolPictures(int colNr)
		{
			//Protokollseiten
			for (int i = 0; i <= 15; i++) {
				pictureList[i] = (short)(GlobalFile.glbProject.Protok1[i] + 1);

				// Wenn das Protokoll aktiv ist, Bildname einsetzen
				if (isProtActive(i)) {
					int PictArrayIndex = pictureList[i] - 1;
					if ((GlobalFile.glbProject.BildNamen[PictArrayIndex] != null) && (GlobalFile.glbProject.BildNamen[PictArrayIndex].Length > 0)) {
						string temp = Strings.Format(PictArrayIndex + 1, "0000") + " " + GlobalFile.glbProject.BildNamen[PictArrayIndex];
						((DataGridViewComboBoxCell)dgvProtokoll[colNr, i]).Value = temp;
					} else {
						((DataGridViewComboBoxCell)dgvProtokoll[colNr, i]).Value = string.Empty;
					}
				} else {
					((DataGridViewComboBoxCell)dgvProtokoll[colNr, i]).Value = string.Empty;
				}
			}
		}

		/// <summary>
		/// A segment is restored only when its row's bit is set in Protok5[6], the segment is
		/// non-empty and it is among the combo items from GetDBConnections; otherwise the cell
		/// stays empty. The colNr &gt; 0 test excludes the picture column at index 0.
		/// </summary>
		private void getDB(int colNr)
		{
			//Protokolle in die entsprechenden Spalten anschließen
			short protActiveDB = GlobalFile.glbProject.Protok5[6];

			try {
				//1. Einstellungen im FB laden
				if (colNr > 0 && colNr < dgvProtokoll.Columns.Count) {
					if (dgvProtokoll.Columns[colNr] is DataGridViewComboBoxColumn) {
						DataGridViewComboBoxColumn cboColumn = (DataGridViewComboBoxColumn)dgvProtokoll.Columns[colNr];

						for (int i = 0; i <= 15; i++) {
							if (getBit(protActiveDB, (short)(i + 1))) {
								string segment = GlobalFile.glbProject.DB_Protokollsegmente[i];
								if ((segment != null) && StringType.StrCmp(segment, string.Empty, false) != 0) {
									if (cboColumn.Items.Contains(segment)) {
										DataGridViewComboBoxCell cboCell = (DataGridViewComboBoxCell)dgvProtokoll[colNr, i];
										cboCell.Value = segment;
										cboCell = null;
									}
								}
							}
						}
						cboColumn = null;
					}
				}
			} catch (Exception ex) {
				GlobalFile.WriteToErrorLog(ex.ToString());
				Interaction.MsgBox(ex.Message, MsgBoxStyle.Exclamation);
			}
		}

		/// <summary>
		/// Example: with rows 1 and 3 checked, setBit(0,1) gives 1 and setBit(1,3) gives 5, which
		/// is stored in Protok5[3]. A cell whose Value is null counts as unchecked.
		/// </summary>
		private void setUpdate(int colNr)
		{
			// Update
			short protActive = 0;
			for (int i = 1; i <= 16; i++) {
				if (Operators.ConditionalCompareObjectEqual(((DataGridViewCheckBoxCell)dgvProtokoll[colNr, i - 1]).Value, true, false)) {
					// The checked cast holds because bits 1 to 15 keep the value at most 32767,
					// and bit 16, set last, yields a value between -32768 and -1.
					protActive = checked((short)setBit(protActive, (short)i));
				}
			}
			GlobalFile.glbProject.Protok5[3] = protActive;
		}

		private void setPrinter(int colNr)
		{
			//Drucker
			short protActive = 0;
			for (int i = 1; i <= 16; i++) {
				if (Operators.ConditionalCompareObjectEqual(((DataGridViewCheckBoxCell)dgvProtokoll[colNr, i - 1]).Value, true, false)) {
					protActive = checked((short)setBit(protActive, (short)i));
				}
			}
			GlobalFile.glbProject.Protok5[2] = protActive;
		}

		private void setCSV(int colNr)
		{
			// CSV
			short protActive = 0;
			for (int i = 1; i <= 16; i++) {
				if (Operators.ConditionalCompareObjectEqual(((DataGridViewCheckBoxCell)dgvProtokoll[colNr, i - 1]).Value, true, false)) {
					protActive = checked((short)setBit(protActive, (short)i));
				}
			}
			GlobalFile.glbProject.Protok5[4] = protActive;
		}

		private void setMDB(int colNr)
		{
			// MDB
			short protActive = 0;
			for (int i = 1; i <= 16; i++) {
				if (Operators.ConditionalCompareObjectEqual(((DataGridViewCheckBoxCell)dgvProtokoll[colNr, i - 1]).Value, true, false)) {
					protActive = checked((short)setBit(protActive, (short)i));
				}
			}
			GlobalFile.glbProject.Protok5[1] = protActive;
		}

		private void setASCII(int colNr)
		{
			// ASCII
			short protActive = 0;
			for (int i = 1; i <= 16; i++) {
				if (Operators.ConditionalCompareObjectEqual(((DataGridViewCheckBoxCell)dgvProtokoll[colNr, i - 1]).Value, true, false)) {
					protActive = checked((short)setBit(protActive, (short)i));
				}
			}
			GlobalFile.glbProject.Protok5[0] = protActive;
		}

		/// <summary>
		/// Writes pictureList back as 0-based bytes; the checked cast throws for any number outside
		/// 1 to 256, which is logged and shown, and the rows after the failing one are not written.
		/// </summary>
		private void setProtocolPictures()
		{
			//Protokollseiten
			try {
				for (int i = 0; i <= 15; i++) {
					GlobalFile.glbProject.Protok1[i] = checked((byte)(pictureList[i] - 1));
				}
			} catch (Exception ex) {
				GlobalFile.WriteToErrorLog(ex.ToString());
				Interaction.MsgBox(ex.Message, MsgBoxStyle.Exclamation);
			}
		}

		/// <summary>
		/// Rows with a non-empty selection get their bit set and their segment text stored; empty
		/// rows clear their segment. Protok5[6] is written after the try, so if the column test
		/// fails or an error occurs, it receives only the bits gathered so far.
		/// </summary>
		private void setDB(int colNr)
		{
			short protActiveDB = 0;
			try {
				//2. Einstellungen holen
				if (colNr > 0 && colNr < dgvProtokoll.Columns.Count) {
					if (dgvProtokoll.Columns[colNr] is DataGridViewComboBoxColumn) {
						//sichtbares Segmentdatenbankelement
						for (int i = 0; i <= 15; i++) {
							DataGridViewComboBoxCell cboCell = ((DataGridViewComboBoxCell)dgvProtokoll[colNr, i]);
							if (cboCell.Value != null && Operators.ConditionalCompareObjectNotEqual(cboCell.Value, string.Empty, false)) {
								protActiveDB = checked((short)setBit(protActiveDB, (short)(i + 1)));
								GlobalFile.glbProject.DB_Protokollsegmente[i] = Conversions.ToString(cboCell.Value);
							} else {
								GlobalFile.glbProject.DB_Protokollsegmente[i] = string.Empty;
							}
							cboCell = null;
						}
					}
				}
			} catch (Exception ex) {
				GlobalFile.WriteToErrorLog(ex.ToString());
				Interaction.MsgBox(ex.Message, MsgBoxStyle.Exclamation);
			}
			GlobalFile.glbProject.Protok5[6] = protActiveDB;
		}



		//Hilfsfunktionen um einzelne Bitwerte in einem Int16-Feld zu setzen bzw. zu holen:
		private int setBit(int val, short pos)
		{
			int result;
			// Bit 16 is the sign bit of a 16-bit value, set by adding -32768 to a non-negative
			// value: 5 becomes -32763, whose low 15 bits are still 5, and an already negative
			// value keeps the bit. Other positions OR in 2 to the power pos-1, so pos 3 adds 4.
			if (pos == 16) {
				if (val >= 0) {
					val = -32768 + val;
				}
			} else {
				val = (int)((long)Math.Round(Math.Pow(2, pos - 1)) | val);
			}
			result = val;
			return result;
		}

		private bool getBit(int val, short pos)
		{
			bool result;
			// Mirror of setBit: bit 16 is read as the sign and other bits by masking with 2 to the
			// power pos-1; getBit(5, 3) is true because 5 AND 4 is 4.
			if (pos == 16) {
				result = (val < 0);
			} else {
				result = ((val & (long)Math.Round(Math.Pow(2, pos - 1))) != 0);
			}
			return result;
		}


		//Spaltenbreite und Displayindex (Spaltenposition) aller DataGridView-Columns im XML - File speichern
		public void saveCellSettings()
		{
			string sFile = null;

			// The settings file sits in SysPath; a backslash is added when the path doesn't
			// already end with the platform separator.
			if (GlobalFile.SysPath.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString())) {
				sFile = GlobalFile.SysPath + "VSettings.xml";
			} else {
				sFile = GlobalFile.SysPath + @"\" + "VSettings.xml";
			}

			XmlDocument xmlDoc = new XmlDocument();
			// With XmlResolver set to null, loading fetches no external DTDs or entities.
			xmlDoc.XmlResolver = null;
			XmlNode xmlRoot = null;
			XmlNode xmlEntry = null;

			try {
				//Falls das XML_File schon existiert, das passende Element suchen

				if (File.Exists(sFile)) {
					xmlDoc.Load(sFile);
					xmlRoot = xmlDoc["ValvoTra_Settings"];

					if ((xmlRoot != null)) {
						xmlEntry = xmlRoot["prot_Settings"];

						if (xmlEntry == null) {
							xmlEntry = xmlRoot.AppendChild(xmlDoc.CreateElement("prot_Settings"));
						} else {
							// Clearing an existing entry makes each save write a fresh set of
							// column nodes instead of appending to the old ones.
							xmlEntry.RemoveAll();
						}
					}
				} else {
					// A missing file is started with a new ValvoTra_Settings root; in an existing
					// file only the prot_Settings section is rewritten.
					XmlNode newElem = xmlDoc.AppendChild(xmlDoc.CreateElement("ValvoTra_Settings"));

					xmlEntry = newElem.AppendChild(xmlDoc.CreateElement("prot_Settings"));

				}

				//jetzt auf der aktuellen BaseEntry alle Dinge speichern
				foreach (DataGridViewColumn c in dgvProtokoll.Columns) {
					// Each column gets an element named after its Name, holding a Width child and
					// an Index child with its DisplayIndex.
					XmlNode xmlColumn = xmlEntry.AppendChild(xmlDoc.CreateElement(c.Name));
					XmlNode xmlChild;

					xmlChild = xmlColumn.AppendChild(xmlDoc.CreateElement("Width"));
					xmlChild.InnerText = c.Width.ToString();

					xmlChild = xmlColumn.AppendChild(xmlDoc.CreateElement("Index"));
					xmlChild.InnerText = c.DisplayIndex.ToString();
				}


				xmlDoc.Save(sFile);
			} catch (UnauthorizedAccessException ex) {
				// Access-denied errors get their own message, all other errors a generic one; both
				// kinds are logged.
				GlobalFile.WriteToErrorLog(ex.ToString());
				Interaction.MsgBox(GlobalFile.Language.GetString("*AccessErrorSettings"), MsgBoxStyle.Exclamation);
			} catch (Exception ex) {
				GlobalFile.WriteToErrorLog(ex.ToString());
				Interaction.MsgBox(GlobalFile.Language.GetString("*UnknownErrorSettings"), MsgBoxStyle.Exclamation);
			}
		}

		//Breite und Index der Spalten aus XML Datei laden und entsprechen zuweisen
		public void loadCellSettings()
		{
			string sFile = null;

			if (GlobalFile.SysPath.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString())) {
				sFile = GlobalFile.SysPath + "VSettings.xml";
			} else {
				sFile = GlobalFile.SysPath + @"\" + "VSettings.xml";
			}
			try {

				if (File.Exists(sFile)) {
					XmlDocument doc = new XmlDocument();
					doc.XmlResolver = null;
					doc.Load(sFile);

					XmlNode xmlRoot = doc["ValvoTra_Settings"];

					if ((xmlRoot != null) && (xmlRoot["prot_Settings"] != null)) {
						XmlNode xmlTableEntry = xmlRoot["prot_Settings"];

						foreach (DataGridViewColumn c in dgvProtokoll.Columns) {
							// A column without a saved entry, or an entry lacking Width or Index,
							// keeps its current value.
							XmlNode xmlEntry = xmlTableEntry[c.Name];
							if (xmlEntry != null) {
								if (xmlEntry["Width"] != null) {
									// Conversion.Val reads the leading number, so "250" gives 250
									// and non-numeric text gives 0.
									c.Width = (int)Math.Round(Conversion.Val(xmlEntry["Width"].InnerText));
								}
								if (xmlEntry["Index"] != null) {
									c.DisplayIndex = (int)Math.Round(Conversion.Val(xmlEntry["Index"].InnerText));
								}
							}
						}
					}
				}
			} catch (UnauthorizedAccessException ex) {
				// Errors are only logged, so a damaged settings file never stops the dialog from
				// opening.
				GlobalFile.WriteToErrorLog(ex.ToString());
			} catch (Exception ex) {
				GlobalFile.WriteToErrorLog(ex.ToString());
			}
		}

		private void dgvProtokoll_CellContentClick(object sender, DataGridViewCellEventArgs e)
		{
			// Checking MDB clears CSV in the same row and checking CSV clears MDB, so at most one
			// of the two is set per row; unchecking either changes nothing.
			if (e.ColumnIndex >= 0 && e.RowIndex >= 0) {
				int colMDB = dgvProtokoll.Columns["clmMDB"].Index;
				int colCSV = dgvProtokoll.Columns["clmCSV"].Index;

				//Wenn also die MDB_Checkbox gecheckt wurde, darf die CSV nicht aktiv sein
				if (e.ColumnIndex == colMDB) {
					// ObjTst returns 0 when the values are equal, so this holds only when the cell
					// now contains true.
					if (ObjectType.ObjTst(dgvProtokoll[e.ColumnIndex, e.RowIndex].Value, true, false) == 0) {
						dgvProtokoll[colCSV, e.RowIndex].Value = false;
					}
					//Wenn also die CSV_Checkbox gecheckt wurde, darf die MDB nicht aktiv sein
				} else if (e.ColumnIndex == colCSV && ObjectType.ObjTst(dgvProtokoll[e.ColumnIndex, e.RowIndex].Value, true, false) == 0) {
					dgvProtokoll[colMDB, e.RowIndex].Value = false;
				}
			}
		}

		private void dgvProtokoll_CurrentCellDirtyStateChanged(object sender, EventArgs e)
		{
			try {
				int letzterSSI = dgvProtokoll.Columns["clmPic"].Index;
				int colDB = dgvProtokoll.Columns["clmDB"].Index;

				if (dgvProtokoll.CurrentCell is DataGridViewCheckBoxCell || dgvProtokoll.CurrentCell.ColumnIndex == colDB) {
					// Committing right away makes the new checkbox or DB value readable by
					// isProtActive now, instead of only when the cell is left.
					dgvProtokoll.CommitEdit(DataGridViewDataErrorContexts.Commit);
					// Any checkbox change, Update included, or a DB change refreshes the picture
					// cell: an active row gets the text from frmPictureListe0.getItemString for
					// its picture number, an inactive row is cleared.
					if (isProtActive(dgvProtokoll.CurrentRow.Index)) {
						dgvProtokoll.CurrentRow.Cells[0].Value = GlobalFile.frmPictureListe0.getItemString(pictureList[dgvProtokoll.CurrentRow.Index]);
					} else {
						dgvProtokoll.CurrentRow.Cells[0].Value = "";
					}
				} else if (dgvProtokoll.CurrentCell is DataGridViewComboBoxCell && dgvProtokoll.CurrentCell.ColumnIndex == letzterSSI) {
					dgvProtokoll.CommitEdit(DataGridViewDataErrorContexts.Commit);
					// The first four characters of the item hold the 1-based picture number, so
					// "0005 Tank" gives pictureList[row] = 5, which setProtocolPictures later
					// saves as Protok1 = 4.
					pictureList[dgvProtokoll.CurrentRow.Index] = (short)Math.Round(Conversion.Val(dgvProtokoll.CurrentCell.Value.ToString().Substring(0, 4)));
				}
			} catch (Exception ex) {
				GlobalFile.WriteToErrorLog(ex.ToString());
				Interaction.MsgBox(ex.Message, MsgBoxStyle.Exclamation);
			}
		}

		/// <summary>
		/// A row counts as active when ASCII, MDB, CSV or printer is checked or a non-empty DB
		/// segment is chosen; the Update column doesn't count.
		/// </summary>
		private bool isProtActive(int nr)
		{
			int colASCII = dgvProtokoll.Columns["clmASCII"].Index;
			int colMDB = dgvProtokoll.Columns["clmMDB"].Index;
			int colCSV = dgvProtokoll.Columns["clmCSV"].Index;
			int colDB = dgvProtokoll.Columns["clmDB"].Index;
			int colPrint = dgvProtokoll.Columns["clmPrinter"].Index;

			if (ObjectType.ObjTst(dgvProtokoll[colASCII, nr].Value, true, false) == 0 || ObjectType.ObjTst(dgvProtokoll[colMDB, nr].Value, true, false) == 0 || ObjectType.ObjTst(dgvProtokoll[colCSV, nr].Value, true, false) == 0 || ObjectType.ObjTst(dgvProtokoll[colPrint, nr].Value, true, false) == 0 || (!(dgvProtokoll[colDB, nr].Value == null) && ObjectType.ObjTst(dgvProtokoll[colDB, nr].Value, string.Empty, false) != 0)) {
				return true;
			} else {
				return false;
			}
		}

		private void dgvProtokoll_EditingControlShowing(object sender, DataGridViewEditingControlShowingEventArgs e)
		{
			// Covers both combo columns, picture and DB, letting their drop-down lists open up to
			// 400 pixels tall.
			if (e.Control is DataGridViewComboBoxEditingControl) {
				((DataGridViewComboBoxEditingControl)e.Control).DropDownHeight = 400;
			}
		}


		private void btnPVAdr_MouseClick(object sender, MouseEventArgs e)
		{
			// Opens frmVDFGruppe on the address parsed from the button text; only an OK result
			// replaces the text with the chosen PV.
			if (e.Button == MouseButtons.Left) {
				frmVDFGruppe ToFrm = new frmVDFGruppe(GlobalFile.MakePVFromString(btnPVAdr.Text), 2);
				if (ToFrm.ShowDialog() == DialogResult.OK) {
					btnPVAdr.Text = GlobalFile.MakeStringFromPV(ToFrm.ActualPV);
				}
			}
		}

		private void btnPVAdr_MouseUp(object sender, MouseEventArgs e)
		{
			// After confirmation the text is reset to "0/0/0/0", the designer default, which
			// storeSettings converts back into a PV.
			if (e.Button == MouseButtons.Right) {
				MsgBoxResult MsgAnswer = Interaction.MsgBox("PV " + GlobalFile.Language.GetString("*confirmDelete"), MsgBoxStyle.Information | MsgBoxStyle.YesNo, "PV " + GlobalFile.Language.GetString("*Delete"));
				if (MsgAnswer == MsgBoxResult.Yes) {
					btnPVAdr.Text = "0/0/0/0";
				}
			}
		}

        #endregion
    }
}
