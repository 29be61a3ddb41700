/*
 * Dialog that lets the user pick a bit offset and a bit count, or a word count, for one process
 * variable addressed by group and variable number, within limits set by a PVRestrictions object.
 * The constructors store the address and the restrictions. Load translates texts, calls setMode to
 * fill either the offset and bit-count grids or the word grid, preselects the stored values and
 * only then attaches the offset and bit-count filters. While the dialog is open, the offset and
 * bit-count grids hide each other's rows that would not fit, and the word grid and the numeric
 * field follow each other. OK, a double-click in the word grid or the grid handlers write the
 * choice into m_pv, which callers read back through Offset, BitAnzahl and PV after the dialog
 * closes.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using System.Linq;
using System.Text;
using static System.Math;
using Microsoft.VisualBasic;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic.CompilerServices;
using static System.Convert;

namespace ValvoTra
{
	/// <summary>
	/// Layout lives in InitializeComponent. Every control is held behind a synchronized property,
	/// and the properties for btnOK, nudCharCount and dgvWord also attach their event handlers at
	/// the moment InitializeComponent assigns the control.
	/// </summary>
	[Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
	public class frmOffSet_BitCount : Form
	{
		
		//From-Klasse überschreibt den Dispose-Aufruf, um die Komponentenliste zu bereinigen.
		[DebuggerNonUserCode()]
		protected override void Dispose(bool disposing)
		{
			// Releases the component container on explicit disposal; base.Dispose sits in finally
			// so it runs even if that throws.
			try
			{
				if (disposing && components != null)
				{
					components.Dispose();
				}
			}
			finally
			{
				base.Dispose(disposing);
			}
		}

		//Für den Windows Form-Designer ist die folgende Prozedur erforderlich.
		//Sie kann mit dem Windows Form-Designer modifiziert werden.
		//Die Verwendung des Code-Editors ist nicht zulässig.
		[DebuggerStepThrough()]
		private void InitializeComponent()
		{
			this.txtGlobalname = new System.Windows.Forms.TextBox();
			this.grpGlobalname = new System.Windows.Forms.GroupBox();
			this.grpOffsetBitCount = new System.Windows.Forms.GroupBox();
			this.dgvOffset = new System.Windows.Forms.DataGridView();
			this.dgvBitCount = new System.Windows.Forms.DataGridView();
			this.clmOffset = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.clbBitName = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.DataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.btnOK = new System.Windows.Forms.Button();
			this.grpWord = new System.Windows.Forms.GroupBox();
			this.lblText = new System.Windows.Forms.Label();
			this.nudCharCount = new System.Windows.Forms.NumericUpDown();
			this.dgvWord = new System.Windows.Forms.DataGridView();
			this.grpGlobalname.SuspendLayout();
			this.grpOffsetBitCount.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.dgvOffset)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.dgvBitCount)).BeginInit();
			this.grpWord.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.nudCharCount)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.dgvWord)).BeginInit();
			this.SuspendLayout();
			// 
			// txtGlobalname
			// 
			this.txtGlobalname.Anchor = (AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right));
			this.txtGlobalname.Location = new System.Drawing.Point(10, 18);
			this.txtGlobalname.Name = "txtGlobalname";
			this.txtGlobalname.ReadOnly = true;
			this.txtGlobalname.Size = new System.Drawing.Size(256, 20);
			this.txtGlobalname.TabIndex = 4;
			// 
			// grpGlobalname
			// 
			this.grpGlobalname.Anchor = (AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right));
			this.grpGlobalname.Controls.Add(this.txtGlobalname);
			this.grpGlobalname.Location = new System.Drawing.Point(7, 6);
			this.grpGlobalname.Name = "grpGlobalname";
			this.grpGlobalname.Size = new System.Drawing.Size(275, 44);
			this.grpGlobalname.TabIndex = 5;
			this.grpGlobalname.TabStop = false;
			this.grpGlobalname.Text = "*frmOffSet_BitCount_grpGlobalname";
			// 
			// grpOffsetBitCount
			// 
			this.grpOffsetBitCount.Anchor = (AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right));
			this.grpOffsetBitCount.Controls.Add(this.dgvOffset);
			this.grpOffsetBitCount.Controls.Add(this.dgvBitCount);
			this.grpOffsetBitCount.Location = new System.Drawing.Point(7, 56);
			this.grpOffsetBitCount.Name = "grpOffsetBitCount";
			this.grpOffsetBitCount.Size = new System.Drawing.Size(275, 355);
			this.grpOffsetBitCount.TabIndex = 6;
			this.grpOffsetBitCount.TabStop = false;
			// 
			// dgvOffset
			// 
			this.dgvOffset.AllowUserToAddRows = false;
			this.dgvOffset.AllowUserToDeleteRows = false;
			this.dgvOffset.AllowUserToResizeColumns = false;
			this.dgvOffset.AllowUserToResizeRows = false;
			this.dgvOffset.Anchor = (AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right));
			var _dgvOffsetCellStyle1 = new DataGridViewCellStyle();
			_dgvOffsetCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
			_dgvOffsetCellStyle1.BackColor = System.Drawing.SystemColors.Control;
			_dgvOffsetCellStyle1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
			_dgvOffsetCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText;
			_dgvOffsetCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight;
			_dgvOffsetCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
			_dgvOffsetCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
			this.dgvOffset.ColumnHeadersDefaultCellStyle = _dgvOffsetCellStyle1;
			this.dgvOffset.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.dgvOffset.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {this.clmOffset, this.clbBitName});
			this.dgvOffset.Location = new System.Drawing.Point(6, 13);
			this.dgvOffset.Name = "dgvOffset";
			this.dgvOffset.ReadOnly = true;
			this.dgvOffset.RowHeadersVisible = false;
			this.dgvOffset.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing;
			this.dgvOffset.RowTemplate.Height = 17;
			this.dgvOffset.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
			this.dgvOffset.Size = new System.Drawing.Size(179, 334);
			this.dgvOffset.StandardTab = true;
			this.dgvOffset.TabIndex = 8;
			// 
			// dgvBitCount
			// 
			this.dgvBitCount.AllowUserToAddRows = false;
			this.dgvBitCount.AllowUserToDeleteRows = false;
			this.dgvBitCount.AllowUserToResizeColumns = false;
			this.dgvBitCount.AllowUserToResizeRows = false;
			this.dgvBitCount.Anchor = (AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Right));
			this.dgvBitCount.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.dgvBitCount.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {this.DataGridViewTextBoxColumn1});
			this.dgvBitCount.Location = new System.Drawing.Point(191, 13);
			this.dgvBitCount.MultiSelect = false;
			this.dgvBitCount.Name = "dgvBitCount";
			this.dgvBitCount.ReadOnly = true;
			this.dgvBitCount.RowHeadersVisible = false;
			this.dgvBitCount.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing;
			this.dgvBitCount.RowTemplate.Height = 17;
			this.dgvBitCount.Size = new System.Drawing.Size(75, 334);
			this.dgvBitCount.StandardTab = true;
			this.dgvBitCount.TabIndex = 9;
			// 
			// clmOffset
			// 
			this.clmOffset.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
			var _clmOffsetCellStyle3 = new DataGridViewCellStyle();
			_clmOffsetCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight;
			this.clmOffset.DefaultCellStyle = _clmOffsetCellStyle3;
			this.clmOffset.FillWeight = 40;
			this.clmOffset.HeaderText = "Offset";
			this.clmOffset.Name = "clmOffset";
			this.clmOffset.ReadOnly = true;
			this.clmOffset.Resizable = System.Windows.Forms.DataGridViewTriState.False;
			this.clmOffset.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
			this.clmOffset.Width = 40;
			// 
			// clbBitName
			// 
			this.clbBitName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
			this.clbBitName.HeaderText = "BitName";
			this.clbBitName.Name = "clbBitName";
			this.clbBitName.ReadOnly = true;
			this.clbBitName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
			// 
			// DataGridViewTextBoxColumn1
			// 
			this.DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
			this.DataGridViewTextBoxColumn1.HeaderText = "Bitanzahl";
			this.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1";
			this.DataGridViewTextBoxColumn1.ReadOnly = true;
			this.DataGridViewTextBoxColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.False;
			this.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
			// 
			// btnOK
			// 
			this.btnOK.Anchor = (AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right));
			this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.btnOK.Image = My.Resources.Resources.btnOK_24;
			this.btnOK.Location = new System.Drawing.Point(174, 417);
			this.btnOK.Name = "btnOK";
			this.btnOK.Size = new System.Drawing.Size(108, 29);
			this.btnOK.TabIndex = 7;
			this.btnOK.Text = "*btnOK";
			this.btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
			this.btnOK.UseVisualStyleBackColor = true;
			// 
			// grpWord
			// 
			this.grpWord.Anchor = (AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right));
			this.grpWord.Controls.Add(this.lblText);
			this.grpWord.Controls.Add(this.nudCharCount);
			this.grpWord.Controls.Add(this.dgvWord);
			this.grpWord.Location = new System.Drawing.Point(7, 429);
			this.grpWord.Name = "grpWord";
			this.grpWord.Size = new System.Drawing.Size(275, 360);
			this.grpWord.TabIndex = 8;
			this.grpWord.TabStop = false;
			this.grpWord.Text = "*frmOffset_Bitcount_grpWord";
			// 
			// lblText
			// 
			this.lblText.AutoSize = true;
			this.lblText.Location = new System.Drawing.Point(15, 18);
			this.lblText.Name = "lblText";
			this.lblText.Size = new System.Drawing.Size(0, 13);
			this.lblText.TabIndex = 12;
			// 
			// nudCharCount
			// 
			this.nudCharCount.Location = new System.Drawing.Point(134, 16);
			this.nudCharCount.Name = "nudCharCount";
			this.nudCharCount.Size = new System.Drawing.Size(60, 20);
			this.nudCharCount.TabIndex = 11;
			this.nudCharCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			this.nudCharCount.Visible = false;
			// 
			// dgvWord
			// 
			this.dgvWord.AllowUserToAddRows = false;
			this.dgvWord.AllowUserToDeleteRows = false;
			this.dgvWord.AllowUserToResizeColumns = false;
			this.dgvWord.AllowUserToResizeRows = false;
			this.dgvWord.Anchor = (AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right));
			this.dgvWord.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.dgvWord.ColumnHeadersVisible = false;
			var _dgvWordCellStyle1 = new DataGridViewCellStyle();
			_dgvWordCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
			_dgvWordCellStyle1.BackColor = System.Drawing.SystemColors.Window;
			_dgvWordCellStyle1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
			_dgvWordCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText;
			_dgvWordCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight;
			_dgvWordCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
			_dgvWordCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
			this.dgvWord.DefaultCellStyle = _dgvWordCellStyle1;
			this.dgvWord.GridColor = System.Drawing.SystemColors.AppWorkspace;
			this.dgvWord.Location = new System.Drawing.Point(6, 40);
			this.dgvWord.MultiSelect = false;
			this.dgvWord.Name = "dgvWord";
			this.dgvWord.ReadOnly = true;
			this.dgvWord.RowHeadersVisible = false;
			this.dgvWord.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing;
			this.dgvWord.RowTemplate.Height = 17;
			this.dgvWord.Size = new System.Drawing.Size(263, 314);
			this.dgvWord.StandardTab = true;
			this.dgvWord.TabIndex = 10;
			// 
			// frmOffSet_BitCount
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = Color.FromArgb(222, 222, 222);
			this.ClientSize = new System.Drawing.Size(289, 452);
			this.Controls.Add(this.grpWord);
			this.Controls.Add(this.btnOK);
			this.Controls.Add(this.grpOffsetBitCount);
			this.Controls.Add(this.grpGlobalname);
			this.KeyPreview = true;
			this.Name = "frmOffSet_BitCount";
			this.ShowIcon = false;
			this.ShowInTaskbar = false;
			this.Text = "Offset/Bitanzahl wählen";
			this.grpGlobalname.ResumeLayout(false);
			this.grpGlobalname.PerformLayout();
			this.grpOffsetBitCount.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.dgvOffset)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.dgvBitCount)).EndInit();
			this.grpWord.ResumeLayout(false);
			this.grpWord.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.nudCharCount)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.dgvWord)).EndInit();
			this.ResumeLayout(false);
		}
		/// <summary>
		/// Container for non-visual components; Dispose releases it when it is not null.
		/// </summary>
		private IContainer components;
		private TextBox _txtGlobalname;
		
		/// <summary>
		/// Read-only text box that Load fills with the variable's global name from the project
		/// table.
		/// </summary>
		internal virtual TextBox txtGlobalname
		{
			[MethodImpl(MethodImplOptions.Synchronized)]get
			{
				return _txtGlobalname;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]set
			{
				_txtGlobalname = value;
			}
		}
		private GroupBox _grpGlobalname;
		
		internal virtual GroupBox grpGlobalname
		{
			[MethodImpl(MethodImplOptions.Synchronized)]get
			{
				return _grpGlobalname;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]set
			{
				_grpGlobalname = value;
			}
		}
		private GroupBox _grpOffsetBitCount;
		
		internal virtual GroupBox grpOffsetBitCount
		{
			[MethodImpl(MethodImplOptions.Synchronized)]get
			{
				return _grpOffsetBitCount;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]set
			{
				_grpOffsetBitCount = value;
			}
		}

        private Button _btnOK;
        internal virtual Button btnOK
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _btnOK;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // A new delegate for the same method and instance compares equal to the one added
                // earlier, so -= removes the old subscription even though the handler is built
                // anew on each call.
                EventHandler handler = new EventHandler(btnOK_Click);
                // Detaching from the previous button means a replaced control no longer calls
                // btnOK_Click.
                if (_btnOK != null)
                {
                    _btnOK.Click -= handler;
                }

                _btnOK = value;
                if (_btnOK != null)
                {
                    _btnOK.Click += handler;
                }
            }
        }
        private DataGridView _dgvOffset;
		
		internal virtual DataGridView dgvOffset
		{
			[MethodImpl(MethodImplOptions.Synchronized)]get
			{
				return _dgvOffset;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]set
			{
				_dgvOffset = value;
			}
		}
		private DataGridView _dgvBitCount;
		
		internal virtual DataGridView dgvBitCount
		{
			[MethodImpl(MethodImplOptions.Synchronized)]get
			{
				return _dgvBitCount;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]set
			{
				_dgvBitCount = value;
			}
		}
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn1;
		
		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn1
		{
			[MethodImpl(MethodImplOptions.Synchronized)]get
			{
				return _DataGridViewTextBoxColumn1;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]set
			{
				_DataGridViewTextBoxColumn1 = value;
			}
		}
		private DataGridViewTextBoxColumn _clmOffset;
		
		internal virtual DataGridViewTextBoxColumn clmOffset
		{
			[MethodImpl(MethodImplOptions.Synchronized)]get
			{
				return _clmOffset;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]set
			{
				_clmOffset = value;
			}
		}
		private DataGridViewTextBoxColumn _clbBitName;
		
		internal virtual DataGridViewTextBoxColumn clbBitName
		{
			[MethodImpl(MethodImplOptions.Synchronized)]get
			{
				return _clbBitName;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]set
			{
				_clbBitName = value;
			}
		}
		private GroupBox _grpWord;
		
		internal virtual GroupBox grpWord
		{
			[MethodImpl(MethodImplOptions.Synchronized)]get
			{
				return _grpWord;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]set
			{
				_grpWord = value;
			}
		}

        private NumericUpDown _nudCharCount;
        internal virtual NumericUpDown nudCharCount
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _nudCharCount;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // Same pattern as btnOK: ValueChanged moves from the old control to the new one,
                // so nudCharCount_ValueChanged follows whichever control the property holds.
                EventHandler handler = new EventHandler(nudCharCount_ValueChanged);
                if (_nudCharCount != null)
                {
                    _nudCharCount.ValueChanged -= handler;
                }

                _nudCharCount = value;
                if (_nudCharCount != null)
                {
                    _nudCharCount.ValueChanged += handler;
                }
            }
        }

        private DataGridView _dgvWord;
        internal virtual DataGridView dgvWord
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _dgvWord;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // All three word-grid handlers are hooked as soon as InitializeComponent assigns
                // the grid. Unlike the offset and bit-count handlers, they are therefore already
                // active while setMode builds the grid.
                EventHandler handler2 = new EventHandler(dgvWord_CurrentCellChanged);
                DataGridViewCellMouseEventHandler handler = new DataGridViewCellMouseEventHandler(dgvWord_CellMouseDoubleClick);
                DataGridViewCellMouseEventHandler handler3 = new DataGridViewCellMouseEventHandler(dgvWord_CellMouseClick);
                if (_dgvWord != null)
                {
                    _dgvWord.CurrentCellChanged -= handler2;
                    _dgvWord.CellMouseDoubleClick -= handler;
                    _dgvWord.CellMouseClick -= handler3;
                }

                _dgvWord = value;
                if (_dgvWord != null)
                {
                    _dgvWord.CurrentCellChanged += handler2;
                    _dgvWord.CellMouseDoubleClick += handler;
                    _dgvWord.CellMouseClick += handler3;
                }
            }
        }
		private Label _lblText;
		
		internal virtual Label lblText
		{
			[MethodImpl(MethodImplOptions.Synchronized)]get
			{
				return _lblText;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]set
			{
				_lblText = value;
			}
		}
		
		/// <summary>
		/// Working address. The constructors fill it, the grid handlers and btnOK_Click overwrite
		/// Offset and BitAnzahl, and the public properties return it.
		/// </summary>
		private PVADR m_pv;
		/// <summary>
		/// Limits chosen by the caller. setMode, setText, setWordCount and the handlers branch on
		/// its bit-count mode, offset mode, field type and special selection.
		/// </summary>
		private PVRestrictions m_restrictions;
		/// <summary>
		/// Set while dgvWord_CellMouseClick writes nudCharCount, so that nudCharCount_ValueChanged
		/// does not move the grid's current cell in response.
		/// </summary>
		bool valueChangedLock;
		/// <summary>
		/// Saves the window state under an empty key; Load restores it with the same key.
		/// </summary>
		private void frmOffSet_BitCount_FormClosing(Object sender, FormClosingEventArgs e)
		{
			GlobalFile.SaveFormState(this, "");
		}


		/// <summary>
		/// KeyPreview is on, so the form sees Enter before the grids. Enter in the offset grid
		/// moves focus to the bit-count grid, and Enter there presses OK. Other keys, and Enter
		/// while only the word group is shown, pass through unchanged.
		/// </summary>
		private void frmOffSet_BitCount_KeyDown(Object sender, KeyEventArgs e)
		{
			Keys KeyCode = e.KeyCode ;
			switch (KeyCode)
			{
				case Keys.Return:
					
					if (grpOffsetBitCount.Visible)
					{
						if (dgvOffset.Focused == true)
						{
							dgvBitCount.Focus();
							e.Handled = true;
						}
						else if (dgvBitCount.Focused == true)
						{
							btnOK.PerformClick();
							e.Handled = true;
						}
					}
					break;
			}
		}

        /// <summary>
        /// The order here matters: translated texts, saved state, setMode to fill the grids,
        /// preselection of the caller's values, then the handler wiring.
        /// </summary>
        private void frmOffSet_BitCount_Load(Object sender, EventArgs e)
        {
            // Only direct children and their direct children get translated texts; controls nested
            // more than two levels deep are not reached.
            foreach (Control _ControlCurr in this.Controls)
            {
                Control ControlCurr = _ControlCurr;
                ControlCurr.Text = GlobalFile.Language.GetString(ControlCurr.Text);

                foreach (Control _CC in ControlCurr.Controls)
                {
                    Control CC = _CC;
                    CC.Text = GlobalFile.Language.GetString(CC.Text);
                }
            }
            GlobalFile.LoadFormState(this, "");
            setMode();

            // The caller's values are preselected only without a special selection mode. A value
            // of zero or less leaves the default row chosen by setMode.
            if (m_restrictions.getSpecialSelection == SpecialSelectionMode.None)
            {
                if (m_pv.Offset > 0)
                {
                    for (int index = 0, loopTo = dgvOffset.RowCount - 1; index <= loopTo; index++)
                    {
                        // Rows hold their number as text, so Val turns for example "5" into 5 for
                        // the comparison with the stored offset.
                        if (Conversion.Val(dgvOffset[0, index].Value) == m_pv.Offset)
                        {
                            dgvOffset.CurrentCell = dgvOffset[0, index];
                            break;
                        }
                    }
                }

                if (m_pv.BitAnzahl > 0)
                {
                    for (int index = 0, loopTo1 = dgvBitCount.RowCount - 1; index <= loopTo1; index++)
                    {
                        if (Conversion.Val(dgvBitCount[0, index].Value) == m_pv.BitAnzahl)
                        {
                            dgvBitCount.CurrentCell = dgvBitCount[0, index];
                            break;
                        }
                    }
                }
            }

            // Reads the current rows back into m_pv, so after Load the address holds the visible
            // selection even if the caller's value was not in the list. For the offset the row
            // index is stored, which equals the row's text in the modes where setMode numbers the
            // offset rows from 0.
            if (dgvOffset.CurrentCell != null)
                m_pv.Offset = (short)Round(Conversion.Val(dgvOffset.CurrentCell.RowIndex));
            if (dgvBitCount.CurrentCell != null)
                m_pv.BitAnzahl = (short)Round(Conversion.Val(dgvBitCount[0, dgvBitCount.CurrentCell.RowIndex].Value));

            // GR and PV index the project's variable table for the displayed name; the window
            // title becomes group and variable, for example "3/17".
            txtGlobalname.Text = GlobalFile.glbProject.VDF[m_pv.GR, m_pv.PV].GlobalName;
            Text = m_pv.GR.ToString() + "/" + m_pv.PV.ToString();
            if (grpOffsetBitCount.Visible) dgvOffset.Focus();

            // The filters are attached last so the selections made during setup do not hide rows.
            // The offset filter runs on SelectionChanged, so selecting several rows triggers it as
            // well.
            dgvOffset.SelectionChanged += dgvOffset_CurrentCellChanged;
            dgvBitCount.CurrentCellChanged += dgvBitCount_CurrentCellChanged;
        }

        /// <summary>
        /// Preset for the numeric field. setWordCount applies it during Load, so BitVorgabe must be
        /// set before the form is shown.
        /// </summary>
        int m_BitAnzahlVorgabe;
		public int BitVorgabe
		{
			set
			{
				m_BitAnzahlVorgabe = value;
			}
		}

        /// <summary>
        /// Builds the choices from the restrictions. BitCount16 lists 0 to 16 and preselects 16.
        /// BitCount32 adds "32" as row 17 and preselects it. BitCount64 adds "32" and "64" and
        /// preselects 16. The two-value modes list 0/1 or 0/16, preselect the second entry and turn
        /// off multi-row offset selection. WordSelection instead moves the word group to the offset
        /// group's place and fills it through setWordCount and setText.
        /// </summary>
        private void setMode()
        {
            switch (m_restrictions.getBitCount)
            {
                case BitCountMode.BitCount16:
                    {
                        dgvBitCount.RowCount = 17;
                        for (int index = 0; index <= 16; index++)
                            dgvBitCount[0, index].Value = index.ToString();
                        dgvBitCount.CurrentCell = dgvBitCount[0, 16];
                        break;
                    }
                case BitCountMode.BitCount32:
                    {
                        dgvBitCount.RowCount = 18;
                        for (int index = 0; index <= 16; index++)
                            dgvBitCount[0, index].Value = index.ToString();
                        dgvBitCount[0, 17].Value = "32";
                        dgvBitCount.CurrentCell = dgvBitCount[0, 17];
                        break;
                    }
                case BitCountMode.WordSelection:
                    {
                        grpWord.Location = grpOffsetBitCount.Location;
                        grpWord.Visible = true;
                        grpOffsetBitCount.Visible = false;

                        setWordCount();
                        setText();
                        break;
                    }
                case BitCountMode.ZeroAndOneOnly:
                    {
                        var oDataGridView = dgvBitCount;
                        oDataGridView.RowCount = 2;
                        oDataGridView[0, 0].Value = "0";
                        oDataGridView[0, 1].Value = "1";
                        dgvBitCount.CurrentCell = dgvBitCount[0, 1];
                        dgvOffset.MultiSelect = false;
                        break;
                    }
                case BitCountMode.ZeroOr16Only:
                    {
                        var oDataGridView = dgvBitCount;
                        oDataGridView.RowCount = 2;
                        oDataGridView[0, 0].Value = "0";
                        oDataGridView[0, 1].Value = "16";
                        dgvBitCount.CurrentCell = dgvBitCount[0, 1];
                        dgvOffset.MultiSelect = false;
                        break;
                    }
                case BitCountMode.BitCount64:
                    {
                        dgvBitCount.RowCount = 19;
                        for (int index = 0; index <= 16; index++)
                            dgvBitCount[0, index].Value = index.ToString();
                        dgvBitCount[0, 17].Value = "32";
                        dgvBitCount[0, 18].Value = "64";
                        dgvBitCount.CurrentCell = dgvBitCount[0, 16];
                        break;
                    }
            }

            // In Meldesystem mode the numeric field is shown next to a translated description, and
            // its upper limit ends at 32766.
            if (m_restrictions.getSpecialSelection == SpecialSelectionMode.Meldesystem)
            {
                lblText.Text = GlobalFile.Language.GetString("*frmOffset_Bitcount_desc_MeldeSys");
                nudCharCount.Visible = true;
                nudCharCount.Maximum = (256 - m_pv.PV) * 16;
                nudCharCount.Maximum = 32766;

            }
            // Every mode other than WordSelection shows the offset grid. Free offsets list 0 to 15
            // and zeroOnly lists a single 0. Each row's second column gets the bit name at the
            // same index from the variable's BitNamen.
            if (m_restrictions.getBitCount != BitCountMode.WordSelection)
            {
                grpOffsetBitCount.Visible = true;
                grpWord.Visible = false;
                if (m_restrictions.getOffset == OffsetMode.free)
                {
                    dgvOffset.RowCount = 16;
                    for (int index = 0; index <= 15; index++)
                        dgvOffset[0, index].Value = index.ToString();
                }
                else if (m_restrictions.getOffset == OffsetMode.zeroOnly)
                {
                    dgvOffset.RowCount = 1;
                    dgvOffset[0, 0].Value = "0";
                }
                foreach (DataGridViewRow _DGVrow in dgvOffset.Rows)
                {
                    var DGVrow = _DGVrow;
                    DGVrow.Cells[1].Value = GlobalFile.glbProject.VDF[m_pv.GR, m_pv.PV].BitNamen[DGVrow.Index];
                }
            }
        }

        /// <summary>
        /// Takes a bare group and variable number; Offset and BitAnzahl are not set here. res must
        /// not be null, because setMode reads it during Load without a check.
        /// </summary>
        public frmOffSet_BitCount(int gr, int pv, PVRestrictions res)
        {
            // Both constructors register the form handlers before InitializeComponent runs.
            FormClosing += frmOffSet_BitCount_FormClosing;
            KeyDown += frmOffSet_BitCount_KeyDown;
            Load += frmOffSet_BitCount_Load;
            m_pv = new PVADR();
            valueChangedLock = false;
            InitializeComponent();
            m_pv.GR = (short)gr;
            m_pv.PV = (short)pv;

            m_restrictions = res;
        }

        /// <summary>
        /// Takes an existing address, whose offset and bit count Load can then preselect.
        /// </summary>
        public frmOffSet_BitCount(PVADR pv, PVRestrictions res)
        {
            FormClosing += frmOffSet_BitCount_FormClosing;
            KeyDown += frmOffSet_BitCount_KeyDown;
            Load += frmOffSet_BitCount_Load;
            m_pv = new PVADR();
            valueChangedLock = false;
            InitializeComponent();
            var argpv = m_pv;
            argpv.GR = pv.GR;
            argpv.PV = pv.PV;
            argpv.Offset = pv.Offset;
            argpv.BitAnzahl = pv.BitAnzahl;
            // Without restrictions, the dialog falls back to free offsets with word selection.
            if (res == null)
                res = new PVRestrictions(OffsetMode.free, BitCountMode.WordSelection);
            m_restrictions = res;
        }

        /// <summary>
        /// Sets the word group's description from the field type in the restrictions. For
        /// Feld_ASCII it also shows the numeric field in steps of 2 and caps it. For variable type
        /// 8 the cap is twice the upper border, or 2 when the border is 0. Otherwise the cap is
        /// twice the words left up to 256. ucount is used instead only when it is non-zero, the
        /// field address has a non-zero bit count, and it does not exceed the words left. Example:
        /// PV 250 and border 10 give ucount 20; 6 is less than 20, so the maximum is 12.
        /// </summary>
        private void setText()
        {
            switch (m_restrictions.getField)
            {
                case var @case when @case is Feld_ASCII:
                    {
                        lblText.Text = GlobalFile.Language.GetString("*frmOffset_Bitcount_desc_ASCII");
                        nudCharCount.Visible = true;
                        nudCharCount.Increment = 2;
                        int ucount = m_restrictions.getUBorder * 2;
                        if (ucount == 0)
                            ucount = 2;
                        byte vartype = GlobalFile.glbProject.VDF[m_pv.GR, m_pv.PV].VariablenTyp;
                        if (vartype == 8)
                            nudCharCount.Maximum = ucount;
                        else
                        {
                            if (((Feld_ASCII)m_restrictions.getField).Adresse.BitAnzahl == 0)
                                ucount = 0;
                            if (ucount == 0 || (256 - m_pv.PV) < ucount)
                                nudCharCount.Maximum = (256 - m_pv.PV) * 2;
                            else
                                nudCharCount.Maximum = ucount;
                        }
                        break;
                    }

                case var case1 when case1 is Feld_LinienDiagramm:
                    {
                        lblText.Text = GlobalFile.Language.GetString("*frmOffset_Bitcount_desc_LDiagramm");
                        break;
                    }

                case var case2 when case2 is Feld_LinienAnimation:
                    {
                        lblText.Text = GlobalFile.Language.GetString("*frmOffset_Bitcount_desc_LAnimation");
                        break;
                    }

                case var case3 when case3 is Feld_Protokollblock:
                    {
                        lblText.Text = GlobalFile.Language.GetString("*frmOffset_Bitcount_desc_PBlock");
                        break;
                    }
            }
        }

        /// <summary>
        /// Fills the word grid with the numbers from the lower to the upper border in a near-square
        /// layout. Example: wmin 1 and wmax 10 give 3 columns (the square root 3.16 rounded). They
        /// give 10/3 = 3.33, rounded plus 1, so 4 rows. That makes 12 cells: 1 to 10, then two
        /// greyed cells.
        /// </summary>
        private void setWordCount()
        {
            int wmin = m_restrictions.getLBorder;
            int wmax = m_restrictions.getUBorder;
            byte vartype = GlobalFile.glbProject.VDF[m_pv.GR, m_pv.PV].VariablenTyp;
            // For variable type 8 without an upper border, wmax is the number of array elements
            // left from ArrayIndex. For example, Anzahl 9 and ArrayIndex 4 give 10 - 4 = 6, and a
            // negative result becomes 1. Other types are capped at the words left up to 256, so PV
            // 250 allows at most 6.
            if (vartype == 8)
            {
                if (wmax <= 0)
                {
                    int ActIndex = m_pv.ArrayIndex;
                    int MaxIndex = GlobalFile.glbProject.VDF[m_pv.GR, m_pv.PV].Anzahl + 1;
                    wmax = MaxIndex - ActIndex;
                    if (wmax < 0)
                        wmax = 1;
                }
            }
            else
            {
                if (wmax == 0 || 256 - m_pv.PV < wmax)
                    wmax = 256 - m_pv.PV;
            }
            int ccount = (int)Round(Round(Sqrt(wmax), MidpointRounding.AwayFromZero));
            dgvWord.ColumnCount = ccount;
            dgvWord.RowCount = (int)Round(Round(wmax / (double)ccount, MidpointRounding.AwayFromZero) + 1);
            // Columns get a fixed width of 30 pixels.
            foreach (DataGridViewColumn _col in dgvWord.Columns)
            {
                var col = _col;
                col.Width = 30;
            }
            int i = wmin;
            foreach (DataGridViewRow _ro in dgvWord.Rows)
            {
                var ro = _ro;
                foreach (DataGridViewCell _cel in ro.Cells)
                {
                    var cel = _cel;
                    // Cells past wmax stay without a value and take the workspace colour, also
                    // when selected, so they look disabled. The click handlers skip them because
                    // their value is null.
                    if (i <= wmax)
                    {
                        cel.Value = i.ToString();
                        i += 1;
                    }
                    else
                    {
                        cel.Style.BackColor = Color.FromKnownColor(KnownColor.AppWorkspace);
                        cel.Style.SelectionBackColor = Color.FromKnownColor(KnownColor.AppWorkspace);
                    }
                }
            }
            // For line animations, two more cells near the start are blanked and greyed. With
            // three or more columns these are the 2nd and 3rd cells of row 0; otherwise they are
            // the 2nd cell of row 0 and the 1st of row 1. Their empty text makes the click
            // handlers ignore them.
            if (m_restrictions.getField is Feld_LinienAnimation)
            {
                if (ccount >= 3)
                {
                    var oDataGridView = dgvWord;
                    oDataGridView[1, 0].Value = string.Empty;
                    oDataGridView[2, 0].Value = string.Empty;
                    oDataGridView[1, 0].Style.BackColor = Color.FromKnownColor(KnownColor.AppWorkspace);
                    oDataGridView[2, 0].Style.BackColor = Color.FromKnownColor(KnownColor.AppWorkspace);
                    oDataGridView[1, 0].Style.SelectionBackColor = Color.FromKnownColor(KnownColor.AppWorkspace);
                    oDataGridView[2, 0].Style.SelectionBackColor = Color.FromKnownColor(KnownColor.AppWorkspace);
                }
                else
                {
                    var oDataGridView = dgvWord;
                    oDataGridView[1, 0].Value = string.Empty;
                    oDataGridView[0, 1].Value = string.Empty;
                    oDataGridView[1, 0].Style.BackColor = Color.FromKnownColor(KnownColor.AppWorkspace);
                    oDataGridView[0, 1].Style.BackColor = Color.FromKnownColor(KnownColor.AppWorkspace);
                    oDataGridView[1, 0].Style.SelectionBackColor = Color.FromKnownColor(KnownColor.AppWorkspace);
                    oDataGridView[0, 1].Style.SelectionBackColor = Color.FromKnownColor(KnownColor.AppWorkspace);
                }
            }
            // The preset is copied into the numeric field only when it lies within the field's
            // current range. Setting the value raises ValueChanged with the lock off. Any
            // exception is swallowed.
            try
            {
                if (m_BitAnzahlVorgabe >= nudCharCount.Minimum && m_BitAnzahlVorgabe <= nudCharCount.Maximum)
                    nudCharCount.Value = m_BitAnzahlVorgabe;
            }
            catch (Exception ex)
            {
            }
        }

        /// <summary>
        /// Runs on the offset grid's SelectionChanged. It hides every bit count that would run past
        /// bit 16 from the lowest chosen offset; offset 10, for example, keeps 0 to 6 and hides 7
        /// to 16. With one row the offset is the current row index; with several rows it is the
        /// smallest selected index. In BitCount32 mode the 32 entry (row 17) is shown only when the
        /// current offset row is 0.
        /// </summary>
        private void dgvOffset_CurrentCellChanged(Object sender, EventArgs e)
        {
            if (dgvOffset.SelectedRows.Count <= 1)
            {
                foreach (DataGridViewRow _DGVrow in dgvBitCount.Rows)
                {
                    var DGVrow = _DGVrow;
                    if (dgvOffset.CurrentCell.RowIndex + Conversion.Val(DGVrow.Cells[0].Value) > 16)
                    {
                        // A current row that is about to be hidden first hands the current cell to
                        // row 1. The bit-count handler is detached meanwhile so that the offset
                        // rows are not touched in response.
                        if (dgvBitCount.CurrentRow == DGVrow)
                        {
                            dgvBitCount.CurrentCellChanged -= dgvBitCount_CurrentCellChanged;
                            dgvBitCount.CurrentCell = dgvBitCount[0, 1];
                            dgvBitCount.CurrentCellChanged += dgvBitCount_CurrentCellChanged;
                        }
                        DGVrow.Visible = false;
                    }
                    else
                    {
                        DGVrow.Visible = true;
                    }
                }
                if (m_restrictions.getBitCount == BitCountMode.BitCount32)
                {
                    if (dgvOffset.CurrentCell.RowIndex == 0)
                        dgvBitCount.Rows[17].Visible = true;
                    else
                        dgvBitCount.Rows[17].Visible = false;
                }
            }
            else if (dgvOffset.SelectedRows.Count > 1)
            {
                int offsetvalue = int.MaxValue;
                foreach (DataGridViewRow _DGVrow in dgvOffset.SelectedRows)
                {
                    var DGVrow = _DGVrow;
                    if (DGVrow.Index < offsetvalue)
                        offsetvalue = DGVrow.Index;
                }
                foreach (DataGridViewRow _DGVrow in dgvBitCount.Rows)
                {
                    var DGVrow = _DGVrow;
                    if (offsetvalue + Conversion.Val(DGVrow.Cells[0].Value) > 16)
                    {
                        if (dgvBitCount.CurrentRow == DGVrow)
                        {
                            dgvBitCount.CurrentCellChanged -= dgvBitCount_CurrentCellChanged;
                            dgvBitCount.CurrentCell = dgvBitCount[0, 1];
                            dgvBitCount.CurrentCellChanged += dgvBitCount_CurrentCellChanged;
                        }
                        DGVrow.Visible = false;
                    }
                    else
                    {
                        DGVrow.Visible = true;
                    }
                }
                if (m_restrictions.getBitCount == BitCountMode.BitCount32)
                {
                    if (dgvOffset.CurrentCell.RowIndex == 0)
                        dgvBitCount.Rows[17].Visible = true;
                    else
                        dgvBitCount.Rows[17].Visible = false;
                }
                // With several offset rows selected, the bit count follows the selection size.
                // Selecting rows 3 to 5, for example, moves to bit-count row 3, which holds "3" in
                // the lists numbered from 0.
                if (dgvOffset.SelectedRows.Count > 0 && dgvOffset.SelectedRows.Count <= 16 && dgvBitCount.RowCount >= dgvOffset.SelectedRows.Count)
                {
                    dgvBitCount.CurrentCell = dgvBitCount[0, dgvOffset.SelectedRows.Count];
                }
            }
        }

        /// <summary>
        /// Choosing 32 bits pins the offset to 0 and hides all other offset rows; any other count
        /// shows them all again. The offset filter is detached while the offset moves, so it does
        /// not hide bit-count rows in response.
        /// </summary>
        private void dgvBitCount_CurrentCellChanged(Object sender, EventArgs e)
        {
            if (Conversion.Val(dgvBitCount.CurrentCell.Value) == 32)
            {
                dgvOffset.SelectionChanged -= dgvOffset_CurrentCellChanged;
                dgvOffset.CurrentCell = dgvOffset[0, 0];
                dgvOffset.SelectionChanged += dgvOffset_CurrentCellChanged;
                foreach (DataGridViewRow _DGVrow in dgvOffset.Rows)
                {
                    var DGVrow = _DGVrow;
                    if (DGVrow.Index > 0)
                        DGVrow.Visible = false;
                }
            }
            else
            {
                foreach (DataGridViewRow _DGVrow in dgvOffset.Rows)
                {
                    var DGVrow = _DGVrow;
                    DGVrow.Visible = true;
                }
            }
        }

        /// <summary>
        /// Writes the final choice into m_pv and closes. Several offset rows give the lowest index
        /// as offset and their count as bit count. A single row gives its index, plus the bit-count
        /// grid's value, or the numeric field if that grid has no current cell. With no row in
        /// Meldesystem mode, only the numeric field is taken. In the remaining cases m_pv keeps
        /// what the word-grid handlers set. The button's DialogResult is OK.
        /// </summary>
        private void btnOK_Click(Object sender, EventArgs e)
        {
            if (dgvOffset.SelectedRows.Count > 1)
            {
                int offsetvalue = int.MaxValue;
                foreach (DataGridViewRow _DGVrow in dgvOffset.SelectedRows)
                {
                    var DGVrow = _DGVrow;
                    if (DGVrow.Index < offsetvalue)
                        offsetvalue = DGVrow.Index;
                }
                m_pv.Offset = (short)offsetvalue;
                m_pv.BitAnzahl = (short)dgvOffset.SelectedRows.Count;
            }
            else if (dgvOffset.SelectedRows.Count == 1)
            {
                m_pv.Offset = (short)Round(Conversion.Val(dgvOffset.CurrentCell.RowIndex));
                if (dgvBitCount.CurrentCell != null)
                    m_pv.BitAnzahl = (short)Round(Conversion.Val(dgvBitCount[0, dgvBitCount.CurrentCell.RowIndex].Value));
                else
                    m_pv.BitAnzahl = Convert.ToInt16(nudCharCount.Value);
            }
            else if (dgvOffset.SelectedRows.Count == 0 && m_restrictions.getSpecialSelection == SpecialSelectionMode.Meldesystem)
            {
                m_pv.BitAnzahl = Convert.ToInt16(nudCharCount.Value);
            }

            Close();
        }

        /// <summary>
        /// Read after the dialog closes; these mirror m_pv as filled by btnOK_Click or the
        /// word-grid handlers.
        /// </summary>
        public int Offset
        {
            get
            {
                return m_pv.Offset;
            }
        }

        public int BitAnzahl
        {
            get
            {
                return m_pv.BitAnzahl;
            }
        }

        public PVADR PV
        {
            get
            {
                return m_pv;
            }
        }

        /// <summary>
        /// A single click in the word grid stores the clicked number of words as bits, so "5" gives
        /// 80. Header clicks (index -1) and empty cells are ignored.
        /// </summary>
        private void dgvWord_CellMouseClick(Object sender, DataGridViewCellMouseEventArgs e)
        {
            if (e.ColumnIndex > -1 && e.RowIndex > -1)
            {
                if (dgvWord[e.ColumnIndex, e.RowIndex].Value != null && Operators.ConditionalCompareObjectNotEqual(dgvWord[e.ColumnIndex, e.RowIndex].Value, string.Empty, false))
                {
                    m_pv.BitAnzahl = (short)Round(Conversion.Val(dgvWord[e.ColumnIndex, e.RowIndex].Value) * 16);
                    // In ASCII fields the numeric field shows characters, two per word, so 5 gives
                    // 10. In Meldesystem mode it shows bits. The lock stops its ValueChanged
                    // handler from moving the grid again.
                    if (m_restrictions.getField is Feld_ASCII)
                    {
                        valueChangedLock = true;
                        try
                        {
                            nudCharCount.Value = Conversions.ToInteger(dgvWord[e.ColumnIndex, e.RowIndex].Value) * 2;
                        }
                        catch (Exception ex)
                        {
                        }
                        valueChangedLock = false;
                    }
                    else if (m_restrictions.getSpecialSelection == SpecialSelectionMode.Meldesystem)
                    {
                        valueChangedLock = true;
                        nudCharCount.Value = Conversions.ToInteger(dgvWord[e.ColumnIndex, e.RowIndex].Value) * 16;
                        valueChangedLock = false;
                    }
                }
            }
        }

        /// <summary>
        /// A double-click on a filled cell stores the bits the same way and sets DialogResult to
        /// OK, which closes a modally shown dialog.
        /// </summary>
        private void dgvWord_CellMouseDoubleClick(Object sender, DataGridViewCellMouseEventArgs e)
        {
            if (e.ColumnIndex > -1 && e.RowIndex > -1)
            {
                if (dgvWord[e.ColumnIndex, e.RowIndex].Value != null && Operators.ConditionalCompareObjectNotEqual(dgvWord[e.ColumnIndex, e.RowIndex].Value, string.Empty, false))
                {
                    this.DialogResult = DialogResult.OK;
                    m_pv.BitAnzahl = (short)Round(Conversion.Val(dgvWord[e.ColumnIndex, e.RowIndex].Value) * 16, 0);
                }
            }
        }

        /// <summary>
        /// Maps a value typed into the numeric field back to a grid cell, unless the grid click
        /// itself set the value.
        /// </summary>
        private void nudCharCount_ValueChanged(Object sender, EventArgs e)
        {
            if (valueChangedLock == false)
            {
                if (m_restrictions.getField is Feld_ASCII)
                {
                    try
                    {
                        // ASCII lengths must be even. An odd value is raised by one, or lowered by
                        // one at the maximum. That change raises this handler again, this time
                        // with the even value.
                        if ((nudCharCount.Value % 2) != 0)
                        {
                            if (nudCharCount.Value < nudCharCount.Maximum)
                                nudCharCount.Value += 1;
                            else if (nudCharCount.Value > nudCharCount.Minimum)
                                nudCharCount.Value -= 1;
                        }
                        // Example: 6 characters give 3 words; with 4 columns that is row 0, column
                        // 3. An index outside the grid throws, and the exception is ignored.
                        int absValue = ToInt32(Round(nudCharCount.Value / 2, MidpointRounding.AwayFromZero));
                        int trow = (int)Round(Floor(absValue / (double)dgvWord.ColumnCount));
                        int tcol = absValue % dgvWord.ColumnCount;
                        dgvWord.CurrentCell = dgvWord[tcol, trow];
                    }
                    catch (Exception ex)
                    {
                    }
                }
                else if (m_restrictions.getSpecialSelection == SpecialSelectionMode.Meldesystem)
                {
                    // Bits are rounded up to whole words, so 40 gives 2.5 and then 3. The row is
                    // that number divided by the column count, and the column is the remainder.
                    int absValue = ToInt32(Ceiling(nudCharCount.Value / 16m));
                    int trow = (int)Round(Floor(absValue / (double)dgvWord.ColumnCount));
                    int tcol = absValue % dgvWord.ColumnCount;
                    try
                    {
                        dgvWord.CurrentCell = dgvWord[tcol, trow];
                    }
                    catch (Exception ex)
                    {
                    }
                }
            }
        }

        /// <summary>
        /// Whenever the current word cell changes, whether by mouse, by keyboard or by
        /// nudCharCount_ValueChanged, BitAnzahl becomes the cell's number times 16.
        /// </summary>
        private void dgvWord_CurrentCellChanged(Object sender, EventArgs e)
        {
            m_pv.BitAnzahl = (short)Round(Conversion.Val(dgvWord.CurrentCell.Value) * 16, 0);
        }
    }
}
