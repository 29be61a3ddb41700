/*
 * Lets the user browse the items of one OPC server and drag selected grid rows out as
 * semicolon-separated import lines. After the form loads, a one-shot timer calls HoleItems.
 * HoleItems connects through DoBrowse, which builds a branch tree with RecurBrowse for a
 * hierarchical namespace or lists every item in the grid for a flat one. Selecting a tree node
 * moves the server's browse position to that branch and fills the grid with its leaf items, each
 * described by GetItemProps. TheSrv and TheGrp hold the one connection that all these methods
 * share, and FormClosed releases it.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using OPC.Data;
using OPC.Data.Interface;
using System.Drawing;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra {
	/// <summary>
	/// KanalNr must be set before the form is shown, because Load reads the server name from
	/// GlobalFile.glbProject.RemoteName[KanalNr - 1]; if KanalNr is left at 0, that index is -1.
	/// </summary>
	[DesignerGenerated()]
	public class frmOPC_ITEM_LIST : System.Windows.Forms.Form {
		
		//Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
		[System.Diagnostics.DebuggerNonUserCode()]
		protected override void Dispose(bool disposing) {
			// components only receives Timer1, the one component the designer creates with the
			// container, so disposing it also disposes the timer.
			if (disposing && components != null) {
				components.Dispose();
			}
			base.Dispose(disposing);
		}
		
		//Wird vom Windows Form-Designer benötigt.
		private System.ComponentModel.IContainer components;
		
		/// <summary>
		/// Holds the OPC item properties that GetItemProps reads. A field whose property the server
		/// does not offer keeps its default, e.g. ValueType 0 and ScanRate 0.
		/// </summary>
		public struct ItemStruc
		{
			public string ItemID;
			public int ValueType;
			public string Value;
			public int AccessRights;
			public string Description;
			public System.DateTime TimeStamp;
			public double ScanRate;
			public int Quality;
		}
		/// <summary>
		/// 1-based channel number: Load uses KanalNr - 1 as the RemoteName index, and
		/// dgvResults_MouseDown writes it as the last field of each drag line.
		/// </summary>
		private int m_Kanalnr;
		private ListView m_Listview;
		private bool m_GlobalNamenÜberschreiben;
		private bool m_GlobalNamenGenerieren;
		/// <summary>
		/// Set to true only by btnOK_Click; callers read it through Changed after the form closes.
		/// </summary>
		private bool m_Changed;
		/// <summary>
		/// Filled in Load from RemoteName. It is the ProgID that HoleItems passes to DoBrowse, the
		/// prefix GetNameOfTree strips, and the caption restored after browsing.
		/// </summary>
		private string ServerName;
		private string treeviewDoDropData = "";
		private string treeviewSelectedStringFull = "";
		private int m_Modus;
		private ArrayList ls = new ArrayList();
		/// <summary>
		/// At most one search window is kept; Button3_Click makes a new one only when this is null
		/// or already disposed.
		/// </summary>
		private frmSearch m_searchWindow;
		/// <summary>
		/// The single server connection used by browsing, property queries and leaf listing.
		/// DoBrowse creates it on first use, and FormClosed disconnects it and sets it to null.
		/// </summary>
		private OpcServer TheSrv;
		/// <summary>
		/// Group added after the first successful connect; FormClosed removes it before
		/// disconnecting the server.
		/// </summary>
		private OpcGroup TheGrp;
		/// <summary>
		/// RS1, RS2 and RS_Count drive the caption spinner in RecurBrowse: RS1 is the current
		/// second, RS2 is the second last shown, and RS_Count is the spinner step, which moves at
		/// most once per change of the clock's second.
		/// </summary>
		private int RS1 = DateTime.Now.Second;
		private int RS2 = -1;
		private int RS_Count;
		/// <summary>
		/// Text of the tree's root node. DoBrowse sets it to the server ProgID, and
		/// TreeView1_AfterSelect strips it from a node's FullPath to get the branch path.
		/// </summary>
		private string rootname = "root";
		//Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich
		//Sie kann mit dem Windows Form-Designer modifiziert werden.  
		//Verwenden Sie nicht den Code-Editor zur Bearbeitung.
		[System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent() {
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmOPC_ITEM_LIST));
			this.btnOK = new System.Windows.Forms.Button();
			this.btnClose = new System.Windows.Forms.Button();
			this.Button1 = new System.Windows.Forms.Button();
			this.TreeView1 = new System.Windows.Forms.TreeView();
			this.Button3 = new System.Windows.Forms.Button();
			this.dgvResults = new System.Windows.Forms.DataGridView();
			this.Timer1 = new System.Windows.Forms.Timer(this.components);
			this.DataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.DataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.DataGridViewTextBoxColumn3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.DataGridViewTextBoxColumn4 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.ITEMNAME = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.VarType = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.Description = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.Adresse = new System.Windows.Forms.DataGridViewTextBoxColumn();
			((System.ComponentModel.ISupportInitialize)(this.dgvResults)).BeginInit();
			this.SuspendLayout();
			//
			//btnOK
			//
			this.btnOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.btnOK.Image = global::ValvoTra.My.Resources.Resources.btnOK_24;
			this.btnOK.Location = new System.Drawing.Point(497, 424);
			this.btnOK.Name = "btnOK";
			this.btnOK.Size = new System.Drawing.Size(108, 30);
			this.btnOK.TabIndex = 25;
			this.btnOK.Text = "*btnOK";
			this.btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
			this.btnOK.UseVisualStyleBackColor = true;
			//
			//btnClose
			//
			this.btnClose.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnClose.Image = global::ValvoTra.My.Resources.Resources.btnCancel_24;
			this.btnClose.Location = new System.Drawing.Point(611, 424);
			this.btnClose.Name = "btnClose";
			this.btnClose.Size = new System.Drawing.Size(108, 30);
			this.btnClose.TabIndex = 24;
			this.btnClose.Text = "*btnCancel";
			this.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.btnClose.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
			this.btnClose.UseVisualStyleBackColor = true;
			//
			//Button1
			//
			this.Button1.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.Button1.Image = global::ValvoTra.My.Resources.Resources._16x16_Refresh;
			this.Button1.Location = new System.Drawing.Point(6, 424);
			this.Button1.Name = "Button1";
			this.Button1.Size = new System.Drawing.Size(125, 30);
			this.Button1.TabIndex = 26;
			this.Button1.Text = "*btnRefresh";
			this.Button1.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
			this.Button1.UseVisualStyleBackColor = true;
			//
			//TreeView1
			//
			this.TreeView1.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.TreeView1.Location = new System.Drawing.Point(6, 2);
			this.TreeView1.Name = "TreeView1";
			this.TreeView1.Size = new System.Drawing.Size(275, 416);
			this.TreeView1.TabIndex = 28;
			//
			//Button3
			//
			this.Button3.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.Button3.Image = global::ValvoTra.My.Resources.Resources.BINOCULR;
			this.Button3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.Button3.Location = new System.Drawing.Point(287, 428);
			this.Button3.Name = "Button3";
			this.Button3.Size = new System.Drawing.Size(92, 22);
			this.Button3.TabIndex = 41;
			this.Button3.Text = "*Field_Search";
			this.Button3.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.Button3.UseVisualStyleBackColor = true;
			//
			//dgvResults
			//
			this.dgvResults.AllowUserToAddRows = false;
			this.dgvResults.AllowUserToDeleteRows = false;
			this.dgvResults.AllowUserToResizeRows = false;
			this.dgvResults.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.dgvResults.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
			this.ITEMNAME,
			this.VarType,
			this.Description,
			this.Adresse
		});
			this.dgvResults.Location = new System.Drawing.Point(287, 2);
			this.dgvResults.Name = "dgvResults";
			this.dgvResults.ReadOnly = true;
			this.dgvResults.RowHeadersVisible = false;
			this.dgvResults.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
			this.dgvResults.Size = new System.Drawing.Size(440, 416);
			this.dgvResults.TabIndex = 42;
			this.dgvResults.Visible = false;
			//
			//DataGridViewTextBoxColumn1
			//
			this.DataGridViewTextBoxColumn1.HeaderText = "*ITEMNAME";
			this.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1";
			this.DataGridViewTextBoxColumn1.ReadOnly = true;
			this.DataGridViewTextBoxColumn1.Width = 200;
			//
			//DataGridViewTextBoxColumn2
			//
			this.DataGridViewTextBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
			this.DataGridViewTextBoxColumn2.HeaderText = "*Adresse";
			this.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2";
			this.DataGridViewTextBoxColumn2.ReadOnly = true;
			//
			//DataGridViewTextBoxColumn3
			//
			this.DataGridViewTextBoxColumn3.HeaderText = "*VarType";
			this.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3";
			this.DataGridViewTextBoxColumn3.ReadOnly = true;
			this.DataGridViewTextBoxColumn3.Width = 80;
			//
			//DataGridViewTextBoxColumn4
			//
			this.DataGridViewTextBoxColumn4.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
			this.DataGridViewTextBoxColumn4.HeaderText = "*ItemDescription";
			this.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4";
			this.DataGridViewTextBoxColumn4.ReadOnly = true;
			//
			//ITEMNAME
			//
			this.ITEMNAME.HeaderText = "*ITEMNAME";
			this.ITEMNAME.Name = "ITEMNAME";
			this.ITEMNAME.ReadOnly = true;
			this.ITEMNAME.Width = 300;
			//
			//VarType
			//
			this.VarType.HeaderText = "*VarType";
			this.VarType.Name = "VarType";
			this.VarType.ReadOnly = true;
			//
			//Description
			//
			this.Description.HeaderText = "*ItemDescription";
			this.Description.Name = "Description";
			this.Description.ReadOnly = true;
			this.Description.Width = 200;
			//
			//Adresse
			//
			this.Adresse.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
			this.Adresse.HeaderText = "*Scanrate";
			this.Adresse.Name = "Adresse";
			this.Adresse.ReadOnly = true;
			//
			//frmOPC_ITEM_LIST
			//
			this.AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
			this.ClientSize = new System.Drawing.Size(731, 466);
			this.Controls.Add(this.Button3);
			this.Controls.Add(this.TreeView1);
			this.Controls.Add(this.Button1);
			this.Controls.Add(this.btnOK);
			this.Controls.Add(this.btnClose);
			this.Controls.Add(this.dgvResults);
			this.Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
			this.Name = "frmOPC_ITEM_LIST";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "*frmOPC_ITEM_LIST_OLD";
			((System.ComponentModel.ISupportInitialize)(this.dgvResults)).EndInit();
			this.ResumeLayout(false);
		}
		private Button _btnOK;
		/// <summary>
		/// Like the other event-bearing control properties below, the setter unhooks the handler
		/// from the old control and hooks it to the new one. Assigning in InitializeComponent
		/// therefore wires btnOK_Click, and assigning the same control again still leaves one
		/// subscription.
		/// </summary>
		internal virtual Button btnOK {
			get { return _btnOK; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				EventHandler value_Click = new EventHandler(btnOK_Click);
				if (_btnOK != null) {
					_btnOK.Click -= value_Click;
				}
				_btnOK = value;
				if (_btnOK != null) {
					_btnOK.Click += value_Click;
				}
			}
		}
		private Button _btnClose;
		internal virtual Button btnClose {
			get { return _btnClose; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				EventHandler value_Click = new EventHandler(btnClose_Click);
				if (_btnClose != null) {
					_btnClose.Click -= value_Click;
				}
				_btnClose = value;
				if (_btnClose != null) {
					_btnClose.Click += value_Click;
				}
			}
		}
		private Button _Button1;
		internal virtual Button Button1 {
			get { return _Button1; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				EventHandler value_Click = new EventHandler(Button1_Click);
				if (_Button1 != null) {
					_Button1.Click -= value_Click;
				}
				_Button1 = value;
				if (_Button1 != null) {
					_Button1.Click += value_Click;
				}
			}
		}
		private TreeView _TreeView1;
		/// <summary>
		/// Wires MouseMove and AfterSelect. HoleItems passes this control by reference and assigns
		/// it back, which runs this setter again on the same instance.
		/// </summary>
		internal virtual TreeView TreeView1 {
			get { return _TreeView1; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				MouseEventHandler value_MouseMove = new MouseEventHandler(TreeView1_MouseMove);
				TreeViewEventHandler value_AfterSelect = new TreeViewEventHandler(TreeView1_AfterSelect);
				if (_TreeView1 != null) {
					_TreeView1.MouseMove -= value_MouseMove;
					_TreeView1.AfterSelect -= value_AfterSelect;
				}
				_TreeView1 = value;
				if (_TreeView1 != null) {
					_TreeView1.MouseMove += value_MouseMove;
					_TreeView1.AfterSelect += value_AfterSelect;
				}
			}
		}
		private Button _Button3;
		internal virtual Button Button3 {
			get { return _Button3; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				EventHandler value_Click = new EventHandler(Button3_Click);
				if (_Button3 != null) {
					_Button3.Click -= value_Click;
				}
				_Button3 = value;
				if (_Button3 != null) {
					_Button3.Click += value_Click;
				}
			}
		}
		private DataGridView _dgvResults;
		/// <summary>
		/// MouseDown on the grid builds and starts the drag of the selected rows in
		/// dgvResults_MouseDown.
		/// </summary>
		internal virtual DataGridView dgvResults {
			get { return _dgvResults; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				MouseEventHandler value_MouseDown = new MouseEventHandler(dgvResults_MouseDown);
				if (_dgvResults != null) {
					_dgvResults.MouseDown -= value_MouseDown;
				}
				_dgvResults = value;
				if (_dgvResults != null) {
					_dgvResults.MouseDown += value_MouseDown;
				}
			}
		}
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn1;
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn1 {
			get { return _DataGridViewTextBoxColumn1; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				_DataGridViewTextBoxColumn1 = value;
			}
		}
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn2;
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn2 {
			get { return _DataGridViewTextBoxColumn2; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				_DataGridViewTextBoxColumn2 = value;
			}
		}
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn3;
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn3 {
			get { return _DataGridViewTextBoxColumn3; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				_DataGridViewTextBoxColumn3 = value;
			}
		}
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn4;
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn4 {
			get { return _DataGridViewTextBoxColumn4; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				_DataGridViewTextBoxColumn4 = value;
			}
		}
		private DataGridViewTextBoxColumn _ITEMNAME;
		internal virtual DataGridViewTextBoxColumn ITEMNAME {
			get { return _ITEMNAME; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				_ITEMNAME = value;
			}
		}
		private DataGridViewTextBoxColumn _VarType;
		internal virtual DataGridViewTextBoxColumn VarType {
			get { return _VarType; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				_VarType = value;
			}
		}
		private DataGridViewTextBoxColumn _Description;
		internal virtual DataGridViewTextBoxColumn Description {
			get { return _Description; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				_Description = value;
			}
		}
		private DataGridViewTextBoxColumn _Adresse;
		/// <summary>
		/// Despite its name, this is the fourth grid column, headed *Scanrate; both browse paths
		/// write the scan interval label into cell index 3.
		/// </summary>
		internal virtual DataGridViewTextBoxColumn Adresse {
			get { return _Adresse; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				_Adresse = value;
			}
		}
		private Timer _Timer1;
		/// <summary>
		/// Tick runs Timer1_Tick, which disables the timer before loading, so the item list loads
		/// once per enable.
		/// </summary>
		internal virtual Timer Timer1 {
			get { return _Timer1; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				EventHandler value_Tick = new EventHandler(Timer1_Tick);
				if (_Timer1 != null) {
					_Timer1.Tick -= value_Tick;
				}
				_Timer1 = value;
				if (_Timer1 != null) {
					_Timer1.Tick += value_Tick;
				}
			}
		}

		public int KanalNr {
			get { return m_Kanalnr; }
			set { m_Kanalnr = value; }
		}

		public ListView Liste {
			get { return m_Listview; }
			set { m_Listview = value; }
		}

		public bool GlobalNamenÜberschreiben {
			get { return m_GlobalNamenÜberschreiben; }
			set { m_GlobalNamenÜberschreiben = value; }
		}

		/// <summary>
		/// Switching generation off also clears GlobalNamenÜberschreiben, so overwriting can only
		/// stay true while generation is on; switching it on leaves overwriting unchanged.
		/// </summary>
		public bool GlobalNamenGenerieren {
			get { return m_GlobalNamenGenerieren; }
			set {
				m_GlobalNamenGenerieren = value;
				if (!value) {
					GlobalNamenÜberschreiben = false;
				}
			}
		}

		public bool Changed {
			get { return m_Changed; }
			set { m_Changed = value; }
		}

        /// <summary>
        /// The handlers are attached before InitializeComponent runs; this constructor leaves
        /// m_Modus at 0.
        /// </summary>
        public frmOPC_ITEM_LIST()
        {
            //Dieser Aufruf ist für den Windows Form-Designer erforderlich.
            FormClosed += frmOPC_ITEM_LIST_FormClosed;
            Load += frmOPC_ITEM_LIST_Load;
            ResizeEnd += frmOPC_ITEM_LIST_ResizeEnd;
            InitializeComponent();
        }

        /// <summary>
        /// Same as the parameterless constructor, but it also stores Modus in m_Modus before the
        /// controls are built.
        /// </summary>
        public frmOPC_ITEM_LIST(int Modus)
        {
            //Dieser Aufruf ist für den Windows Form-Designer erforderlich.
            FormClosed += frmOPC_ITEM_LIST_FormClosed;
            Load += frmOPC_ITEM_LIST_Load;
            ResizeEnd += frmOPC_ITEM_LIST_ResizeEnd;
            m_Modus = Modus;
            InitializeComponent();
        }

        /// <summary>
        /// btnOK also has DialogResult OK, so a ShowDialog caller gets OK together with Changed =
        /// true.
        /// </summary>
        private void btnOK_Click(object sender, EventArgs e)
        {
            m_Changed = true;
            Close();
        }
        /// <summary>
        /// Removes the group before disconnecting, because the group belongs to the connection.
        /// Each failure is ignored so the next step and the nulling still run, leaving both fields
        /// null.
        /// </summary>
        private void frmOPC_ITEM_LIST_FormClosed(object sender, FormClosedEventArgs e)
        {
            if (TheGrp != null)
            {
                try { TheGrp.Remove(true); }
                catch (Exception ex) { }
                TheGrp = null;
            }
            if (TheSrv != null)
            {
                try { TheSrv.Disconnect(); } catch (Exception ex) { }
                TheSrv = null;
            }
        }

        private void frmOPC_ITEM_LIST_Load(object sender, EventArgs e)
        {
            // Translates the designer's '*' keys. The caption is then replaced by ServerName and
            // passed through the translation again further down.
            GlobalFile.SetLanguageInForm(this);
            this.Text = GlobalFile.Language.GetString(this.Text);

            ColumnHeader[] cLst = {
        	new System.Windows.Forms.ColumnHeader(),
        	new System.Windows.Forms.ColumnHeader(),
        	new System.Windows.Forms.ColumnHeader(),
        	new System.Windows.Forms.ColumnHeader()
          };

            cLst[0].Text = GlobalFile.Language.GetString("*ITEMNAME");
            cLst[0].Width = 300;

            cLst[1].Text = GlobalFile.Language.GetString("*VarType");
            cLst[1].Width = 120;

            cLst[2].Text = GlobalFile.Language.GetString("*ItemDescription");
            cLst[2].Width = 200;

            cLst[3].Text = GlobalFile.Language.GetString("*Scanrate");
            cLst[3].Width = 80;
            cLst[3].TextAlign = System.Windows.Forms.HorizontalAlignment.Right;

            // KanalNr is 1-based: channel 1 reads RemoteName[0], and the result becomes the
            // caption until browsing changes it.
            ServerName = GlobalFile.glbProject.RemoteName[KanalNr - 1];
            this.Text = ServerName;

            GlobalFile.SetLanguageInForm(this);

            // Translates each top-level control's text; grid headers are HeaderCell values rather
            // than control text, so the next loop translates them separately.
            foreach (Control c in this.Controls)
            {
                c.Text = GlobalFile.Language.GetString(c.Text);
            }
            foreach (DataGridViewColumn c in dgvResults.Columns)
            {
                c.HeaderCell.Value = GlobalFile.Language.GetString(Conversions.ToString(c.HeaderCell.Value));
            }

            this.Text = GlobalFile.Language.GetString(this.Text);

            // Starting the browse from the timer lets Load return and the form show before the
            // connect and its 1.5 s wait run. Interval is not set, so the Windows Forms default of
            // 100 ms applies.
            Timer1.Enabled = true;

        }

        /// <summary>
        /// Refresh reruns the whole connect and browse through HoleItems, rebuilding both the tree
        /// and the grid.
        /// </summary>
        private void Button1_Click(object sender, EventArgs e)
        {
            HoleItems();
        }
        /// <summary>
        /// Reads the standard properties of one item ID into an ItemStruc. Each available property
        /// is first fetched as a string into retVal, then converted into its matching field.
        /// </summary>
        private ItemStruc GetItemProps(string Itemid)
        {
            object retVal = default(object);
            ItemStruc rList = default(ItemStruc);
            // Without a connection, the default struct is returned: ItemID is null, ValueType 0 is
            // shown as *VDFAbsolut, and ScanRate 0 is shown as *VDFIntrvl_max.
            if (TheSrv == null) {
                return rList;
            }
            OPCProperty[] avail;
            TheSrv.QueryAvailableProperties(Itemid, out avail);
            if (avail != null) {
                rList.ItemID = Itemid;
                rList.Description = "";
                // Each property is requested on its own through a one-element ID array, so an
                // error result affects only that ID.
                int[] pIDs = new int[1];
                foreach (OPCProperty property in avail) {
                    pIDs[0] = property.PropertyID;
                    // IDs 1–6 and 101 are the OPC DA standard properties for data type, value,
                    // quality, timestamp, access rights, scan rate and description. Both switches
                    // skip any other ID.
                    switch (property.PropertyID) {
                        case 1:
                        case 2:
                        case 3:
                        case 4:
                        case 5:
                        case 6:
                        case 101:
                            try {
                                OPCPropertyData[] values;
                                TheSrv.GetItemProperties(Itemid, pIDs, out values);
                                if (values != null && values[0].Error == 0 && values[0].Data != null) {
                                    // From here on, retVal holds text, so the conversions below
                                    // parse strings rather than native values.
                                    retVal = values[0].Data.ToString();
                                }
                            } catch (Exception ex) {
                                string o = ex.ToString();
                            }
                            break;
                    }
                    try {
                        // Conversion errors are not thrown; the exception text goes into
                        // Description, so a bad property shows up in the grid's description
                        // column.
                        switch (property.PropertyID) {
                            case 1:
                                try {
                                    // ValueType receives the VARIANT type code. The browse
                                    // switches map it to a label index; for example, 5 (VT_R8)
                                    // gives index 5, *VDFREAL.
                                    rList.ValueType = Convert.ToInt32(retVal);
                                } catch (Exception ex) {
                                    rList.Description = ex.ToString();
                                }
                                break;
                            case 2:
                                try {
                                    rList.Value = retVal.ToString();
                                } catch (Exception ex) {
                                    rList.Description = ex.ToString();
                                }
                                break;
                            case 3:
                                try {
                                    // Quality goes through the string form and
                                    // Conversions.ToInteger, so numeric text such as "192" becomes
                                    // 192.
                                    rList.Quality = Convert.ToInt32(Conversions.ToInteger(retVal.ToString()));
                                } catch (Exception ex) {
                                    rList.Description = ex.ToString();
                                }
                                break;
                            case 4:
                                try {
                                    rList.TimeStamp = Convert.ToDateTime(retVal);
                                } catch (Exception ex) {
                                    rList.Description = ex.ToString();
                                }
                                break;
                            case 5:
                                try {
                                    rList.AccessRights = Convert.ToInt32(retVal);
                                } catch (Exception ex) {
                                    rList.Description = ex.ToString();
                                }
                                break;
                            case 6:
                                try {
                                    // ScanRate is the OPC scan rate in milliseconds; for example,
                                    // "1000" becomes 1000.0, which the grid labels
                                    // *VDFIntrvl_1sec.
                                    rList.ScanRate = Convert.ToDouble(retVal);
                                } catch (Exception ex) {
                                    rList.Description = ex.ToString();
                                }
                                break;
                            case 101:
                                try {
                                    // Description from property 101 replaces any error text an
                                    // earlier property wrote in this loop, and an error on a later
                                    // property replaces it in turn.
                                    rList.Description = retVal.ToString();
                                } catch (Exception ex) {
                                    rList.Description = ex.ToString();
                                }
                                break;
                        }
                    } catch (Exception ex) {
                        rList.Description = ex.ToString();
                    }
                }
            }
            return rList;
        }
        /// <summary>
        /// Clears the grid and rebuilds everything for ServerName, with tree and grid hidden and
        /// the tree disabled while DoBrowse runs. Any exception is shown in a message box.
        /// </summary>
        public void HoleItems()
        {
            try
            {
            this.Text = "init " + ServerName + " , please wait..";
            this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
            TreeView1.Enabled = false;
            TreeView1.Visible = false;
            dgvResults.Visible = false;
            dgvResults.Rows.Clear();
            // TreeView1 is a property and cannot be passed by ref, so it goes through a local;
            // writing it back re-runs the setter on the same control.
            TreeView tree = TreeView1;
            DoBrowse(ref tree, ServerName);
            TreeView1 = tree;
            this.Cursor = System.Windows.Forms.Cursors.Default;
            this.Text = ServerName;
            TreeView1.Enabled = true;
            TreeView1.Visible = true;
            dgvResults.Visible = true;
            }
            catch (Exception ex)
            {
                Interaction.MsgBox("Error itemlist \r\n" + ex.ToString());
            }
            // Only UseWaitCursor is reset here, so after the catch path the form's Cursor stays
            // whatever was last assigned.
            this.UseWaitCursor = false;
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            Close();

        }
        /// <summary>
        /// Turns a backslash tree path into a dotted name without the server prefix. For example,
        /// with ServerName "Srv", "Srv\A\B" loses "Srv\" and becomes "A.B".
        /// </summary>
        private string GetNameOfTree(string s)
        {
            // A path equal to ServerName, one character longer, or not starting with it returns ""
            // because there is nothing left to name.
            if (s.Length > 0 && s.StartsWith(ServerName) && s.Length > ServerName.Length + 1)
            {
                s = s.Remove(0, ServerName.Length + 1);
                s = s.Replace("\\", ".");
                return s;
            }
            return "";
        }

        private void TreeView1_AfterSelect(object sender, TreeViewEventArgs e)
        {
            int c = 0;
            // Returns at once while the tree is disabled. This is the case inside HoleItems when
            // DoBrowse selects the root node itself.
            if (!this.TreeView1.Enabled) return;

            try
            {
                string s = e.Node.FullPath;
                if (s == null) { return; }
                if (s.Length < 1) { return; }
                if (TheSrv != null)
                {
                    // The server's browse position is shared state left wherever the last browse
                    // ended, so it is reset to the root and then walked down one branch per path
                    // segment.
                    TheSrv.ChangeBrowsePosition(OPCBROWSEDIRECTION.OPC_BROWSE_TO, "");
                    string rootname = "";
                    if (e.Node.FullPath.Length > this.rootname.Length)
                    {
                        // Example: with rootname "Srv.1" and FullPath "Srv.1\Line1\Pump", removing
                        // the name plus one separator gives "Line1\Pump", so the walk goes down to
                        // Line1 and then to Pump. Selecting the root itself skips the walk and
                        // lists root leaves.
                        rootname = e.Node.FullPath.Substring(this.rootname.Length + 1);
                        foreach (string f in rootname.Split('\\'))
                        {
                            TheSrv.ChangeBrowsePosition(OPCBROWSEDIRECTION.OPC_BROWSE_DOWN, f);
                        }
                    }
                    else rootname = "";
                    dgvResults.Enabled = false;
                    dgvResults.Visible = false;
                    dgvResults.SuspendLayout();
                    dgvResults.Rows.Clear();
                    ArrayList mynevents = new ArrayList();

                    // Lists only the leaves at the current browse position, i.e. the items
                    // directly in the selected branch, not in its sub-branches.
                    TheSrv.Browse(OPCBROWSETYPE.OPC_LEAF, out mynevents);
                    if (mynevents != null && mynevents.Count > 0)
                    {
                        {
                            foreach (string item in mynevents)
                            {
                                TreeNode tNodes = new TreeNode(item, 0, 1);
                                string itemid = "";
                                itemid = TheSrv.GetItemID(item);
                                ItemStruc myInfo = GetItemProps(itemid);
                                dgvResults.Rows.Add();
                                this.dgvResults[0, dgvResults.Rows.Count - 1].Value = itemid;
                                // Label table for the type column; the index chosen below is also
                                // the type code dgvResults_MouseDown later writes by matching
                                // these same labels.
                                string[] s2 ={
							GlobalFile.Language.GetString("*VDFAbsolut"),
							GlobalFile.Language.GetString("*VDFBOOLEAN"),
							GlobalFile.Language.GetString("*VDFByte"),
							GlobalFile.Language.GetString("*VDFINTEGER"),
							GlobalFile.Language.GetString("*VDFDINT"),
							GlobalFile.Language.GetString("*VDFREAL"),
							GlobalFile.Language.GetString("*VDFSTRING"),
							GlobalFile.Language.GetString("*VDFWORD")
						};
                                int cEvt = 0;
                                // Maps the VARIANT type code to a label index. For example, 2
                                // (VT_I2) gives 3, *VDFINTEGER; 11 (VT_BOOL) gives 1; unknown
                                // codes and 0 fall to index 0, *VDFAbsolut.
                                switch (myInfo.ValueType)
                                {
                                    case 1:
                                        //VT_NULL
                                        cEvt = 0;
                                        break;
                                    case 2:
                                        //VT_I2
                                        cEvt = 3;
                                        break;
                                    case 3:
                                        //VT_I4
                                        cEvt = 4;
                                        break;
                                    case 4:
                                    case 5:
                                    case 6:
                                    case 14:
                                        //VT_R4 OR VT_R8 OR VT_CY OR VT_DECIMAL
                                        cEvt = 5;
                                        break;
                                    case 7:
                                    case 8:
                                        //VT_DATE OR VT_BSTR
                                        cEvt = 6;
                                        break;
                                    case 11:
                                        //VT_BOOL
                                        cEvt = 1;
                                        break;
                                    case 16:
                                        //VT_I1
                                        cEvt = 2;
                                        break;
                                    case 17:
                                    case 18:
                                        //VT_UI1 OR VT_UI2
                                        cEvt = 7;
                                        break;
                                    case 19:
                                    case 20:
                                    case 21:
                                        //VT_UI4 OR VT_I8 OR VT_UI8
                                        cEvt = 4;
                                        break;
                                    default:
                                        cEvt = 0;
                                        break;
                                }
                                this.dgvResults[1, dgvResults.Rows.Count - 1].Value = s2[cEvt];
                                this.dgvResults[2, dgvResults.Rows.Count - 1].Value = myInfo.Description;
                                string sUrate = "";
                                // Thresholds in milliseconds pick a label. For example, 750 falls
                                // in [500, 5000) and gets *VDFIntrvl_1sec; exactly 5000 gets
                                // *VDFIntrvl_5sec; 300000 or more gets *VDFIntrvl_5min.
                                if (myInfo.ScanRate < 500)
                                {
                                    sUrate = GlobalFile.Language.GetString("*VDFIntrvl_max");
                                }
                                else if (myInfo.ScanRate < 5000)
                                {
                                    sUrate = GlobalFile.Language.GetString("*VDFIntrvl_1sec");
                                }
                                else if (myInfo.ScanRate < 10000)
                                {
                                    sUrate = GlobalFile.Language.GetString("*VDFIntrvl_5sec");
                                }
                                else if (myInfo.ScanRate < 30000)
                                {
                                    sUrate = GlobalFile.Language.GetString("*VDFIntrvl_10sec");
                                }
                                else if (myInfo.ScanRate < 60000)
                                {
                                    sUrate = GlobalFile.Language.GetString("*VDFIntrvl_30sec");
                                }
                                else if (myInfo.ScanRate < 300000)
                                {
                                    sUrate = GlobalFile.Language.GetString("*VDFIntrvl_1min");
                                }
                                else
                                {
                                    sUrate = GlobalFile.Language.GetString("*VDFIntrvl_5min");
                                }
                                this.dgvResults[3, dgvResults.Rows.Count - 1].Value = sUrate;
                                // c alternates row colours: the first row raises c to 1 and turns
                                // green, the second raises it to 2, turns yellow and resets c to
                                // 0, so rows go green, yellow, green, and so on.
                                if (dgvResults.Rows.Count > 0)
                                {
                                    c += 1;
                                    if (c == 1)
                                    {
                                        for (int t = 0; t <= dgvResults.ColumnCount - 1; t++)
                                        {
                                            dgvResults[t, dgvResults.Rows.Count - 1].Style.BackColor = Color.FromArgb(200, 255, 200);
                                        }
                                    }
                                    else
                                    {
                                        for (int t = 0; t <= dgvResults.ColumnCount - 1; t++)
                                        {
                                            dgvResults[t, dgvResults.Rows.Count - 1].Style.BackColor = Color.FromArgb(255, 255, 200);
                                        }
                                        c = 0;
                                    }
                                }
                            }
                        }
                        mynevents = null;

                        dgvResults.Visible = true;
                    }
                    else
                    {
                        return;
                    }
                }
                // Restores the grid after a successful listing; the layout was suspended above so
                // the rows were added without repainting each one.
                dgvResults.ResumeLayout();
                dgvResults.Enabled = true;
                dgvResults.Visible = true;
            }

            catch (Exception ex)
            {
            }
        }

        private void TreeView1_MouseMove(object sender, MouseEventArgs e)
        {
            try
            {

                if (e.Button == MouseButtons.Left)
                {
                }
            }
            catch (Exception ex)
            {
            }


        }

        /// <summary>
        /// Hides the tree so the grid takes its place and opens the search window on dgvResults.
        /// While an undisposed window exists, further clicks do nothing.
        /// </summary>
        private void Button3_Click(object sender, EventArgs e)
        {
            if (m_searchWindow == null || m_searchWindow.IsDisposed)
            {
                TreeView1.Visible = false;
                dgvResults.Visible = true;
                DataGridView grid = dgvResults;
                // The grid goes by ref through a local for the same reason as TreeView1 in
                // HoleItems; assigning it back reattaches MouseDown on the same control.
                m_searchWindow = new frmSearch(ref grid, false);
                dgvResults = grid;

                m_searchWindow.Show();
            }
        }

        private string px = "";
        /// <summary>
        /// Turns the selected cells' clipboard text into one import line per row and starts a copy
        /// drag with it. Errors abort silently.
        /// </summary>
        private void dgvResults_MouseDown(object sender, MouseEventArgs e)
        {
            try
            {
                if (dgvResults.GetCellCount(DataGridViewElementStates.Selected) > 0)
                {
                    // Get the clipboard object.  
                    DataObject dataObj = dgvResults.GetClipboardContent();
                    // px remembers the last text dragged; pressing again on an unchanged selection
                    // returns before building or dragging anything.
                    if (Operators.CompareString(dataObj.GetText(), px, false) != 0)
                    {
                        px = dataObj.GetText();
                    }
                    else
                    {
                        return;
                    }
                    string s = "";

                    // The clipboard text has rows split by CRLF and cells split by tabs.
                    string[] ss = Strings.Split(px, Microsoft.VisualBasic.Constants.vbCrLf, -1, CompareMethod.Binary);
                    if (ss.Length > 0)
                    {
                        int Cnt = 0;
                        int loopTo = ss.Length - 1;
                        for (Cnt = 0; Cnt <= loopTo; Cnt++)
                        {
                            // Cell 0 is the item ID and cell 1 the localized type label. The label
                            // is matched against the same GetString keys used when filling the
                            // grid, giving back the code 0–7.
                            string[] s2 = Strings.Split(ss[Cnt], Microsoft.VisualBasic.Constants.vbTab, -1, CompareMethod.Binary);
                            if (s2.Length > 0)
                            {
                                // Example: item "A.B" labelled *VDFREAL on channel 3 yields
                                // "VDF_INSERT;OPC;A.B;5;3;" followed by a carriage return. A label
                                // that matches none writes no type field.
                                s = s + "VDF_INSERT;";
                                s = s + "OPC;";
                                s = s + s2[0] + ";";
                                string Typ = s2[1];
                                short proztyp = 0;

                                if (Operators.CompareString(Typ, GlobalFile.Language.GetString("*VDFAbsolut"), false) == 0)
                                {
                                    s = s + "0;";
                                    proztyp = 1;
                                }
                                else if (Operators.CompareString(Typ, GlobalFile.Language.GetString("*VDFBOOLEAN"), false) == 0)
                                {
                                    s = s + "1;";
                                    proztyp = 1;
                                }
                                else if (Operators.CompareString(Typ, GlobalFile.Language.GetString("*VDFByte"), false) == 0)
                                {
                                    s = s + "2;";
                                    proztyp = 1;
                                }
                                else if (Operators.CompareString(Typ, GlobalFile.Language.GetString("*VDFINTEGER"), false) == 0)
                                {
                                    s = s + "3;";
                                    proztyp = 1;
                                }
                                else if (Operators.CompareString(Typ, GlobalFile.Language.GetString("*VDFDINT"), false) == 0)
                                {
                                    s = s + "4;";
                                    proztyp = 2;
                                }
                                else if (Operators.CompareString(Typ, GlobalFile.Language.GetString("*VDFREAL"), false) == 0)
                                {
                                    s = s + "5;";
                                    proztyp = 2;
                                }
                                else if (Operators.CompareString(Typ, GlobalFile.Language.GetString("*VDFSTRING"), false) == 0)
                                {
                                    s = s + "6;";
                                    proztyp = 1;
                                }
                                else if (Operators.CompareString(Typ, GlobalFile.Language.GetString("*VDFWORD"), false) == 0)
                                {
                                    s = s + "7;";
                                    proztyp = 1;
                                }
                                s = s + (KanalNr) + ";";
                                s = s + "\r";
                            }
                        }
                    }
                    if (s.Length > 0)
                    {

                        // The concatenated lines are the drag payload, offered as a string with
                        // Copy as the only allowed effect.
                        dgvResults.DoDragDrop(s, DragDropEffects.Copy);
                    }
                }
            }

            catch (Exception ex)
            {
            }
        }

        /// <summary>
        /// Builds the branch tree depth-first under tnParent from the server's current browse
        /// position. It returns false after a COM or other error, which it has already shown, and
        /// true otherwise.
        /// </summary>
        public bool RecurBrowse(ref TreeNode tnParent, int depth)
        {

            try
            {
                if ((TheSrv == null))
                {
                    return false;
                }
                // Advances the spinner only when the clock's second differs from the last one
                // shown, so deep browsing updates the caption about once per second.
                RS1 = System.DateTime.Now.Second;
                if ((RS2 != RS1))
                {
                    RS2 = RS1;
                    RS_Count = RS_Count + 1;
                    string[] car = { "", "-", @"\", "|", "/", "-", @"\", "|", "/", "-" };
                    string c = " ";
                    if (RS_Count >= 0 && RS_Count < car.Length)
                    {
                        c = car[RS_Count];
                    }
                    // RS_Count runs 1..9 and is reset to 0 after 9, so the shown character cycles
                    // through car[1]..car[9]; car[0] is never shown.
                    switch (RS_Count)
                    {
                        case 9:
                            RS_Count = 0;
                            break;
                    }
                    this.Text = "browsing server...." + c;
                    this.Update();
                }
                ArrayList s = new ArrayList();
                // Only branches are browsed here; leaves are listed in the grid later, per branch,
                // by TreeView1_AfterSelect.
                TheSrv.Browse(OPCBROWSETYPE.OPC_BRANCH, out s);
                if ((s == null))
                {
                    return true;
                }
                if (((s.Count < 1)))
                {
                    return true;
                }
                foreach (string item in s)
                {
                    TreeNode tn = new TreeNode(item, 0, 1);
                    // Down and up must stay paired around the recursion, otherwise the next
                    // sibling would be browsed from inside the previous one.
                    TheSrv.ChangeBrowsePosition(OPCBROWSEDIRECTION.OPC_BROWSE_DOWN, item);
                    RecurBrowse(ref tn, depth + 1);
                    ArrayList itms = new ArrayList();
                    TheSrv.Browse(OPCBROWSETYPE.OPC_LEAF, out itms);
                    if ((itms != null))
                    {
                        if (itms.Count > 0)
                        {
                            foreach (string item2 in itms)
                            {
                                TreeNode tNodes = new TreeNode(item2, 0, 1);
                                string itemid = "";
                                itemid = TheSrv.GetItemID(item2);
                            }
                        }
                        itms = null;
                    }
                    TheSrv.ChangeBrowsePosition(OPCBROWSEDIRECTION.OPC_BROWSE_UP, "");
                    // The child is attached only after its whole subtree is built, so the tree
                    // control receives finished nodes.
                    tnParent.Nodes.Add(tn);
                }
            }
            catch (System.Runtime.InteropServices.COMException ex)
            {
                Interaction.MsgBox(ex.ToString());
                return false;
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.ToString());
                return false;
            }
            return true;
        }

        /// <summary>
        /// Connects to the server named by ServerProgID, fills the tree with its branches and, for
        /// a flat namespace, fills the grid with its items. Returns a boxed bool: false after any
        /// connect or browse error (already shown to the user), true otherwise, including when a
        /// flat server reports no items.
        /// </summary>
        public object DoBrowse(ref TreeView treeOpcItems, string ServerProgID)
        {
            try
            {
                try
                {
                    // An existing server object is reused; if a group exists, the group is removed
                    // and the server disconnected before connecting again.
                    if ((TheSrv == null))
                    {
                        TheSrv = new OpcServer();
                    }
                    else if ((TheGrp != null))
                    {
                        {
                            try
                            {
                                TheGrp.Remove(true);
                                TheSrv.Disconnect();
                            }
                            catch (Exception ex)
                            {
                            }
                        }
                    }
                    TheSrv.Connect(ServerProgID);
                    // Waits 1.5 seconds after connecting before anything else is asked of the
                    // server; this blocks the UI thread for that time.
                    System.Threading.Thread.Sleep(1500);
                    // The root node created below has the same text, so TreeView1_AfterSelect can
                    // strip rootname from any node's FullPath.
                    this.rootname = ServerProgID;
                }
                catch (System.Runtime.InteropServices.COMException agx)
                {
                    Interaction.MsgBox("COM Error Connect to OPC-Server \r\n" + ServerProgID + "\r\n" + agx.ToString());
                    return false;
                }
                catch (Exception agx)
                {
                    Interaction.MsgBox("Error Connect to OPC-Server \r\n" + ServerProgID + "\r\n" + agx.ToString());
                    return false;
                }
                // A group is added only when none is held yet; the condition uses the
                // non-short-circuit &, so both sides are evaluated.
                if ((TheSrv != null & TheGrp == null))
                {
                    TheGrp = TheSrv.AddGroup("CALLARO_OPC_Browser", false, 500);
                }
                string s5 = this.Text;
                this.Text = "wait while browsing.....[" + Strings.ChrW(88) + "]";
                long n1 = System.Environment.TickCount;
                // The namespace type chooses the path: hierarchical fills the tree through
                // RecurBrowse, flat fills the grid directly, and the root node is added in both
                // cases.
                OPCNAMESPACETYPE Organization = TheSrv.QueryOrganization();
                TreeNode tn = new TreeNode(ServerProgID, 0, 1);
                // Clears the old tree before rebuilding; HoleItems has already cleared the grid
                // rows.
                treeOpcItems.Nodes.Clear();
                if ((Organization == OPCNAMESPACETYPE.OPC_NS_HIERARCHIAL))
                {
                    // Starts recursion from the server's root so a refresh does not continue from
                    // the position of an earlier AfterSelect.
                    TheSrv.ChangeBrowsePosition(OPCBROWSEDIRECTION.OPC_BROWSE_TO, "");
                    RecurBrowse(ref tn, 1);
                }
                if ((Organization == OPCNAMESPACETYPE.OPC_NS_FLAT))
                {
                    int c = 0;
                    this.Text = "browsing server...." + ServerProgID;
                    this.Update();
                    ArrayList mynevents = new ArrayList();
                    // A flat namespace has no branches, so every item comes back in one list and
                    // goes straight into the grid.
                    TheSrv.Browse(OPCBROWSETYPE.OPC_FLAT, out mynevents);
                    if ((mynevents == null))
                    {
                        return true;
                    }
                    if (((mynevents.Count < 1)))
                    {
                        return true;
                    }
                    string[] s2 ={
				GlobalFile.Language.GetString("*VDFAbsolut"),
				GlobalFile.Language.GetString("*VDFBOOLEAN"),
				GlobalFile.Language.GetString("*VDFByte"),
				GlobalFile.Language.GetString("*VDFINTEGER"),
				GlobalFile.Language.GetString("*VDFDINT"),
				GlobalFile.Language.GetString("*VDFREAL"),
				GlobalFile.Language.GetString("*VDFSTRING"),
				GlobalFile.Language.GetString("*VDFWORD")
				};

                    // Same row building as TreeView1_AfterSelect: item ID, type label, description
                    // and scan interval label, with alternating row colours.
                    foreach (string item in mynevents)
                    {
                        TreeNode tNodes = new TreeNode(item, 0, 1);
                        string itemid = "";
                        itemid = TheSrv.GetItemID(item);
                        ItemStruc myInfo;
                        myInfo = GetItemProps(itemid);
                        dgvResults.Rows.Add();
                        this.dgvResults[0, dgvResults.Rows.Count - 1].Value = itemid;
                        int cEvt = 0;
                        switch (myInfo.ValueType)
                        {
                            case 1:
                                //VT_NULL
                                cEvt = 0;
                                break;
                            case 2:
                                //VT_I2
                                cEvt = 3;
                                break;
                            case 3:
                                //VT_I4
                                cEvt = 4;
                                break;
                            case 4:
                            case 5:
                            case 6:
                            case 14:
                                //VT_R4 OR VT_R8 OR VT_CY OR VT_DECIMAL
                                cEvt = 5;
                                break;
                            case 7:
                            case 8:
                                //VT_DATE OR VT_BSTR
                                cEvt = 6;
                                break;
                            case 11:
                                //VT_BOOL
                                cEvt = 1;
                                break;
                            case 16:
                                //VT_I1
                                cEvt = 2;
                                break;
                            case 17:
                            case 18:
                                //VT_UI1 OR VT_UI2
                                cEvt = 7;
                                break;
                            case 19:
                            case 20:
                            case 21:
                                //VT_UI4 OR VT_I8 OR VT_UI8
                                cEvt = 4;
                                break;
                            default:
                                cEvt = 0;
                                break;

                        }
                        this.dgvResults[1, dgvResults.Rows.Count - 1].Value = s2[cEvt];
                        this.dgvResults[2, dgvResults.Rows.Count - 1].Value = myInfo.Description;
                        string sUrate = "";
                        if (myInfo.ScanRate < 500)
                        {
                            sUrate = GlobalFile.Language.GetString("*VDFIntrvl_max");
                        }
                        else if (myInfo.ScanRate < 5000)
                        {
                            sUrate = GlobalFile.Language.GetString("*VDFIntrvl_1sec");
                        }
                        else if (myInfo.ScanRate < 10000)
                        {
                            sUrate = GlobalFile.Language.GetString("*VDFIntrvl_5sec");
                        }
                        else if (myInfo.ScanRate < 30000)
                        {
                            sUrate = GlobalFile.Language.GetString("*VDFIntrvl_10sec");
                        }
                        else if (myInfo.ScanRate < 60000)
                        {
                            sUrate = GlobalFile.Language.GetString("*VDFIntrvl_30sec");
                        }
                        else if (myInfo.ScanRate < 300000)
                        {
                            sUrate = GlobalFile.Language.GetString("*VDFIntrvl_1min");
                        }
                        else
                        {
                            sUrate = GlobalFile.Language.GetString("*VDFIntrvl_5min");
                        }
                        this.dgvResults[3, dgvResults.Rows.Count - 1].Value = sUrate;
                        if (dgvResults.Rows.Count > 0)
                        {
                            c = c + 1;
                            if (c == 1)
                            {
                                for (int t = 0; t <= dgvResults.ColumnCount - 1; t++)
                                {
                                    dgvResults[t, dgvResults.Rows.Count - 1].Style.BackColor = Color.FromArgb(200, 255, 200);
                                }
                            }
                            else
                            {
                                for (int t = 0; t <= dgvResults.ColumnCount - 1; t++)
                                {
                                    dgvResults[t, dgvResults.Rows.Count - 1].Style.BackColor = Color.FromArgb(255, 255, 200);
                                }
                                c = 0;
                            }
                        }
                    }
                    mynevents = null;
                    this.dgvResults.Visible = true;
                    this.dgvResults.ResumeLayout();
                    this.dgvResults.Enabled = true;
                    this.dgvResults.Visible = true;
                }
                // In the flat case, the root node is added with no children.
                treeOpcItems.Nodes.Add(tn);
                tn.Expand();
                tn.EnsureVisible();
                // If selecting the root raises AfterSelect here, that handler returns at once,
                // because the tree is still disabled when called from HoleItems.
                treeOpcItems.SelectedNode = tn;
                treeOpcItems.Enabled = true;
                treeOpcItems.Visible = true;
                long n2 = System.Environment.TickCount;
                this.Text = ServerName + " , " + RS_Count + " items";
            }
            catch (System.Runtime.InteropServices.COMException caz)
            {
                Interaction.MsgBox(caz.ToString());
                return false;
            }
            catch (Exception caz)
            {
                Interaction.MsgBox(caz.ToString());
                return false;
            }
            finally
            {
            }
            return true;
        }

        /// <summary>
        /// Keeps the grid 5 px right of the tree, 10 px inside the form's right edge and as tall as
        /// the tree. Hiding and re-showing it forces a full repaint.
        /// </summary>
        private void frmOPC_ITEM_LIST_ResizeEnd(object sender, EventArgs e)
        {
            dgvResults.Left = TreeView1.Left + TreeView1.Width + 5;
            dgvResults.Width = this.Width - dgvResults.Left - 10;
            dgvResults.Height = TreeView1.Height;
            dgvResults.Visible = false;
            dgvResults.Refresh();
            dgvResults.Update();
            dgvResults.Visible = true;
        }

        /// <summary>
        /// Disabling first keeps the timer from firing again while HoleItems blocks, so Load's
        /// single enable triggers one browse.
        /// </summary>
        private void Timer1_Tick(object sender, EventArgs e)
        {
            Timer1.Enabled = false;
            HoleItems();
        }
    }
}
