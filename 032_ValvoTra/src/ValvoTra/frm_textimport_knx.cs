/*
 * Lets the user pick a tab-separated export file, turns each data line into an
 * address/group/name/comment record, shows the records in a grid and lets the user drag selected
 * rows out as semicolon-separated insert lines. On Load the texts are translated and, while no
 * path is set, OpenDialog runs; choosing a file or clicking Button1 calls Aktualisieren, which
 * rebuilds Symbolliste and the grid. Symbolliste holds the parsed records keyed by a packed
 * integer address, ov holds the last dragged clipboard text, and Kanalnr is written into every
 * dragged line.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
	[Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
	public class frm_textimport_knx : System.Windows.Forms.Form
	{
		public frm_textimport_knx()
		{
			Load += new EventHandler(frm_textimport_knx_Load);
			// InitializeComponent assigns each control through the properties below, and those
			// setters attach the Click, MouseDown and TextChanged handlers at that moment.
			InitializeComponent();
		}

		//Form overrides dispose to clean up the component list.
		[DebuggerNonUserCode]
		protected override void Dispose(bool disposing)
		{
			try
			{
				if (disposing && components != null)
				{
					components.Dispose();
				}
			}
			finally
			{
				// Runs in finally so the form's own resources are released even if disposing the
				// component list throws.
				base.Dispose(disposing);
			}
		}

		//Required by the Windows Form Designer
		private System.ComponentModel.IContainer components;

		//NOTE: The following procedure is required by the Windows Form Designer
		//It can be modified using the Windows Form Designer.  
		//Do not modify it using the code editor.
		[DebuggerStepThrough()]
		private void InitializeComponent()
		{
			this.chkUseComments = new System.Windows.Forms.CheckBox();
			this.btnCancel = new System.Windows.Forms.Button();
			this.dgvResults = new System.Windows.Forms.DataGridView();
			this.Adresse = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.ITEMNAME = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.VarType = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.Description = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.TextBox1 = new System.Windows.Forms.TextBox();
			this.Button2 = new System.Windows.Forms.Button();
			this.Button1 = new System.Windows.Forms.Button();
			this.OpenFileDialog1 = new System.Windows.Forms.OpenFileDialog();
			this.chkUseGruppenName = new System.Windows.Forms.CheckBox();
			this.DataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.DataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.DataGridViewTextBoxColumn3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.DataGridViewTextBoxColumn4 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.Button3 = new System.Windows.Forms.Button();
			((System.ComponentModel.ISupportInitialize)(this.dgvResults)).BeginInit();
			this.SuspendLayout();
			this.chkUseComments.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Bottom);
			this.chkUseComments.AutoSize = true;
			this.chkUseComments.Location = new System.Drawing.Point(222, 390);
			this.chkUseComments.Name = "chkUseComments";
			this.chkUseComments.Size = new System.Drawing.Size(91, 17);
			this.chkUseComments.TabIndex = 41;
			this.chkUseComments.Text = "*useComment";
			this.chkUseComments.UseVisualStyleBackColor = true;
			//
			//btnCancel
			//
			this.btnCancel.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Right | System.Windows.Forms.AnchorStyles.Bottom);
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnCancel.Image = global::ValvoTra.My.Resources.Resources.btnCancel_24;
			this.btnCancel.Location = new System.Drawing.Point(678, 364);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Size = new System.Drawing.Size(96, 29);
			this.btnCancel.TabIndex = 40;
			this.btnCancel.Text = "*btnCancel";
			this.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
			this.btnCancel.UseVisualStyleBackColor = true;
			//
			//dgvResults
			//
			this.dgvResults.AllowUserToAddRows = false;
			this.dgvResults.AllowUserToDeleteRows = false;
			this.dgvResults.AllowUserToResizeRows = false;
			this.dgvResults.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Right | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Top);
			this.dgvResults.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.dgvResults.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
				this.Adresse,
				this.ITEMNAME,
				this.VarType,
				this.Description
			});
			this.dgvResults.Location = new System.Drawing.Point(3, 1);
			this.dgvResults.Name = "dgvResults";
			this.dgvResults.ReadOnly = true;
			this.dgvResults.RowHeadersVisible = false;
			this.dgvResults.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
			this.dgvResults.Size = new System.Drawing.Size(781, 357);
			this.dgvResults.TabIndex = 39;
			//
			//Adresse
			//
			this.Adresse.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
			this.Adresse.FillWeight = 10;
			this.Adresse.HeaderText = "*Adresse";
			this.Adresse.MinimumWidth = 20;
			this.Adresse.Name = "Adresse";
			this.Adresse.ReadOnly = true;
			this.Adresse.Resizable = System.Windows.Forms.DataGridViewTriState.False;
			this.Adresse.Width = 60;
			//
			//ITEMNAME
			//
			this.ITEMNAME.HeaderText = "*GRUPPENNAME";
			this.ITEMNAME.MinimumWidth = 20;
			this.ITEMNAME.Name = "ITEMNAME";
			this.ITEMNAME.ReadOnly = true;
			this.ITEMNAME.Width = 200;
			//
			//VarType
			//
			this.VarType.HeaderText = "*Name";
			this.VarType.MinimumWidth = 20;
			this.VarType.Name = "VarType";
			this.VarType.ReadOnly = true;
			//
			//Description
			//
			this.Description.HeaderText = "*ItemDescription";
			this.Description.Name = "Description";
			this.Description.ReadOnly = true;
			this.Description.Width = 300;
			//
			//TextBox1
			//
			this.TextBox1.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Bottom);
			this.TextBox1.Location = new System.Drawing.Point(3, 364);
			this.TextBox1.Name = "TextBox1";
			this.TextBox1.Size = new System.Drawing.Size(515, 20);
			this.TextBox1.TabIndex = 38;
			//
			//Button2
			//
			this.Button2.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Bottom);
			this.Button2.Location = new System.Drawing.Point(533, 364);
			this.Button2.Name = "Button2";
			this.Button2.Size = new System.Drawing.Size(31, 23);
			this.Button2.TabIndex = 37;
			this.Button2.Text = "...";
			this.Button2.UseVisualStyleBackColor = true;
			//
			//Button1
			//
			this.Button1.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Right | System.Windows.Forms.AnchorStyles.Bottom);
			this.Button1.Enabled = false;
			this.Button1.Image = global::ValvoTra.My.Resources.Resources._16x16_Refresh;
			this.Button1.Location = new System.Drawing.Point(572, 364);
			this.Button1.Name = "Button1";
			this.Button1.Size = new System.Drawing.Size(100, 29);
			this.Button1.TabIndex = 36;
			this.Button1.Text = "*frmOption_HTML_btnUpdate";
			this.Button1.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
			this.Button1.UseVisualStyleBackColor = true;
			//
			//OpenFileDialog1
			//
			this.OpenFileDialog1.DefaultExt = "EXP";
			this.OpenFileDialog1.FileName = "OpenFileDialog1";
			//
			//chkUseGruppenName
			//
			this.chkUseGruppenName.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Bottom);
			this.chkUseGruppenName.AutoSize = true;
			this.chkUseGruppenName.Location = new System.Drawing.Point(12, 390);
			this.chkUseGruppenName.Name = "chkUseGruppenName";
			this.chkUseGruppenName.Size = new System.Drawing.Size(118, 17);
			this.chkUseGruppenName.TabIndex = 42;
			this.chkUseGruppenName.Text = "*UseGruppenName";
			this.chkUseGruppenName.UseVisualStyleBackColor = true;
			//
			//DataGridViewTextBoxColumn1
			//
			this.DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
			this.DataGridViewTextBoxColumn1.FillWeight = 80;
			this.DataGridViewTextBoxColumn1.HeaderText = "*Adresse";
			this.DataGridViewTextBoxColumn1.MinimumWidth = 20;
			this.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1";
			this.DataGridViewTextBoxColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.False;
			//
			//DataGridViewTextBoxColumn2
			//
			this.DataGridViewTextBoxColumn2.HeaderText = "*GRUPPENNAME";
			this.DataGridViewTextBoxColumn2.MinimumWidth = 20;
			this.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2";
			this.DataGridViewTextBoxColumn2.Width = 200;
			//
			//DataGridViewTextBoxColumn3
			//
			this.DataGridViewTextBoxColumn3.HeaderText = "*Name";
			this.DataGridViewTextBoxColumn3.MinimumWidth = 20;
			this.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3";
			//
			//DataGridViewTextBoxColumn4
			//
			this.DataGridViewTextBoxColumn4.HeaderText = "*ItemDescription";
			this.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4";
			this.DataGridViewTextBoxColumn4.Width = 300;
			//
			//Button3
			//
			this.Button3.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Bottom);
			this.Button3.Image = global::ValvoTra.My.Resources.Resources.BINOCULR;
			this.Button3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.Button3.Location = new System.Drawing.Point(426, 390);
			this.Button3.Name = "Button3";
			this.Button3.Size = new System.Drawing.Size(92, 22);
			this.Button3.TabIndex = 43;
			this.Button3.Text = "*Field_Search";
			this.Button3.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.Button3.UseVisualStyleBackColor = true;
			//
			//frm_textimport_knx
			//
			this.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(786, 412);
			this.Controls.Add(this.Button3);
			this.Controls.Add(this.chkUseGruppenName);
			this.Controls.Add(this.chkUseComments);
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.dgvResults);
			this.Controls.Add(this.TextBox1);
			this.Controls.Add(this.Button2);
			this.Controls.Add(this.Button1);
			this.Name = "frm_textimport_knx";
			this.Text = "*frm_textimport_knx";
			((System.ComponentModel.ISupportInitialize)(this.dgvResults)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		private CheckBox _chkUseComments;

		/// <summary>
		/// When checked, a dragged line gets the comment column appended after " //".
		/// </summary>
		internal virtual CheckBox chkUseComments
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

		private Button _btnCancel;

		internal virtual Button btnCancel
		{
			get
			{
				return _btnCancel;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				// The old control is unhooked before the new one is hooked, so reassigning the
				// property never leaves two subscriptions; a fresh delegate still removes the old
				// one because delegates compare by target and method.
				EventHandler value2 = new EventHandler(btnCancel_Click);
				if (_btnCancel != null)
				{
					_btnCancel.Click -= value2;
				}

				_btnCancel = value;
				if (_btnCancel != null)
				{
					_btnCancel.Click += value2;
				}
			}
		}

		private DataGridView _dgvResults;

		internal virtual DataGridView dgvResults
		{
			get
			{
				return _dgvResults;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				MouseEventHandler value2 = new MouseEventHandler(dgvResults_MouseDown);
				if (_dgvResults != null)
				{
					_dgvResults.MouseDown -= value2;
				}

				_dgvResults = value;
				if (_dgvResults != null)
				{
					_dgvResults.MouseDown += value2;
				}
			}
		}

		private TextBox _TextBox1;

		internal virtual TextBox TextBox1
		{
			get
			{
				return _TextBox1;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value2 = new EventHandler(TextBox1_TextChanged);
				if (_TextBox1 != null)
				{
					_TextBox1.TextChanged -= value2;
				}

				_TextBox1 = value;
				if (_TextBox1 != null)
				{
					_TextBox1.TextChanged += value2;
				}
			}
		}

		private Button _Button2;

		internal virtual Button Button2
		{
			get
			{
				return _Button2;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value2 = new EventHandler(Button2_Click);
				if (_Button2 != null)
				{
					_Button2.Click -= value2;
				}

				_Button2 = value;
				if (_Button2 != null)
				{
					_Button2.Click += value2;
				}
			}
		}

		private Button _Button1;

		internal virtual Button Button1
		{
			get
			{
				return _Button1;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value2 = new EventHandler(Button1_Click);
				if (_Button1 != null)
				{
					_Button1.Click -= value2;
				}

				_Button1 = value;
				if (_Button1 != null)
				{
					_Button1.Click += value2;
				}
			}
		}

		private OpenFileDialog _OpenFileDialog1;

		internal virtual OpenFileDialog OpenFileDialog1
		{
			get
			{
				return _OpenFileDialog1;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_OpenFileDialog1 = value;
			}
		}

		private CheckBox _chkUseGruppenName;

		/// <summary>
		/// When checked, a dragged line puts the group column and a dot in front of the name.
		/// </summary>
		internal virtual CheckBox chkUseGruppenName
		{
			get
			{
				return _chkUseGruppenName;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_chkUseGruppenName = value;
			}
		}

		private DataGridViewTextBoxColumn _Adresse;

		internal virtual DataGridViewTextBoxColumn Adresse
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

		private DataGridViewTextBoxColumn _ITEMNAME;

		internal virtual DataGridViewTextBoxColumn ITEMNAME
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

		private DataGridViewTextBoxColumn _VarType;

		internal virtual DataGridViewTextBoxColumn VarType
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

		private DataGridViewTextBoxColumn _Description;

		internal virtual DataGridViewTextBoxColumn Description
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

		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn1;

		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn1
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

		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn2;

		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn2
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

		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn3;

		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn3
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

		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn4;

		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn4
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

		private Button _Button3;

		internal virtual Button Button3
		{
			get
			{
				return _Button3;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value2 = new EventHandler(Button3_Click);
				if (_Button3 != null)
				{
					_Button3.Click -= value2;
				}

				_Button3 = value;
				if (_Button3 != null)
				{
					_Button3.Click += value2;
				}
			}
		}

		/// <summary>
		/// Keys are packed integer addresses and values boxed Var records; being sorted, index
		/// order is ascending address order, which is the order the grid shows.
		/// </summary>
		private System.Collections.SortedList Symbolliste = new System.Collections.SortedList();

		public struct Var
		{
			public string Gruppen;
			public string Adresse;
			public string Name;
			public string Comment;
		}
		/// <summary>
		/// Written unchanged as the fifth field of each dragged line; 0 until set.
		/// </summary>
		public int Kanalnr;
		/// <summary>
		/// Kept so Button3 opens at most one live search window.
		/// </summary>
		private frmSearch m_searchWindow;

		private void btnCancel_Click(object sender, EventArgs e)
		{
			this.Close();
		}

		private void Button2_Click(object sender, EventArgs e)
		{
			OpenDialog();
		}

		/// <summary>
		/// Starts a copy drag of the selected rows, rebuilt as insert lines; if the clipboard text
		/// equals the last dragged text in ov, nothing happens.
		/// </summary>
		private void dgvResults_MouseDown(object sender, MouseEventArgs e)
		{
			try
			{
				if (dgvResults.GetCellCount(DataGridViewElementStates.Selected) > 0)
				{
					// With full-row selection each row comes back as the address, group, name and
					// comment cells joined by tabs, rows joined by CR LF.
					DataObject dataObj = dgvResults.GetClipboardContent();
					if (dataObj.GetText() != ov)
					{
						ov = dataObj.GetText();
					}
					else
					{
						return;
					}

					string Isstring = "";
					string[] lines = Strings.Split(ov, "\r\n", -1, Microsoft.VisualBasic.CompareMethod.Binary);
					if (lines.Length > 0)
					{
						int iLine;
						int loopTo = lines.Length - 1;
						for (iLine = 0; iLine <= loopTo; iLine++)
						{
							string[] Spalten = Strings.Split(lines[iLine], "\t", -1, Microsoft.VisualBasic.CompareMethod.Binary);
							if (Spalten.Length > 0)
							{
								{
									var withBlock = Spalten;
									Isstring = Isstring + "VDF_INSERT;";
									Isstring = Isstring + "KNX;";
									// Example: cells "1/2/3", "A.B", "N", "x (1 Bit)" with both
									// boxes checked and Kanalnr 0 give "VDF_INSERT;KNX;1/2/3 =
									// A.B.N //x (1 Bit);1;0;A.B;" followed by CR.
									string s = withBlock[0] + " = ";
									if (chkUseGruppenName.Checked && withBlock[1].Trim().Length > 0)
									{
										s = s + withBlock[1].Trim() + ".";
									}

									s = s + withBlock[2].Trim();
									if (chkUseComments.Checked && withBlock[3].Trim().Length > 0)
									{
										s = s + " //" + withBlock[3].Trim();
									}

									// Semicolons inside the expression become spaces because ';'
									// separates the fields.
									Isstring = Isstring + Strings.Replace(s, ";", " ", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);
									Isstring = Isstring + ";";
									// The size code comes from the first tag found in the comment
									// column, whether or not comments are used: 1 Bit gives 1, 2
									// to 6 Bit and 1 Byte give 2, 2 Byte gives 3, 3 and 4 Byte
									// give 4; with no tag no size field is written.
									if (Strings.InStr(1, withBlock[3].Trim(), "(1 Bit)", Microsoft.VisualBasic.CompareMethod.Binary) > 0)
									{
										Isstring = Isstring + "1;";
									}
									else if (Strings.InStr(1, withBlock[3].Trim(), "(2 Bit)", Microsoft.VisualBasic.CompareMethod.Binary) > 0)
									{
										Isstring = Isstring + "2;";
									}
									else if (Strings.InStr(1, withBlock[3].Trim(), "(3 Bit)", Microsoft.VisualBasic.CompareMethod.Binary) > 0)
									{
										Isstring = Isstring + "2;";
									}
									else if (Strings.InStr(1, withBlock[3].Trim(), "(4 Bit)", Microsoft.VisualBasic.CompareMethod.Binary) > 0)
									{
										Isstring = Isstring + "2;";
									}
									else if (Strings.InStr(1, withBlock[3].Trim(), "(5 Bit)", Microsoft.VisualBasic.CompareMethod.Binary) > 0)
									{
										Isstring = Isstring + "2;";
									}
									else if (Strings.InStr(1, withBlock[3].Trim(), "(6 Bit)", Microsoft.VisualBasic.CompareMethod.Binary) > 0)
									{
										Isstring = Isstring + "2;";
									}
									else if (Strings.InStr(1, withBlock[3].Trim(), "(1 Byte)", Microsoft.VisualBasic.CompareMethod.Binary) > 0)
									{
										Isstring = Isstring + "2;";
									}
									else if (Strings.InStr(1, withBlock[3].Trim(), "(2 Byte)", Microsoft.VisualBasic.CompareMethod.Binary) > 0)
									{
										Isstring = Isstring + "3;";
									}
									else if (Strings.InStr(1, withBlock[3].Trim(), "(3 Byte)", Microsoft.VisualBasic.CompareMethod.Binary) > 0)
									{
										Isstring = Isstring + "4;";
									}
									else if (Strings.InStr(1, withBlock[3].Trim(), "(4 Byte)", Microsoft.VisualBasic.CompareMethod.Binary) > 0)
									{
										Isstring = Isstring + "4;";
									}

									Isstring = Isstring + Kanalnr.ToString() + ";";
									Isstring = Isstring + withBlock[1] + ";";
									// Each insert line ends with a bare CR.
									Isstring = Isstring + "\r";
								}
							}
						}
					}

					if (Isstring.Length > 0)
					{
						// Blocks until the drop ends; only a copy effect is offered.
						dgvResults.DoDragDrop(Isstring, DragDropEffects.Copy);
					}
				}
			}
			catch (Exception ex)
			{
			}
		}

		/// <summary>
		/// Reloads the file named in TextBox1, replacing Symbolliste and refilling the grid; any
		/// exception inside is shown in a message box.
		/// </summary>
		public void Aktualisieren()
		{
			Var temp = default;
			try
			{
				string FileName = TextBox1.Text;
				// On a missing file the earlier list and grid stay as they were.
				if (System.IO.File.Exists(FileName) == false)
				{
					Interaction.MsgBox("File " + FileName + "not found !");
					return;
				}

				string IsKopfzeile = "";
				Symbolliste.Clear();
				this.UseWaitCursor = true;
				var fs = new System.IO.FileStream(FileName, System.IO.FileMode.Open, System.IO.FileAccess.Read);
				// Buffer length is fs.Length - 1 + 1, so the whole file is read in one call.
				var rawdata = new byte[Convert.ToInt32(fs.Length - 1) + 1];
				fs.Read(rawdata, 0, rawdata.Length);
				fs.Close();
				string AlleZeilen = System.Text.Encoding.Default.GetString(rawdata);
				// Splits on CR only; a leading LF left on each line is turned into a space and
				// trimmed by RemoveUnNeededChars.
				string[] Zeilen = AlleZeilen.Split(new[] {
				Constants.vbCr[0]
			});
				bool readKopf = false;
				foreach (string Zeile in Zeilen)
				{
					if (Zeile.Length > 1)
					{
						// The first line longer than one character is taken as a header and later
						// becomes the window title; it is not cleaned.
						if (readKopf == false)
						{
							IsKopfzeile = Zeile;
							readKopf = true;
						}
						else
						{
							string sZeile = Zeile;
							sZeile = RemoveUnNeededChars(sZeile);
							string[] spalten = sZeile.Split(new[] {
							Constants.vbTab[0]
						});
							int i;
							if (spalten.Length > 0)
							{
								string Adresse = spalten[0];
								string Gruppen = "";
								string SubGruppen = "";
								// Example: "Main.Sub.1/2/3" gives Gruppen "Main", SubGruppen "Sub"
								// and Adresse "1/2/3"; a first column with no dot adds no record.
								int pos = Strings.InStr(1, Adresse, ".", Microsoft.VisualBasic.CompareMethod.Binary);
								if (pos > 0)
								{
									Gruppen = Strings.Left(Adresse, pos - 1);
									Adresse = Strings.Right(Adresse, Adresse.Length - pos);

									pos = Strings.InStr(1, Adresse, ".", Microsoft.VisualBasic.CompareMethod.Binary);
									if (pos > 0)
									{
										SubGruppen = Strings.Left(Adresse, pos - 1);
										Adresse = Strings.Right(Adresse, Adresse.Length - pos);
									}

									{
										// withBlock2 is a copy of the struct temp, so temp keeps
										// its default fields and each record starts from empty
										// strings.
										var withBlock2 = temp;
										withBlock2.Adresse = "";
										withBlock2.Comment = "";
										withBlock2.Gruppen = "";
										withBlock2.Name = "";
										int AdresseUint32 = 0;
										withBlock2.Gruppen = Gruppen + "." + SubGruppen;
										withBlock2.Adresse = Adresse;
										string[] Splitted = Strings.Split(withBlock2.Adresse, "/", -1, Microsoft.VisualBasic.CompareMethod.Binary);
										if (Splitted.Length == 3)
										{
											// Example: 1/2/3 packs to 1*65536 + 2*256 + 3 = 66051;
											// a part that is not a number throws and ends the
											// whole import through the catch below.
											AdresseUint32 = Conversions.ToInteger(Splitted[0]) * 65536 + Conversions.ToInteger(Splitted[1]) * 256 + Conversions.ToInteger(Splitted[2]);
										}

										// A data line with only one column throws here, which also
										// ends the import.
										withBlock2.Name = spalten[1];
										int loopTo1 = spalten.Length - 1;
										// Columns from index 2 onward are joined with single
										// spaces and trimmed into the comment.
										for (i = 2; i <= loopTo1; i++)
										{
											withBlock2.Comment = withBlock2.Comment + spalten[i] + " ";
										}

										withBlock2.Comment = withBlock2.Comment.Trim();
										// An address without exactly three slash parts stays 0, so
										// its record is dropped.
										if (AdresseUint32 > 0)
										{
											// On a duplicate address the first record is kept and
											// both are shown in a message.
											if (Symbolliste.ContainsKey(AdresseUint32))
											{
												string Msg = "";
												Msg = withBlock2.Adresse + "\r\n" + withBlock2.Comment + "\r\n\r\n" + " already loaded !" + "\r\n\r\n";
												Var ExistingVar;
												object argvalue = Symbolliste[AdresseUint32];
												if (argvalue == null)
												{
													ExistingVar = temp;
												}
												else
												{
													ExistingVar = (Var)argvalue;
												}

												Msg = Msg + ExistingVar.Adresse + " " + ExistingVar.Name;
												Interaction.MsgBox(Msg);
											}
											else
											{
												Symbolliste.Add(AdresseUint32, withBlock2);
											}
										}
									}
								}
							}
						}
					}
				}

				// The header becomes the title even when no record was loaded.
				Text = IsKopfzeile;
				// Only when at least one record was loaded are the old rows cleared and refilled.
				if (Symbolliste.Count > 0)
				{
					dgvResults.Visible = true;
					dgvResults.Rows.Clear();
					int RowColour = 0;
					int loopTo2 = Symbolliste.Count - 1;
					for (int i = 0; i <= loopTo2; i++)
					{
						object argvalue1 = Symbolliste.GetByIndex(i);
						Var itm;
						if (argvalue1 == null)
						{
							itm = temp;
						}
						else
						{
							itm = (Var)argvalue1;
						}

						dgvResults.Rows.Add();
						dgvResults[0, dgvResults.Rows.Count - 1].Value = itm.Adresse;
						dgvResults[1, dgvResults.Rows.Count - 1].Value = itm.Gruppen;
						dgvResults[2, dgvResults.Rows.Count - 1].Value = itm.Name;
						dgvResults[3, dgvResults.Rows.Count - 1].Value = itm.Comment;
						// RowColour runs 1, 2→0, 1, …: the first row and every second after it are
						// green, the others yellow.
						RowColour = RowColour + 1;
						if (RowColour == 1)
						{
							int jbuilder = 0;
							// Colours the four cells, indexes 0 to 3, of the row just added.
							do
							{
								dgvResults[jbuilder, dgvResults.Rows.Count - 1].Style.BackColor = Color.FromArgb(200, 255, 200);
								jbuilder = jbuilder + 1;
							}
							while (jbuilder <= 3);
						}
						else
						{
							int jbuilder = 0;
							do
							{
								dgvResults[jbuilder, dgvResults.Rows.Count - 1].Style.BackColor = Color.FromArgb(255, 255, 200);
								jbuilder = jbuilder + 1;
							}
							while (jbuilder <= 3);
							RowColour = 0;
						}
					}
				}

				dgvResults.Visible = true;
				this.UseWaitCursor = false;
			}
			catch (Exception ex)
			{
				// Cursor is reset before the message box so the user is not left with a wait
				// cursor.
				this.UseWaitCursor = false;
				Interaction.MsgBox("error importing!" + Constants.vbCrLf + ex.ToString());
			}
			dgvResults.Visible = true;
			this.UseWaitCursor = false;
		}

		/// <summary>
		/// Keeps tabs and characters whose code is above 29, turns every other character into a
		/// space and trims the result; example "\nA\tB" becomes "A\tB".
		/// </summary>
		private string RemoveUnNeededChars(string Instring)
		{
			string s = "";
			int i;
			for (i = 1; i <= Instring.Length; i++)
			{
				int Asc = Strings.Asc(Strings.Mid(Instring, i, 1));
				if (Asc > 29 | Asc == 9)
				{
					s = s + Strings.Mid(Instring, i, 1);
				}
				else
				{
					s = s + " ";
				}
			}

			return s.Trim();
		}

		/// <summary>
		/// Holds the clipboard text of the last drag, so a repeated MouseDown on the same selection
		/// starts no new drag.
		/// </summary>
		private string ov = "";
		private void OpenDialog()
		{
			OpenFileDialog1.Filter = "EIB Session File (OPC-Export) *.ESF|*.ESF";
			OpenFileDialog1.FilterIndex = 0;
			// Preselects the current path in the dialog.
			if (TextBox1.Text.Length > 0)
				OpenFileDialog1.FileName = TextBox1.Text;

			try
			{
				if (OpenFileDialog1.ShowDialog() == System.Windows.Forms.DialogResult.OK)
				{
					TextBox1.Text = OpenFileDialog1.FileName;
					// The file is loaded only when the user confirms with OK.
					Aktualisieren();
				}
			}
			catch (Exception ex)
			{
				// Clearing the path also disables Button1 through TextBox1_TextChanged.
				TextBox1.Text = "";
			}
		}

		private void Button1_Click(object sender, EventArgs e)
		{
			Aktualisieren();
		}

		/// <summary>
		/// Button1 stays enabled only while the path is non-empty and names an existing file.
		/// </summary>
		private void TextBox1_TextChanged(object sender, EventArgs e)
		{
			if (TextBox1.Text.Length == 0)
			{
				Button1.Enabled = false;
				return;
			}

			if (System.IO.File.Exists(TextBox1.Text) == false)
			{
				Button1.Enabled = false;
				return;
			}

			Button1.Enabled = true;
		}

		private void frm_textimport_knx_Load(object sender, EventArgs e)
		{
			GlobalFile.SetLanguageInForm(this);
			// Only top-level controls are translated here; grid column headers need the separate
			// loop below.
			foreach (Control itm in this.Controls)
				itm.Text = GlobalFile.Language.GetString(itm.Text);

			foreach (DataGridViewColumn dgvc in dgvResults.Columns)
				dgvc.HeaderCell.Value = GlobalFile.Language.GetString(Conversions.ToString(dgvc.HeaderCell.Value));
			Text = GlobalFile.Language.GetString(Text);
			// With no path yet, the file dialog opens as soon as the form loads.
			if (TextBox1.Text.Length == 0)
			{
				OpenDialog();
			}
		}

		private void Button3_Click(object sender, EventArgs e)
		{
			// When a live search window already exists, a click does nothing.
			if (m_searchWindow == null || m_searchWindow.IsDisposed == true)
			{
				var argdgvSearchable = dgvResults;
				m_searchWindow = new frmSearch(ref argdgvSearchable, false);
				// The grid comes back by ref and is assigned through the property, whose setter
				// unhooks MouseDown before hooking it again, so no second handler is added.
				dgvResults = argdgvSearchable;
				m_searchWindow.Show();
			}
		}
	}
}
