/*
 * Imports variable definitions from a project folder on disk and lists them in a grid from which
 * rows can be dragged out as semicolon-separated text. TextBox1 holds the folder, and
 * TextBox1_TextChanged enables Button1 only when the folder has an ombstx\offline subfolder.
 * Button1_Click reads the dBASE tables through cDBASE, parses the declaration text stored in memo
 * records, and derives a DB byte or bit address for each member. It then merges entries from every
 * YDBS\*\SYMLIST.DBF and fills the grid from one SortedList whose numeric keys set the row order.
 * dgvResults_MouseDown turns the selected rows into drag text, and it remembers the last text in
 * m_clipboardS7Var so that repeated presses on the same selection start no drag.
 */
using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Collections;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace ValvoTra
{
	[DesignerGenerated()]
	public class Frm_S7_TextImport : System.Windows.Forms.Form
	{

		//Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
		[System.Diagnostics.DebuggerNonUserCode()]
		protected override void Dispose(bool disposing)
		{
			// The designer container owns components that were added at design time, so it is
			// disposed only on an explicit Dispose and not when a finalizer runs.
			if (disposing && components != null)
			{
				components.Dispose();
			}
			// The base class then disposes the controls and releases the window handle.
			base.Dispose(disposing);
		}

 
		public struct Dao_FeldTyp
		{
			public string Name;
			public int Type;
			public bool Autoincrement;
			public int Length;
			public int FeldNR;
		}
		/// <summary>
		/// One grid row: the display name, the address text (such as "DB.5.DBW2" or "M10.3"), the
		/// type name and the comment.
		/// </summary>
		public struct S7Var
		{
			public string Name;
			public string Adresse;
			public string Typ;
			public string Comment;
		}

		private DAO.Database dbDatBankName;

		private DAO.TableDef tdfDBTabelle;

		private DAO.Workspace wspArbBereich;

		private DAO.Recordset rsDatensZeiger;

		private DAO.PrivDBEngine priDBEng;

		private DAO.Field fldLoop;

		private string sTabelName;
		/// <summary>
		/// The number of commas in the lines below has no effect here.
		/// </summary>
		private int iMGDB;

		/// <summary>
		/// Holds the text of the last drag that was built. An identical selection on the next mouse
		/// press is ignored, so no drag starts.
		/// </summary>
		private string m_clipboardS7Var = "";

		//=======================================================
		//Erforderlich für den Windows Form-Designer
		//=======================================================
		private System.ComponentModel.IContainer components;

		public Frm_S7_TextImport()
		{
			// The Load handler is attached before InitializeComponent runs, so it is in place
			// before the form can be shown.
			Load += Frm_S7_TextImport_Load;
			InitializeComponent();
		}
		/// <summary>
		/// Holds the single search window that Button3 opens. It is replaced only once that window
		/// has been disposed.
		/// </summary>
		private frmSearch m_searchWindow;

		//WICHTIG: Die folgende Prozedur ist für den Windows Form-Designer erforderlich
		//Sie kann mit dem Windows Form-Designer modifiziert werden.  
		//Verwenden Sie nicht den Code-Editor zur Bearbeitung.
		[System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent()
		{
            this.Button1 = new System.Windows.Forms.Button();
            this.Button2 = new System.Windows.Forms.Button();
            this.TextBox1 = new System.Windows.Forms.TextBox();
            this.FolderBrowserDialog1 = new System.Windows.Forms.FolderBrowserDialog();
            this.dgvResults = new System.Windows.Forms.DataGridView();
            this.ITEMNAME = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Adresse = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.VarType = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Description = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.btnCancel = new System.Windows.Forms.Button();
            this.chkUseAdress = new System.Windows.Forms.CheckBox();
            this.chkUseComments = new System.Windows.Forms.CheckBox();
            this.Button3 = new System.Windows.Forms.Button();
            this.DataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumn4 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            ((System.ComponentModel.ISupportInitialize)(this.dgvResults)).BeginInit();
            this.SuspendLayout();
            // 
            // Button1
            // 
            this.Button1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.Button1.Enabled = false;
            this.Button1.Image = global::ValvoTra.My.Resources.Resources._16x16_Refresh;
            this.Button1.Location = new System.Drawing.Point(578, 515);
            this.Button1.Name = "Button1";
            this.Button1.Size = new System.Drawing.Size(100, 29);
            this.Button1.TabIndex = 29;
            this.Button1.Text = "*frmOption_HTML_btnUpdate";
            this.Button1.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.Button1.UseVisualStyleBackColor = true;
            // 
            // Button2
            // 
            this.Button2.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.Button2.Location = new System.Drawing.Point(542, 515);
            this.Button2.Name = "Button2";
            this.Button2.Size = new System.Drawing.Size(31, 23);
            this.Button2.TabIndex = 30;
            this.Button2.Text = "...";
            this.Button2.UseVisualStyleBackColor = true;
            // 
            // TextBox1
            // 
            this.TextBox1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.TextBox1.Location = new System.Drawing.Point(12, 515);
            this.TextBox1.Name = "TextBox1";
            this.TextBox1.Size = new System.Drawing.Size(515, 20);
            this.TextBox1.TabIndex = 31;
            // 
            // dgvResults
            // 
            this.dgvResults.AllowUserToAddRows = false;
            this.dgvResults.AllowUserToDeleteRows = false;
            this.dgvResults.AllowUserToResizeRows = false;
            this.dgvResults.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.dgvResults.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvResults.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.ITEMNAME,
            this.Adresse,
            this.VarType,
            this.Description});
            this.dgvResults.Location = new System.Drawing.Point(12, 12);
            this.dgvResults.Name = "dgvResults";
            this.dgvResults.ReadOnly = true;
            this.dgvResults.RowHeadersVisible = false;
            this.dgvResults.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvResults.Size = new System.Drawing.Size(768, 480);
            this.dgvResults.TabIndex = 32;
            // 
            // ITEMNAME
            // 
            this.ITEMNAME.HeaderText = "*ITEMNAME";
            this.ITEMNAME.Name = "ITEMNAME";
            this.ITEMNAME.ReadOnly = true;
            this.ITEMNAME.Width = 200;
            // 
            // Adresse
            // 
            this.Adresse.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.Adresse.HeaderText = "*Adresse";
            this.Adresse.Name = "Adresse";
            this.Adresse.ReadOnly = true;
            // 
            // VarType
            // 
            this.VarType.HeaderText = "*VarType";
            this.VarType.Name = "VarType";
            this.VarType.ReadOnly = true;
            this.VarType.Width = 80;
            // 
            // Description
            // 
            this.Description.HeaderText = "*ItemDescription";
            this.Description.Name = "Description";
            this.Description.ReadOnly = true;
            this.Description.Width = 300;
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Image = global::ValvoTra.My.Resources.Resources.btnCancel_24;
            this.btnCancel.Location = new System.Drawing.Point(684, 515);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(96, 29);
            this.btnCancel.TabIndex = 33;
            this.btnCancel.Text = "*btnCancel";
            this.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // chkUseAdress
            // 
            this.chkUseAdress.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.chkUseAdress.AutoSize = true;
            this.chkUseAdress.Location = new System.Drawing.Point(12, 541);
            this.chkUseAdress.Name = "chkUseAdress";
            this.chkUseAdress.Size = new System.Drawing.Size(79, 17);
            this.chkUseAdress.TabIndex = 34;
            this.chkUseAdress.Text = "*useAdress";
            this.chkUseAdress.UseVisualStyleBackColor = true;
            // 
            // chkUseComments
            // 
            this.chkUseComments.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.chkUseComments.AutoSize = true;
            this.chkUseComments.Location = new System.Drawing.Point(231, 541);
            this.chkUseComments.Name = "chkUseComments";
            this.chkUseComments.Size = new System.Drawing.Size(91, 17);
            this.chkUseComments.TabIndex = 35;
            this.chkUseComments.Text = "*useComment";
            this.chkUseComments.UseVisualStyleBackColor = true;
            // 
            // Button3
            // 
            this.Button3.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.Button3.Image = global::ValvoTra.My.Resources.Resources.BINOCULR;
            this.Button3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.Button3.Location = new System.Drawing.Point(435, 541);
            this.Button3.Name = "Button3";
            this.Button3.Size = new System.Drawing.Size(92, 22);
            this.Button3.TabIndex = 37;
            this.Button3.Text = "*Field_Search";
            this.Button3.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.Button3.UseVisualStyleBackColor = true;
            // 
            // DataGridViewTextBoxColumn1
            // 
            this.DataGridViewTextBoxColumn1.HeaderText = "*ITEMNAME";
            this.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1";
            this.DataGridViewTextBoxColumn1.ReadOnly = true;
            this.DataGridViewTextBoxColumn1.Width = 300;
            // 
            // DataGridViewTextBoxColumn2
            // 
            this.DataGridViewTextBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.DataGridViewTextBoxColumn2.HeaderText = "*Adresse";
            this.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2";
            this.DataGridViewTextBoxColumn2.ReadOnly = true;
            // 
            // DataGridViewTextBoxColumn3
            // 
            this.DataGridViewTextBoxColumn3.HeaderText = "*VarType";
            this.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3";
            this.DataGridViewTextBoxColumn3.ReadOnly = true;
            this.DataGridViewTextBoxColumn3.Width = 80;
            // 
            // DataGridViewTextBoxColumn4
            // 
            this.DataGridViewTextBoxColumn4.HeaderText = "*ItemDescription";
            this.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4";
            this.DataGridViewTextBoxColumn4.ReadOnly = true;
            this.DataGridViewTextBoxColumn4.Width = 300;
            // 
            // Frm_S7_TextImport
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
            this.ClientSize = new System.Drawing.Size(792, 566);
            this.Controls.Add(this.Button3);
            this.Controls.Add(this.chkUseComments);
            this.Controls.Add(this.chkUseAdress);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.dgvResults);
            this.Controls.Add(this.TextBox1);
            this.Controls.Add(this.Button2);
            this.Controls.Add(this.Button1);
            this.Name = "Frm_S7_TextImport";
            this.Text = "*Frm_S7_TextImport";
            ((System.ComponentModel.ISupportInitialize)(this.dgvResults)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

		}
		/// <summary>
		/// Each event-bearing control property unhooks its handler from the old control and hooks
		/// it to the new one. Reassigning the property therefore moves the subscription and never
		/// doubles it.
		/// </summary>
		internal virtual System.Windows.Forms.Button Button1
		{
			get
			{
				return _Button1;
			}
			// Synchronized locks the form instance for the whole setter, so the unhook, assign and
			// hook steps run as one unit.
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value1 = Button1_Click;
				// On the first assignment from InitializeComponent the field is null, so nothing
				// is removed.
				if (_Button1 != null)
				{
					_Button1.Click -= value1;
				}
				_Button1 = value;
				if (_Button1 != null)
				{
					_Button1.Click += value1;
				}
			}
		}
		private System.Windows.Forms.Button _Button1;
		internal virtual System.Windows.Forms.Button Button2
		{
			get
			{
				return _Button2;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value1 = Button2_Click;
				if (_Button2 != null)
				{
					_Button2.Click -= value1;
				}
				_Button2 = value;
				if (_Button2 != null)
				{
					_Button2.Click += value1;
				}
			}
		}
		private System.Windows.Forms.Button _Button2;
		internal virtual System.Windows.Forms.TextBox TextBox1
		{
			get
			{
				return _TextBox1;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value1 = TextBox1_TextChanged;
				if (_TextBox1 != null)
				{
					_TextBox1.TextChanged -= value1;
				}
				_TextBox1 = value;
				if (_TextBox1 != null)
				{
					_TextBox1.TextChanged += value1;
				}
			}
		}
		private System.Windows.Forms.TextBox _TextBox1;
		internal virtual System.Windows.Forms.FolderBrowserDialog FolderBrowserDialog1
		{
			get
			{
				return _FolderBrowserDialog1;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_FolderBrowserDialog1 = value;
			}
		}
		private System.Windows.Forms.FolderBrowserDialog _FolderBrowserDialog1;
		internal virtual System.Windows.Forms.DataGridView dgvResults
		{
			get
			{
				return _dgvResults;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				// Both grid handlers are moved together. Button3_Click reassigns this property,
				// and the setter keeps exactly one subscription of each handler.
				MouseEventHandler value1 = dgvResults_MouseDown;
				DataGridViewCellEventHandler value2 = dgvResults_CellClick;
				if (_dgvResults != null)
				{
					_dgvResults.MouseDown -= value1;
					_dgvResults.CellClick -= value2;
				}
				_dgvResults = value;
				if (_dgvResults != null)
				{
					_dgvResults.MouseDown += value1;
					_dgvResults.CellClick += value2;
				}
			}
		}
		private System.Windows.Forms.DataGridView _dgvResults;
		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn1
		{
			get
			{
				return _DataGridViewTextBoxColumn1;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_DataGridViewTextBoxColumn1 = value;
			}
		}
		private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn1;
		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn2
		{
			get
			{
				return _DataGridViewTextBoxColumn2;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_DataGridViewTextBoxColumn2 = value;
			}
		}
		private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn2;
		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn3
		{
			get
			{
				return _DataGridViewTextBoxColumn3;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_DataGridViewTextBoxColumn3 = value;
			}
		}
		private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn3;
		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn DataGridViewTextBoxColumn4
		{
			get
			{
				return _DataGridViewTextBoxColumn4;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_DataGridViewTextBoxColumn4 = value;
			}
		}
		private System.Windows.Forms.DataGridViewTextBoxColumn _DataGridViewTextBoxColumn4;
		internal virtual System.Windows.Forms.Button btnCancel
		{
			get
			{
				return _btnCancel;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value1 = btnCancel_Click;
				if (_btnCancel != null)
				{
					_btnCancel.Click -= value1;
				}
				_btnCancel = value;
				if (_btnCancel != null)
				{
					_btnCancel.Click += value1;
				}
			}
		}
		private System.Windows.Forms.Button _btnCancel;
		internal virtual System.Windows.Forms.CheckBox chkUseAdress
		{
			get
			{
				return _chkUseAdress;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_chkUseAdress = value;
			}
		}
		private System.Windows.Forms.CheckBox _chkUseAdress;
		internal virtual System.Windows.Forms.CheckBox chkUseComments
		{
			get
			{
				return _chkUseComments;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_chkUseComments = value;
			}
		}
		private System.Windows.Forms.CheckBox _chkUseComments;
		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn ITEMNAME
		{
			get
			{
				return _ITEMNAME;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_ITEMNAME = value;
			}
		}
		private System.Windows.Forms.DataGridViewTextBoxColumn _ITEMNAME;
		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn Adresse
		{
			get
			{
				return _Adresse;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_Adresse = value;
			}
		}
		private System.Windows.Forms.DataGridViewTextBoxColumn _Adresse;
		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn VarType
		{
			get
			{
				return _VarType;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_VarType = value;
			}
		}
		private System.Windows.Forms.DataGridViewTextBoxColumn _VarType;
		internal virtual System.Windows.Forms.DataGridViewTextBoxColumn Description
		{
			get
			{
				return _Description;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_Description = value;
			}
		}
		private System.Windows.Forms.DataGridViewTextBoxColumn _Description;
		internal virtual System.Windows.Forms.Button Button3
		{
			get
			{
				return _Button3;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value1 = Button3_Click;
				if (_Button3 != null)
				{
					_Button3.Click -= value1;
				}
				_Button3 = value;
				if (_Button3 != null)
				{
					_Button3.Click += value1;
				}
			}
		}
		private System.Windows.Forms.Button _Button3;

		/// <summary>
		/// Picks the project folder. If the box already holds a path, the dialog starts there;
		/// otherwise it starts at the computer root.
		/// </summary>
		private void Button2_Click(System.Object sender, System.EventArgs e)
		{
			if (TextBox1.Text.Length > 0)
			{
				FolderBrowserDialog1.SelectedPath = TextBox1.Text;
			}
			else
			{
				FolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer;
			}
			if (FolderBrowserDialog1.ShowDialog() == System.Windows.Forms.DialogResult.OK)
			{
				// Setting the text fires TextBox1_TextChanged, which updates the enabled state of
				// Button1.
				TextBox1.Text = FolderBrowserDialog1.SelectedPath;
				// The import runs straight away with null arguments, because Button1_Click does
				// not read sender or e.
				Button1_Click(null, null);
			}
		}

		private void Button1_Click(System.Object sender, System.EventArgs e)
		{
			string sts = null;
			// The struct prefix (sts) and the split member line (lpStruct) live outside the loops,
			// so a value survives from one declaration line to the next until an END_STRUCT line
			// clears it.
			string[] lpStruct = null;
			// Counts rows for the alternating row colours; it goes 1, 2 and then back to 0.
			int nc = 0;

			try
			{
				string sDirectory = TextBox1.Text;
				if (!System.IO.Directory.Exists(sDirectory))
				{
					Interaction.MsgBox("Directory ???");
					return;
				}
				// The wait cursor is cleared on each exit path: before the second early return, in
				// the catch and at the end.
				UseWaitCursor = true;

				// Both the DB members and the symbols are stored here, and the numeric key decides
				// the display order.
				SortedList s7_vars = new SortedList();
				string s7_sect = "";

				s7_sect = Path.Combine(sDirectory, "ombstx", "offline");
				if (!System.IO.Directory.Exists(s7_sect))
				{
					UseWaitCursor = false;
					Interaction.MsgBox("s7 Project Directory ???");
					return;
				}

				long db_nr = 0;
				string db_path = "";

				// Each record of this table names one block. Records are read by 1-based index up
				// to tRecs.
				cDBASE StoDBF = new cDBASE();
				StoDBF.dbfOpen(Path.Combine(s7_sect, "BSTCNTOF.DBF"));
				if (StoDBF.tRecs > 0)
				{
					for (int i = 1; i <= StoDBF.tRecs; i++)
					{
						string x = StoDBF.dbfGetRecord(i);
						string s = "";
						// A leading "*" is the dBASE deleted-record flag, so those records are
						// skipped.
						if (Strings.Left(x, 1) != "*")
						{
							s = "";
							for (int k = 1; k <= StoDBF.tFlds; k++)
							{
								// The first field whose name contains "ID" gives the block number.
								// Its text is cut from the record with the 1-based offset and
								// length of that field.
								if (Strings.InStr(1, StoDBF.dfa[k].fldName, "ID", CompareMethod.Binary) != 0)
								{
									s = Strings.Trim(Strings.Mid(x, (int)StoDBF.dfa[k].fldOffset, (int)StoDBF.dfa[k].fldLength));
									break;
								}
							}
							if (s != "")
							{

								db_nr = Conversions.ToLong(s);
								// The block folder name is the number in hexadecimal, padded on
								// the left with zeros to 8 characters. For example, 10 becomes
								// "0000000A" and 300 becomes "0000012C".
								db_path = Path.Combine(s7_sect, Strings.Right("00000000" + Conversion.Hex(db_nr), 8));

								cDBASE SubBLK = new cDBASE();
								SubBLK.dbfOpen(Path.Combine(db_path, "SUBBLK.DBF"));
								// Counts the sub-blocks that are parsed, but the count is not read
								// afterwards.
								int Cnter = 0;
								if (SubBLK.tRecs > 0)
								{
									for (int j = 1; j <= SubBLK.tRecs; j++)
									{

										x = SubBLK.dbfGetRecord(j);
										string Ospc = "";
										if (Strings.Left(x, 1) != "*")
										{
											s = "";
											Ospc = "";
											string Typ = "";
											string code = "";
											string blk_len = "";

											for (int k = 1; k <= SubBLK.tFlds; k++)
											{
												if (Strings.InStr(1, SubBLK.dfa[k].fldName, "SUBBLKTYP", CompareMethod.Binary) != 0)
												{
													Typ = Strings.Trim(Strings.Mid(x, (int)SubBLK.dfa[k].fldOffset, (int)SubBLK.dfa[k].fldLength));
													break;
												}
											}


											// Only sub-blocks whose SUBBLKTYP value is 4 or 6 are
											// parsed. The bitwise "|" evaluates both conversions,
											// so a non-numeric type text throws and ends the whole
											// import in the outer catch.
											if (Conversions.ToInteger(Typ) == 6 | Conversions.ToInteger(Typ) == 4)
											{
												Cnter += 1;

												// The loop does not break, so if several field names
												// match, the last matching field wins for each of
												// code, number and length.
												for (int k = 1; k <= SubBLK.tFlds; k++)
												{
													if (Strings.InStr(1, SubBLK.dfa[k].fldName, "MC5CODE", CompareMethod.Binary) != 0)
													{
														code = Strings.Mid(x, (int)SubBLK.dfa[k].fldOffset, (int)SubBLK.dfa[k].fldLength);
													}
													if (Strings.InStr(1, SubBLK.dfa[k].fldName, "BLKNUMBER", CompareMethod.Binary) != 0)
													{
														Ospc = Strings.Mid(x, (int)SubBLK.dfa[k].fldOffset, (int)SubBLK.dfa[k].fldLength);
													}
													if (Strings.InStr(1, SubBLK.dfa[k].fldName, "MC5LEN", CompareMethod.Binary) != 0)
													{
														blk_len = Strings.Mid(x, (int)SubBLK.dfa[k].fldOffset, (int)SubBLK.dfa[k].fldLength);
													}
												}
												// The block number taken from this sub-block is the
												// db_No used in every address and key below. It can
												// differ from db_nr, which only picked the folder.
												int db_No = Conversions.ToInteger(Strings.Trim(Ospc));
												string engine_text = "";

												// The MC5CODE field holds a memo reference, and the
												// memo text is the declaration source that is parsed
												// below.
												engine_text = SubBLK.dbfGetMemoRecord(Conversions.ToLong(Strings.Trim(code)));
												if (engine_text.Length > 0)
												{
													// VAR_pos and VAR_pos_end are recorded but nothing
													// reads them afterwards.
													int VAR_pos = -1;
													int VAR_pos_end = -1;
													int STRUCT_pos = -1;
													int STRUCT_pos_end = -1;

													// Layout cursor: s7_vars_Size is the next byte
													// offset in the block, and s7_vars_Cnt is the next
													// bit within that byte for BOOL members.
													int s7_vars_Size = 0;
													int s7_vars_Cnt = 0;
													// The current STRUCT nesting depth. STRUCTS keeps
													// the name for each level, and its 256 slots cover
													// the depth limit of 100 checked below.
													int s7_vars_STRUCT_Level = 0;
													// Set when a member has an unsupported type. It
													// stops both the member loop and the line loop for
													// this sub-block.
													bool skipBlock = false;

													string[] STRUCTS = new string[256];
													// Lines are split on CRLF and columns on tab. The
													// first column holds the declaration and the second
													// holds the comment.
													string[] lines = Strings.Split(engine_text, "\r\n");
													if (lines.Length > 0)
													{
														for (int l = 0; l <= lines.Length - 1; l++)
														{
															var lp = Strings.Split(lines[l], "\t");
															if (lp.Length > 0)
															{
																// Any declaration containing ARRAY adds a single
																// error row for the block and stops parsing this
																// sub-block. Because of the break, members after the
																// array are not listed.
																if (Strings.InStr(1, lp[0], "ARRAY", CompareMethod.Binary) > 0)
																{
																	S7Var S7_VAR;
																	S7_VAR.Adresse = "DB" + db_No.ToString();
																	S7_VAR.Name = "-";
																	S7_VAR.Comment = "ERR: ARRAY NOT SUPPORTED";
																	S7_VAR.Typ = "INT";


                                                                    // The key is block × 10000 + byte × 10 + bit. For
                                                                    // example, DB 5 at byte 12, bit 3 gives 50000 + 120
                                                                    // + 3 = 50123. checked makes an overflow throw
                                                                    // instead of wrapping.
                                                                    long HashCode = checked(db_No * 10000);
                                                                    HashCode = HashCode + checked(s7_vars_Size * 10);
                                                                    HashCode = HashCode + s7_vars_Cnt;

                                                                    if (!s7_vars.Contains(HashCode))
                                                                    {
                                                                        s7_vars.Add(HashCode, S7_VAR);
                                                                    }
                                                                    else
                                                                    {
                                                                        break;
                                                                    }
                                                                    break;
																}
                                                                else
                                                                {

                                                                    // Only the first column is trimmed in place, so the
                                                                    // keyword tests below see no surrounding blanks.
                                                                    lp[0] = lp[0].Trim();
                                                                    if (lp[0].Length > 0)
                                                                    {

                                                                        if (string.Copy(lp[0]) == string.Copy( "VAR")) { VAR_pos = l; }

                                                                        if (string.Copy(lp[0]) == string.Copy("END_VAR")) { VAR_pos_end = l; }

                                                                        // ANDing with -1 keeps the InStr result, and ANDing
                                                                        // with 0 clears it. So only the first STRUCT line
                                                                        // after a reset is recorded, and nested STRUCT lines
                                                                        // inside it do not move STRUCT_pos.
                                                                        if ((Strings.InStr(1, lp[0], "STRUCT", CompareMethod.Binary) & (STRUCT_pos == -1 ? -1 : 0)) != 0) { STRUCT_pos = l; }

                                                                        // A line that contains STRUCT but not END_STRUCT
                                                                        // opens a level. For "Motor : STRUCT" the text
                                                                        // before the colon, "Motor", becomes the prefix sts
                                                                        // for member names.
                                                                        if (Strings.InStr(1, lp[0], "STRUCT", CompareMethod.Binary) > 0 & Strings.InStr(1, lp[0], "END_STRUCT", CompareMethod.Binary) == 0)
                                                                        {
                                                                            s7_vars_STRUCT_Level += 1;
                                                                            if (Strings.InStr(1, lp[0], ":", CompareMethod.Binary) > 0)
                                                                            {

                                                                                sts = Strings.Trim(Strings.Left(lp[0], Strings.InStr(1, lp[0], ":", CompareMethod.Binary) - 1));
                                                                                STRUCTS[s7_vars_STRUCT_Level] = sts;
                                                                            }
                                                                            else { sts = ""; }

                                                                            // Nesting deeper than 100 adds one error row and
                                                                            // stops parsing this sub-block.
                                                                            if (s7_vars_STRUCT_Level > 100)
                                                                            {
                                                                                S7Var db_VAR;
                                                                                db_VAR.Adresse = "DB" + db_No.ToString();
                                                                                db_VAR.Name = "-";
                                                                                db_VAR.Comment = "ERR: STRUCTS too deep";
                                                                                db_VAR.Typ = "INT";

                                                                                long HashCode = checked(db_No * 10000);
                                                                                HashCode = HashCode + checked(s7_vars_Size * 10);
                                                                                HashCode = HashCode + s7_vars_Cnt;

                                                                                if (!s7_vars.Contains(HashCode))
                                                                                {
                                                                                    s7_vars.Add(HashCode, db_VAR);
                                                                                }
                                                                                else
                                                                                {
                                                                                    break;
                                                                                }
                                                                                break;
                                                                            }
                                                                        }

                                                                        // END_STRUCT closes a level and marks the end line.
                                                                        // The layout then moves to the next even byte:
                                                                        // pending bits round up to a whole byte, and an odd
                                                                        // offset is padded. For example, byte 3 with bit 2
                                                                        // becomes 4, and byte 5 becomes 6.
                                                                        if (Strings.InStr(1, lp[0], "END_STRUCT", CompareMethod.Binary) != 0)
                                                                        {
                                                                            STRUCTS[s7_vars_STRUCT_Level] = "";
                                                                            s7_vars_STRUCT_Level -= 1;
                                                                            STRUCT_pos_end = l;

                                                                            if (s7_vars_Cnt > 0) { s7_vars_Size += 1; }
                                                                            if (s7_vars_Size % 2 != 0) { s7_vars_Size += 1; }
                                                                            s7_vars_Cnt = 0;

                                                                        }


                                                                    }

																	// Once both an opening and a later closing STRUCT
																	// line are known, every line strictly between them
																	// is laid out as a member, starting from the current
																	// cursor.
																	if (STRUCT_pos > -1 & STRUCT_pos_end > -1 & STRUCT_pos_end > STRUCT_pos)
																	{
																		for (int m = STRUCT_pos + 1; m <= STRUCT_pos_end - 1; m++)
																		{
                                                                            try
                                                                            {
                                                                                // If the split throws, a message box shows the
                                                                                // index, the line count and the memo text, and
                                                                                // lpStruct keeps its previous value.
                                                                                lpStruct = Strings.Split(lines[m], "\t");
                                                                            }
                                                                            catch (Exception ex) { Interaction.MsgBox(m.ToString() + "\r\n" + lines.Length.ToString() + "\r\n" + engine_text); }



                                                                            if (lpStruct.Length > 0)
																			{
                                                                                string v_name = lpStruct[0];
                                                                                string comt;
                                                                                // The comment column is optional. A leading "//" is
                                                                                // removed and the rest of the text is trimmed.
                                                                                if (lpStruct.Length > 1)
																				{
                                                                                    comt = lpStruct[1].Trim();
																					if (comt.Length > 0)
																					{
																						if (string.Copy(Strings.Left(comt, 2)) == string.Copy("//"))
																						{
                                                                                            comt = Strings.Right(comt, comt.Length - 2);
																						}

																						// Walks the comment one character at a time and
																						// replaces each character whose ANSI code matches a
																						// case with the character named in that case. Each
																						// replacement keeps the length, so ic stays valid.
																						for (int ic = 1; ic <= comt.Length; ic++)
																						{
																							int ascTxt = Strings.Asc(Strings.Mid(comt, ic, 1));
																							switch(ascTxt) {
																								case 45:
																									if (string.Copy(Strings.Mid(comt, ic, 1)) != "-")
																									{
																										comt = comt.Remove(ic - 1, 1).Insert(ic - 1, "Ä");
																									}
																									break;
																								case 95:
																									comt = comt.Remove(ic - 1, 1).Insert(ic - 1, "Ü");
																									break;
																								case 166:
																									comt = comt.Remove(ic - 1, 1).Insert(ic - 1, "°");
																									break;
																								case 175:
																									comt = comt.Remove(ic - 1, 1).Insert(ic - 1, "ß");
																									break;
																								case 179:
																									comt = comt.Remove(ic - 1, 1).Insert(ic - 1, "ü");
																									break;
																								case 186:
																									comt = comt.Remove(ic - 1, 1).Insert(ic - 1, "§");
																									break;
																								case 199:
																									comt = comt.Remove(ic - 1, 1).Insert(ic - 1, "€");
																									break;
																								case 205:
																									comt = comt.Remove(ic - 1, 1).Insert(ic - 1, "Ö");
																									break;
																								case 247:
																									comt = comt.Remove(ic - 1, 1).Insert(ic - 1, "ö");
																									break;
																								case 245:
																									comt = comt.Remove(ic - 1, 1).Insert(ic - 1, "ä");
																									break;
																								case 193:
																									comt = comt.Remove(ic - 1, 1).Insert(ic - 1, "µ");
																									break;
																							}
																						}
																					}
																				}

																				else
																				{
                                                                                    comt = "";
																				}
																				string v_type = "";

																				// Parses the form "name : TYPE := value;" or "name :
																				// TYPE;". For "Speed : INT := 5;" the name is
																				// "Speed" and the text after the first colon is "INT
																				// := 5;", which gives the type "INT". For "Flag :
																				// BOOL;" there is no second colon, so the text
																				// before ";" gives "BOOL".
																				int tp = Strings.InStr(lpStruct[0], ":", CompareMethod.Binary);
																				if (tp > 0)
																				{
                                                                                    v_name = Strings.Left(lpStruct[0], tp - 1).Trim();
                                                                                    lpStruct[0] = Strings.Right(lpStruct[0], lpStruct[0].Length - tp).Trim();
                                                                                    tp = Strings.InStr(lpStruct[0], ":", CompareMethod.Binary);

                                                                                    if (tp > 0) { v_type = Strings.Left(lpStruct[0], tp - 1).Trim(); }
																					if (tp == 0)
																					{
																						tp = Strings.InStr(lpStruct[0], ";", CompareMethod.Binary);
																						if (tp > 0) { v_type = Strings.Left(lpStruct[0], tp - 1).Trim(); }
																					}
                                                                                }
																				// Each type advances the cursor after producing its
																				// address, so the address uses the position before
																				// the advance.
																				string s_code_1 = v_type;
                                                                                switch(s_code_1) {
																					// BOOLs pack 8 to a byte. For example, three BOOLs
																					// from byte 0 give DBX0.0, DBX0.1 and DBX0.2, and
																					// the cursor is then left at byte 0, bit 3.
																					case "BOOL":
																						s = "DB." + db_No.ToString() + ".DBX" + s7_vars_Size.ToString() + "." + s7_vars_Cnt.ToString();
																						s7_vars_Cnt += 1;
																						if (s7_vars_Cnt == 8)
																						{
																							s7_vars_Cnt = 0;
																							s7_vars_Size += 1;
																						}
																						break;
																					// A BYTE first finishes any partial bit byte and
																					// then takes one byte without alignment.
																					case "BYTE":
																						if (s7_vars_Cnt != 0)
																						{
																							s7_vars_Cnt = 0;
																							s7_vars_Size += 1;
																						}
																						s = "DB." + db_No.ToString() + ".DBB" + s7_vars_Size.ToString();
																						s7_vars_Size += 1;
																						break;
																					// INT and WORD take 2 bytes at an even offset. For
																					// example, after two BOOLs at byte 0 the cursor
																					// moves to byte 1, is padded to 2, gives DBW2 and
																					// leaves the next member at byte 4.
																					case "INT":
																					case "WORD":
																						if (s7_vars_Cnt != 0)
																						{
																							s7_vars_Cnt = 0;
																							s7_vars_Size += 1;
																						}
																						if (s7_vars_Size % 2 != 0) { s7_vars_Size += 1; }
																						s = "DB." + db_No.ToString() + ".DBW" + s7_vars_Size.ToString();
																						s7_vars_Size += 2;
																						break;
																					// REAL takes 4 bytes, using the same even alignment
																					// as INT, and gets a DBD address.
																					case "REAL":
																						if (s7_vars_Cnt != 0)
																						{
																							s7_vars_Cnt = 0;
																							s7_vars_Size += 1;
																						}
																						if (s7_vars_Size % 2 != 0) { s7_vars_Size += 1; }
																						s = "DB." + db_No.ToString() + ".DBD" + s7_vars_Size.ToString();
																						s7_vars_Size += 4;
																						break;
																					// DINT is laid out the same way as REAL: 4 bytes at
																					// an even offset, with a DBD address.
																					case "DINT":
																						if (s7_vars_Cnt != 0)
																						{
																							s7_vars_Cnt = 0;
																							s7_vars_Size += 1;
																						}
																						if (s7_vars_Size % 2 != 0) { s7_vars_Size += 1; }
																						s = "DB." + db_No.ToString() + ".DBD" + s7_vars_Size.ToString();
																						s7_vars_Size += 4;
																						break;
																					// Text without a type (such as a nested "inner :
																					// STRUCT" line) produces no row. Any other named
																					// type adds one error row and sets skipBlock.
																					default:
																						s = "";
																						if (v_type.Length > 0)
																						{
																							// Setting db_No to -1 also blocks the normal add
																							// below, and the key of the error row is then built
																							// from -1 × 10000.
																							db_No = -1;
																							S7Var db_VAR;
																							db_VAR.Adresse = "DB" + db_No.ToString();
																							db_VAR.Name = "-";
																							db_VAR.Comment = "ERR: USER TYPE NOT SUPPORTED";
																							db_VAR.Typ = "INT";

                                                                                            long HashCode = checked(db_No * 10000);
                                                                                            HashCode = HashCode + checked(s7_vars_Size * 10);
                                                                                            HashCode = HashCode + s7_vars_Cnt;

                                                                                            if (!s7_vars.Contains(HashCode))
                                                                                            {
                                                                                                s7_vars.Add(HashCode, db_VAR);
                                                                                            }
                                                                                            skipBlock = true;

                                                                                        }
                                                                                        break;
																				}

																				if (skipBlock) { break; }

																				// A row is added only when an address was produced
																				// and the block number is still valid.
																				if (s.Length > 0 & db_No > -1)
																				{
																					S7Var db_VAR;
																					db_VAR.Adresse = s;
																					// Members inside a named struct are shown as
																					// "Struct.Member", using the prefix taken from the
																					// opening STRUCT line.
																					if (sts.Length > 0)
																					{
																						db_VAR.Name = sts + "." + v_name;
																					}
																					else
																					{
																						db_VAR.Name = v_name;
																					}
																					db_VAR.Comment = comt;
																					db_VAR.Typ = v_type;

                                                                                    // The key is taken after the cursor has moved past
                                                                                    // the member. A BOOL at DBX0.0 in DB 5 therefore
                                                                                    // gets 50000 + 0 + 1 = 50001, and two members at the
                                                                                    // same position cannot collide.
                                                                                    long HashCode = checked(db_No * 10000);
                                                                                    HashCode = HashCode + checked(s7_vars_Size * 10);
                                                                                    HashCode = HashCode + s7_vars_Cnt;

                                                                                    // If the key is already present, the new member is
                                                                                    // dropped silently.
                                                                                    if (!s7_vars.Contains(HashCode))
                                                                                    {
                                                                                        s7_vars.Add(HashCode, db_VAR);
                                                                                    }

                                                                                }

                                                                            }
																		}
																	}

																	if (skipBlock) { break; }

																	// After an END_STRUCT line has been processed, the
																	// struct markers and the name prefix are reset, so
																	// the next STRUCT line starts a new range.
																	if (Strings.InStr(1, lp[0], "END_STRUCT", CompareMethod.Binary) != 0)
																	{
																		STRUCT_pos = -1;
																		STRUCT_pos_end = -1;
																		sts = "";
																	}

																}

															}
														}
													}
												}

											}

										}

									}

								}
								// Each sub-block table is closed after its rows are read, before
								// the next block table is opened.
								SubBLK.dbfClose();

							}

						}

					}

				}

				StoDBF.dbfClose();


				string Tmp = "";
				// Every subfolder of YDBS is checked for its own symbol table. If YDBS is missing,
				// GetDirectories throws and the outer catch reports the error.
				DirectoryInfo dir2 = new DirectoryInfo(Path.Combine(sDirectory, "YDBS"));
				DirectoryInfo[] folders = dir2.GetDirectories();
				foreach (DirectoryInfo folder in folders)
				{
					Tmp = Path.Combine(folder.FullName, "SYMLIST.DBF");
					if (Tmp != "")
					{
						if (System.IO.File.Exists(Tmp))
						{
							cDBASE SymDBF = new cDBASE();
							SymDBF.dbfOpen(Tmp);
							if (SymDBF.tRecs > 0)
							{
								for (long i = 1L; i <= SymDBF.tRecs; i++)
								{
									string x = SymDBF.dbfGetRecord(i);
									string s7_varName = "";
									string s7_varAddr = "";
									string s7_varType = "";
									string s7_varComnt = "";

									if (Strings.Left(x, 1) != "*")
									{
										s7_varName = "";
										s7_varAddr = "";
										s7_varType = "";
										s7_varComnt = "";
										// The name, comment, type and address come from the fields
										// whose names contain _SKZ, _COMMENT, _DATATYP and _OPIEC
										// respectively. If several fields match, the last one
										// wins.
										for (long k = 1L; k <= SymDBF.tFlds; k++)
										{
											if (Strings.InStr(1, SymDBF.dfa[(int)k].fldName, "_SKZ", CompareMethod.Binary) != 0)
											{
												s7_varName = Strings.Trim(Strings.Mid(x, (int)SymDBF.dfa[(int)k].fldOffset, (int)SymDBF.dfa[(int)k].fldLength));
											}
											if (Strings.InStr(1, SymDBF.dfa[(int)k].fldName, "_COMMENT", CompareMethod.Binary) != 0)
											{
												s7_varComnt = Strings.Trim(Strings.Mid(x, (int)SymDBF.dfa[(int)k].fldOffset, (int)SymDBF.dfa[(int)k].fldLength));
											}
											if (Strings.InStr(1, SymDBF.dfa[(int)k].fldName, "_DATATYP", CompareMethod.Binary) != 0)
											{
												s7_varType = Strings.Trim(Strings.Mid(x, (int)SymDBF.dfa[(int)k].fldOffset, (int)SymDBF.dfa[(int)k].fldLength));
											}
											if (Strings.InStr(1, SymDBF.dfa[(int)k].fldName, "_OPIEC", CompareMethod.Binary) != 0)
											{
												s7_varAddr = Strings.Trim(Strings.Mid(x, (int)SymDBF.dfa[(int)k].fldOffset, (int)SymDBF.dfa[(int)k].fldLength));
											}
										}

										if (s7_varName.Length > 0)
										{
											string s_code_2 = Strings.Left(s7_varAddr, 1);
                                            if (s_code_2 != "M")
                                            {
                                                if (s_code_2 != "I")
                                                {
                                                    if (s_code_2 != "Q")
                                                    {
                                                        continue;
                                                    }
                                                }
                                            }

											S7Var db_VAR;
											db_VAR.Name = s7_varName;
											db_VAR.Comment = s7_varComnt;
											db_VAR.Typ = s7_varType;

                                            // Symbol keys use separate million ranges for each
                                            // area: 10,000,000 for M, 11,000,000 for I, 12,000,000
                                            // for Q and 19,000,000 for any other prefix. This
                                            // groups each area together in the sorted list.
                                            long HashCode = 10000000;
                                            // For a bit address, the type is the text before the
                                            // first space. The digits are joined and incremented
                                            // by one, so "I 2.5" gives "I2.5" with key 11000000 +
                                            // 25 + 1 = 11000026.
                                            if (Strings.InStr(1, s7_varAddr, ".", CompareMethod.Binary) > 0)
											{

												string var_type;
												string Addr;
                                                // If the address has no space, the key stays
                                                // 10,000,000 and the address text is used as read.
                                                int ix1 = Strings.InStr(1, s7_varAddr, " ", CompareMethod.Binary);
                                                if (ix1 > 0)
												{
                                                    var_type = Strings.Left(s7_varAddr, ix1 - 1).Trim();
                                                    Addr = Strings.Right(s7_varAddr, s7_varAddr.Length - ix1).Trim();

													string s_code_3 = var_type;
													switch(s_code_3) {
														case "M":
															HashCode = 10000000;
															break;
														case "I":
															HashCode = 11000000;
															break;
														case "Q":
															HashCode = 12000000;
															break;
														default:
															HashCode = 19000000;
															break;
													}


													s7_varAddr = var_type + Addr;
													Addr = Strings.Replace(Addr, ".", "", 1, -1, CompareMethod.Binary);
													HashCode = checked(HashCode + (Conversions.ToInteger(Addr) + 1));
												}

                                            }
                                            else
											{

												string var_type;
												string Addr;
                                                int ix1 = Strings.InStr(1, s7_varAddr, " ", CompareMethod.Binary);
                                                if (ix1 > 0)
												{
                                                    var_type = Strings.Left(s7_varAddr, ix1 - 1).Trim();
                                                    Addr = Strings.Right(s7_varAddr, s7_varAddr.Length - ix1).Trim();

													string s_code_4 = var_type;
                                                    // For a byte, word or double-word address the number
                                                    // is multiplied by 10. So "MW 20" gives "MW20" with
                                                    // key 10000200, and "MB 3" gives 10000030.
                                                    switch(s_code_4) {
														case "MW":
                                                        case "MB":
                                                        case "MD":
															HashCode = 10000000;
															break;
														case "IW":
                                                        case "IB":
                                                        case "ID":
															HashCode = 11000000;
															break;
														case "QW":
                                                        case "QB":
                                                        case "QD":
															HashCode = 12000000;
															break;
														default:
															HashCode = 19000000;
															break;
													}

                                                    // A number that is not numeric makes the conversion
                                                    // throw, and the outer catch ends the import with a
                                                    // message box.
                                                    HashCode = checked(HashCode + Conversions.ToInteger(Addr) * 10);
                                                    s7_varAddr = var_type + Addr;

                                                }

                                            }

                                            db_VAR.Adresse = s7_varAddr;

                                            // A second symbol with the same key is skipped, so the
                                            // entry read first stays.
                                            if (!s7_vars.Contains(HashCode))
                                            {
                                                s7_vars.Add(HashCode, db_VAR);
                                            }
                                            else
                                            {
                                                continue;
                                            }

                                        }

                                    }

                                }
                            }
                            SymDBF.dbfClose();

                        }
                    }

                }



                if (s7_vars.Count > 0)
				{

					dgvResults.Visible = true;

					// The rows are cleared only when there is something to show. An empty result
					// leaves the previous rows in place.
					dgvResults.Rows.Clear();
					// GetByIndex walks the SortedList in ascending key order, so the rows appear
					// in key order.
					for (int s7_Index = 0; s7_Index <= s7_vars.Count - 1; s7_Index++)
					{
						S7Var db_VAR = (Frm_S7_TextImport.S7Var)s7_vars.GetByIndex(s7_Index);
						dgvResults.Rows.Add();
						dgvResults[0, dgvResults.Rows.Count - 1].Value = db_VAR.Name;
						dgvResults[1, dgvResults.Rows.Count - 1].Value = db_VAR.Adresse;
						dgvResults[2, dgvResults.Rows.Count - 1].Value = db_VAR.Typ;
						dgvResults[3, dgvResults.Rows.Count - 1].Value = db_VAR.Comment;
						try
						{

							if (dgvResults.Rows.Count > 0)
							{
								// The rows alternate colours: with nc at 1 the row is green, with
								// nc at 2 it is yellow and nc is reset to 0. Rows 1, 3, 5 are
								// green and rows 2, 4, 6 are yellow.
								nc += 1;
								if (nc == 1)
								{
									for (int i = 0; i <= dgvResults.ColumnCount - 1; i++)
									{
										dgvResults[i, dgvResults.Rows.Count - 1].Style.BackColor = Color.FromArgb(200, 255, 200);
									}
								}
								else
								{
									for (int i = 0; i <= dgvResults.ColumnCount - 1; i++)
									{
										dgvResults[i, dgvResults.Rows.Count - 1].Style.BackColor = Color.FromArgb(255, 255, 200);
									}
									nc = 0;
								}

							}
						}
						catch (Exception ex)
						{
						}


					}


				}

				dgvResults.Visible = true;


				UseWaitCursor = false;
			}
			catch (Exception ex)
			{
				// Any exception in the import lands here and is shown in full in a message box.
				// The rows collected so far are not added to the grid.
				UseWaitCursor = false;
				Interaction.MsgBox("error !\r\n" + ex.ToString());
			}
			dgvResults.Visible = true;



			UseWaitCursor = false;



		}

		/// <summary>
		/// Translates the form by passing each top-level control's text, each column header and the
		/// form title as keys to the language lookup.
		/// </summary>
		private void Frm_S7_TextImport_Load(System.Object sender, System.EventArgs e)
		{
			GlobalFile.SetLanguageInForm(this);
			// Only direct children of the form are translated here. The grid columns are handled
			// in the next loop.
			foreach (Control c in Controls)
			{
				c.Text = GlobalFile.Language.GetString(c.Text);
			}
			foreach (System.Windows.Forms.DataGridViewColumn c in dgvResults.Columns)
			{
				c.HeaderCell.Value = GlobalFile.Language.GetString(Conversions.ToString(c.HeaderCell.Value));
			}
			Text = GlobalFile.Language.GetString(Text);
		}

		private void dgvResults_CellClick(object sender, System.Windows.Forms.DataGridViewCellEventArgs e)
		{


		}

		/// <summary>
		/// Builds drag text from the selected cells on mouse down. Each grid row becomes one record
		/// ending in "\r". Any exception, such as a row with fewer than four columns, is swallowed
		/// and no drag starts.
		/// </summary>
		private void dgvResults_MouseDown(object sender, MouseEventArgs e)
		{
			try
			{
				if (dgvResults.GetCellCount(DataGridViewElementStates.Selected) > 0)
				{
					System.Windows.Forms.DataObject dataTable = dgvResults.GetClipboardContent();
					// If the selection gives the same text as the previous press, the method
					// returns and no drag starts.
					if (string.Copy(dataTable.GetText()) != string.Copy(m_clipboardS7Var))
					{
						m_clipboardS7Var = dataTable.GetText();
					}
					else
					{
						return;
					}

					string ClipTxt = "";

					// GetText separates rows with CRLF. Splitting on "\r" leaves the "\n" at the
					// start of each following row.
					string[] Rows = Strings.Split(m_clipboardS7Var, "\r");
					if (Rows.Length > 0)
					{
						for (int ix1 = 0; ix1 <= Rows.Length - 1; ix1++)
						{
							string[] Fields = Strings.Split(Rows[ix1], "\t");
							if (Fields.Length > 0)
							{

								// Field layout: VDF_INSERT; S7; name; type code; 0; area code;
								// address; size class; 0; 0; initial value. For example, "Motor /
								// M10.3 / BOOL / start" with both boxes checked gives
								// "VDF_INSERT;S7;Motor [M10.3] //start;1;0;30000;10.3;1;0;0;0;".
								ClipTxt += "VDF_INSERT;";
								ClipTxt += "S7;";
								string s7_name = Fields[0];
								if (chkUseAdress.Checked)
								{
									s7_name += " [" + Fields[1] + "]";
								}
								if (chkUseComments.Checked)
								{
									s7_name += " //" + Fields[3];
								}
								// Semicolons in the name become spaces, so the name cannot break
								// the field layout.
								ClipTxt += Strings.Replace(s7_name, ";", " ", 1, -1, CompareMethod.Binary);
								ClipTxt += ";";
								// The size class is 1 for BOOL, BYTE, INT and WORD, 2 for DINT and
								// REAL, and 0 for any other type.
								int s7_type = 0;
								string init_val = "0";

								// The type codes are BOOL 1, BYTE 2, INT 3, DINT 4, REAL 5, WORD
								// 7, and 0 for anything else.
								string s7_typ = Fields[2];
                                if (s7_typ == "BOOL")
								{
									ClipTxt += "1;";
									s7_type = 1;
                                }
								else if (s7_typ == "BYTE")
								{
									ClipTxt += "2;";
									s7_type = 1;
                                }
                                else if (s7_typ == "INT")
								{
									ClipTxt += "3;";
									s7_type = 1;
                                }
                                else if (s7_typ == "DINT")
								{
									ClipTxt += "4;";
									s7_type = 2;
                                }
                                else if (s7_typ == "REAL")
								{
									ClipTxt += "5;";
									s7_type = 2;
                                }
                                else if (s7_typ == "WORD")
								{
									ClipTxt += "7;";
									s7_type = 1;
                                }
                                else
								{
									ClipTxt += "0;";
                                }


                                ClipTxt += "0;";
                                string val = "";
                                // An address starting with M adds area code 30000 followed by the
                                // address without its first character.
                                if (string.Copy(Strings.Left(Fields[1], 1)) == string.Copy("M"))
								{
									ClipTxt += "30000;";
                                    val = Strings.Right(Fields[1], Fields[1].Length - 1);
                                    ClipTxt += val + ";";
                                }

                                // The I, Q and DB tests look anywhere in the address, not only at
                                // its start. A single address can therefore add more than one
                                // area/address pair, or none at all.
                                if (Strings.InStr(1, Fields[1], "I", CompareMethod.Binary) > 0)
								{
									ClipTxt += "30001;";
                                    val = Strings.Right(Fields[1], Fields[1].Length - 1);
                                    ClipTxt += val + ";";
                                }

                                if (Strings.InStr(1, Fields[1], "Q", CompareMethod.Binary) > 0)
								{
									ClipTxt += "30002;";
                                    val = Strings.Right(Fields[1], Fields[1].Length - 1);
                                    ClipTxt += val + ";";
                                }

                                // For DB addresses no area code is written, only the address
                                // without its first character.
                                if (Strings.InStr(1, Fields[1], "DB", CompareMethod.Binary) > 0)
								{
                                    val = Strings.Right(Fields[1], Fields[1].Length - 1);
                                    ClipTxt += val + ";";
                                }


                                //;Typ
								ClipTxt += s7_type.ToString() + ";";
                                //;Syncronization
                                ClipTxt += "0;";
                                //; no reset
                                ClipTxt += "0;";
                                //; initialing
                                ClipTxt += init_val + ";";


                                ClipTxt += "\r";

                            }
                        }

                    }

                    if (ClipTxt.Length > 0)
					{
						// The text goes out as a copy drag and returns only when the drop finishes
						// or is cancelled.
						dgvResults.DoDragDrop(ClipTxt, System.Windows.Forms.DragDropEffects.Copy);
					}

				}
			}
			catch (Exception ex)
			{
			}
		}

		private void btnCancel_Click(System.Object sender, System.EventArgs e)
		{

			Close();
		}

		/// <summary>
		/// Button1 is enabled only when the typed folder exists with an ombstx\offline subfolder.
		/// The check runs on every keystroke.
		/// </summary>
		private void TextBox1_TextChanged(System.Object sender, System.EventArgs e)
		{

			if (TextBox1.Text.Length == 0)
			{
				Button1.Enabled = false;
				return;
			}
			else if (!System.IO.Directory.Exists(Path.Combine(TextBox1.Text, "ombstx", "offline")))
			{
				Button1.Enabled = false;
				return;
			}

			Button1.Enabled = true;
		}
		/// <summary>
		/// Opens at most one search window at a time. A new one is created only when none exists
		/// yet or the previous one has been disposed.
		/// </summary>
		private void Button3_Click(System.Object sender, System.EventArgs e)
		{
			if (m_searchWindow is null || m_searchWindow.IsDisposed == true)
			{
				System.Windows.Forms.DataGridView searchGrid = dgvResults;
				// The grid is passed by reference, so the search window may replace it.
				frmSearch searchWindow = new frmSearch(ref searchGrid, false);
				// Assigning the property again runs its setter, which moves the MouseDown and
				// CellClick handlers to the grid that came back.
				dgvResults = searchGrid;
				m_searchWindow = searchWindow;
				m_searchWindow.Show();
			}
		}
	}
}
