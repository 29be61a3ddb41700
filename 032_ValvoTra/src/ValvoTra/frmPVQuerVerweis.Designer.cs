using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Diagnostics.CodeAnalysis;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace ValvoTra
{
	[global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
	public partial class frmPVQuerVerweis : System.Windows.Forms.Form
	{

		// Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
		[DebuggerNonUserCode()]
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
				base.Dispose(disposing);
			}
		}

		// Wird vom Windows Form-Designer benötigt.
		private System.ComponentModel.IContainer components;

		// Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich
		// Sie kann mit dem Windows Form-Designer modifiziert werden.
		// Verwenden Sie nicht den Code-Editor zur Bearbeitung.
		[DebuggerStepThrough()]
		private void InitializeComponent()
		{
			var DataGridViewCellStyle1 = new DataGridViewCellStyle();
			var DataGridViewCellStyle2 = new DataGridViewCellStyle();
			var DataGridViewCellStyle3 = new DataGridViewCellStyle();
			var DataGridViewCellStyle4 = new DataGridViewCellStyle();
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(frmPVQuerVerweis));
			var DataGridViewCellStyle5 = new DataGridViewCellStyle();
			var DataGridViewCellStyle6 = new DataGridViewCellStyle();
			var DataGridViewCellStyle7 = new DataGridViewCellStyle();
			var DataGridViewCellStyle8 = new DataGridViewCellStyle();
			lblVonGruppe = new Label();
			lblBisGruppe = new Label();
			nudVonGruppe = new NumericUpDown();
			nudBisGruppe = new NumericUpDown();
			GroupBox1 = new GroupBox();
			chkFarbe = new CheckBox();
			chkMehrfach = new CheckBox();
			btnQuerVerweis = new Button();
			lblEinträge = new Label();
			btnPrint = new Button();
			btnSaveASCII = new Button();
			btnClose = new Button();
			btnSearch = new Button();
			sfdSaveASCII = new SaveFileDialog();
			dgvEinträge = new DataGridView();
			clmGruppe = new DataGridViewTextBoxColumn();
			clmPV = new DataGridViewTextBoxColumn();
			clmOffset = new DataGridViewTextBoxColumn();
			clmBitAnzahl = new DataGridViewTextBoxColumn();
			clmBild = new DataGridViewTextBoxColumn();
			clmFeld = new DataGridViewTextBoxColumn();
			clmTyp = new DataGridViewTextBoxColumn();
			clmVerwendung = new DataGridViewTextBoxColumn();
			clmName = new DataGridViewTextBoxColumn();
			btnGoTo = new Button();
			PrintPreviewDialog1 = new PrintPreviewDialog();
			Document = new System.Drawing.Printing.PrintDocument();
			DataGridViewTextBoxColumn1 = new DataGridViewTextBoxColumn();
			DataGridViewTextBoxColumn2 = new DataGridViewTextBoxColumn();
			DataGridViewTextBoxColumn3 = new DataGridViewTextBoxColumn();
			DataGridViewTextBoxColumn4 = new DataGridViewTextBoxColumn();
			DataGridViewTextBoxColumn5 = new DataGridViewTextBoxColumn();
			DataGridViewTextBoxColumn6 = new DataGridViewTextBoxColumn();
			DataGridViewTextBoxColumn7 = new DataGridViewTextBoxColumn();
			DataGridViewTextBoxColumn8 = new DataGridViewTextBoxColumn();
			DataGridViewTextBoxColumn9 = new DataGridViewTextBoxColumn();
			((System.ComponentModel.ISupportInitialize)nudVonGruppe).BeginInit();
			((System.ComponentModel.ISupportInitialize)nudBisGruppe).BeginInit();
			GroupBox1.SuspendLayout();
			(this.dgvEinträge as System.ComponentModel.ISupportInitialize).BeginInit();
			this.SuspendLayout();
			// 
			// lblVonGruppe
			// 
			this.lblVonGruppe.AutoSize = true;
			this.lblVonGruppe.Location = new Point(12, 10);
			this.lblVonGruppe.Name = "lblVonGruppe";
			this.lblVonGruppe.Size = new Size(169, 13);
			this.lblVonGruppe.TabIndex = 0;
			this.lblVonGruppe.Text = "*frmPVQuerVerweis_lblVonGruppe";
			// 
			// lblBisGruppe
			// 
			lblBisGruppe.AutoSize = true;
			lblBisGruppe.Location = new Point(12, 42);
			lblBisGruppe.Name = "lblBisGruppe";
			lblBisGruppe.Size = new Size(164, 13);
			lblBisGruppe.TabIndex = 1;
			lblBisGruppe.Text = "*frmPVQuerVerweis_lblBisGruppe";
			// 
			// nudVonGruppe
			// 
			nudVonGruppe.Location = new Point(79, 8);
			nudVonGruppe.Maximum = new decimal(new int[] {
	255,
	0,
	0,
	0
});
			nudVonGruppe.Name = "nudVonGruppe";
			nudVonGruppe.Size = new Size(48, 20);
			nudVonGruppe.TabIndex = 2;
			// 
			// nudBisGruppe
			// 
			nudBisGruppe.Location = new Point(79, 40);
			nudBisGruppe.Maximum = new decimal(new int[] {
	255,
	0,
	0,
	0
});
			nudBisGruppe.Name = "nudBisGruppe";
			nudBisGruppe.Size = new Size(48, 20);
			nudBisGruppe.TabIndex = 3;
			nudBisGruppe.Value = new decimal(new int[] {
	255,
	0,
	0,
	0
});
			// 
			// GroupBox1
			// 
			GroupBox1.Controls.Add(chkFarbe);
			GroupBox1.Controls.Add(chkMehrfach);
			GroupBox1.Location = new Point(143, 3);
			GroupBox1.Name = "GroupBox1";
			GroupBox1.Size = new Size(172, 60);
			GroupBox1.TabIndex = 4;
			GroupBox1.TabStop = false;
			// 
			// chkFarbe
			// 
			chkFarbe.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
			chkFarbe.AutoSize = true;
			chkFarbe.Location = new Point(6, 34);
			chkFarbe.Name = "chkFarbe";
			chkFarbe.Size = new Size(169, 17);
			chkFarbe.TabIndex = 1;
			chkFarbe.Text = "*frmPVQuerVerweis_chkFarbe";
			chkFarbe.UseVisualStyleBackColor = true;
			// 
			// chkMehrfach
			// 
			chkMehrfach.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
			chkMehrfach.AutoSize = true;
			chkMehrfach.Location = new Point(7, 11);
			chkMehrfach.Name = "chkMehrfach";
			chkMehrfach.Size = new Size(187, 17);
			chkMehrfach.TabIndex = 0;
			chkMehrfach.Text = "*frmPVQuerVerweis_chkMehrfach";
			chkMehrfach.UseVisualStyleBackColor = true;
			// 
			// btnQuerVerweis
			// 
			btnQuerVerweis.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Right);
			btnQuerVerweis.Location = new Point(493, 8);
			btnQuerVerweis.Name = "btnQuerVerweis";
			btnQuerVerweis.Size = new Size(139, 28);
			btnQuerVerweis.TabIndex = 5;
			btnQuerVerweis.Text = "*frmPVQuerVerweis_btnQuerVerweis";
			btnQuerVerweis.UseVisualStyleBackColor = true;
			// 
			// lblEinträge
			// 
			lblEinträge.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Right);
			lblEinträge.BorderStyle = BorderStyle.Fixed3D;
			lblEinträge.Location = new Point(493, 40);
			lblEinträge.Name = "lblEinträge";
			lblEinträge.Size = new Size(139, 23);
			lblEinträge.TabIndex = 6;
			lblEinträge.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// btnPrint
			// 
			btnPrint.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
			btnPrint.Enabled = false;
			btnPrint.Location = new Point(10, 374);
			btnPrint.Name = "btnPrint";
			btnPrint.Size = new Size(117, 28);
			btnPrint.TabIndex = 8;
			btnPrint.Text = "*frmPVQuerVerweis_btnPrint";
			btnPrint.UseVisualStyleBackColor = true;
			// 
			// btnSaveASCII
			// 
			btnSaveASCII.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
			btnSaveASCII.Enabled = false;
			btnSaveASCII.Location = new Point(133, 374);
			btnSaveASCII.Name = "btnSaveASCII";
			btnSaveASCII.Size = new Size(117, 28);
			btnSaveASCII.TabIndex = 9;
			btnSaveASCII.Text = "*frmPVQuerVerweis_btnSaveASCII";
			btnSaveASCII.UseVisualStyleBackColor = true;
			// 
			// btnClose
			// 
			btnClose.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
			btnClose.Location = new Point(515, 374);
			btnClose.Name = "btnClose";
			btnClose.Size = new Size(117, 28);
			btnClose.TabIndex = 12;
			btnClose.Text = "*btnClose";
			btnClose.UseVisualStyleBackColor = true;
			// 
			// btnSearch
			// 
			btnSearch.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
			btnSearch.BackgroundImage = My.Resources.Resources.BINOCULR;
			btnSearch.BackgroundImageLayout = ImageLayout.Center;
			btnSearch.Location = new Point(267, 374);
			btnSearch.Name = "btnSearch";
			btnSearch.Size = new Size(29, 29);
			btnSearch.TabIndex = 10;
			btnSearch.UseVisualStyleBackColor = true;
			// 
			// sfdSaveASCII
			// 
			sfdSaveASCII.DefaultExt = "txt";
			sfdSaveASCII.Filter = "Textdateien|*.txt";
			// 
			// dgvEinträge
			// 
			dgvEinträge.AllowUserToAddRows = false;
			dgvEinträge.AllowUserToDeleteRows = false;
			dgvEinträge.AllowUserToResizeRows = false;
			dgvEinträge.Anchor = (AnchorStyles)((AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right));
			dgvEinträge.BorderStyle = BorderStyle.Fixed3D;
			dgvEinträge.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText;
			dgvEinträge.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			dgvEinträge.Columns.AddRange(new DataGridViewColumn[] {
	clmGruppe,
	clmPV,
	clmOffset,
	clmBitAnzahl,
	clmBild,
	clmFeld,
	clmTyp,
	clmVerwendung,
	clmName
});
			dgvEinträge.EditMode = DataGridViewEditMode.EditOnKeystroke;
			dgvEinträge.Location = new Point(15, 69);
			dgvEinträge.MultiSelect = false;
			dgvEinträge.Name = "dgvEinträge";
			dgvEinträge.ReadOnly = true;
			dgvEinträge.RowHeadersVisible = false;
			dgvEinträge.RowHeadersWidth = 60;
			dgvEinträge.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing;
			dgvEinträge.RowTemplate.Height = 17;
			this.dgvEinträge.Size = new Size(617, 288);
			this.dgvEinträge.StandardTab = true;
			this.dgvEinträge.TabIndex = 23;
			// 
			// clmGruppe
			// 
			DataGridViewCellStyle1.Alignment = DataGridViewContentAlignment.MiddleCenter;
			clmGruppe.DefaultCellStyle = DataGridViewCellStyle1;
			clmGruppe.HeaderText = "GR";
			clmGruppe.MinimumWidth = 30;
			clmGruppe.Name = "clmGruppe";
			clmGruppe.ReadOnly = true;
			clmGruppe.SortMode = DataGridViewColumnSortMode.NotSortable;
			clmGruppe.Width = 30;
			// 
			// clmPV
			// 
			DataGridViewCellStyle2.Alignment = DataGridViewContentAlignment.MiddleCenter;
			clmPV.DefaultCellStyle = DataGridViewCellStyle2;
			clmPV.HeaderText = "PV";
			clmPV.MinimumWidth = 30;
			clmPV.Name = "clmPV";
			clmPV.ReadOnly = true;
			clmPV.SortMode = DataGridViewColumnSortMode.NotSortable;
			clmPV.Width = 30;
			// 
			// clmOffset
			// 
			clmOffset.HeaderText = "Offset";
			clmOffset.MinimumWidth = 50;
			clmOffset.Name = "clmOffset";
			clmOffset.ReadOnly = true;
			clmOffset.SortMode = DataGridViewColumnSortMode.NotSortable;
			clmOffset.Width = 50;
			// 
			// clmBitAnzahl
			// 
			clmBitAnzahl.HeaderText = "#Bits";
			clmBitAnzahl.MinimumWidth = 40;
			clmBitAnzahl.Name = "clmBitAnzahl";
			clmBitAnzahl.ReadOnly = true;
			clmBitAnzahl.SortMode = DataGridViewColumnSortMode.NotSortable;
			clmBitAnzahl.Width = 40;
			// 
			// clmBild
			// 
			DataGridViewCellStyle3.Alignment = DataGridViewContentAlignment.MiddleCenter;
			clmBild.DefaultCellStyle = DataGridViewCellStyle3;
			clmBild.HeaderText = "BildNr";
			clmBild.MinimumWidth = 50;
			clmBild.Name = "clmBild";
			clmBild.ReadOnly = true;
			clmBild.SortMode = DataGridViewColumnSortMode.NotSortable;
			clmBild.Width = 50;
			// 
			// clmFeld
			// 
			DataGridViewCellStyle4.Alignment = DataGridViewContentAlignment.MiddleCenter;
			clmFeld.DefaultCellStyle = DataGridViewCellStyle4;
			clmFeld.HeaderText = "FeldNr";
			clmFeld.MinimumWidth = 50;
			clmFeld.Name = "clmFeld";
			clmFeld.ReadOnly = true;
			clmFeld.SortMode = DataGridViewColumnSortMode.NotSortable;
			clmFeld.Width = 50;
			// 
			// clmTyp
			// 
			clmTyp.HeaderText = "Feldtyp";
			clmTyp.MinimumWidth = 50;
			clmTyp.Name = "clmTyp";
			clmTyp.ReadOnly = true;
			clmTyp.SortMode = DataGridViewColumnSortMode.NotSortable;
			// 
			// clmVerwendung
			// 
			clmVerwendung.HeaderText = "Verwendung";
			clmVerwendung.MinimumWidth = 50;
			clmVerwendung.Name = "clmVerwendung";
			clmVerwendung.ReadOnly = true;
			clmVerwendung.SortMode = DataGridViewColumnSortMode.NotSortable;
			// 
			// clmName
			// 
			clmName.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
			clmName.HeaderText = "Name";
			clmName.MinimumWidth = 50;
			clmName.Name = "clmName";
			clmName.ReadOnly = true;
			clmName.SortMode = DataGridViewColumnSortMode.NotSortable;
			// 
			// btnGoTo
			// 
			btnGoTo.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
			btnGoTo.BackgroundImageLayout = ImageLayout.Center;
			btnGoTo.Location = new Point(302, 374);
			btnGoTo.Name = "btnGoTo";
			btnGoTo.Size = new Size(29, 29);
			btnGoTo.TabIndex = 11;
			btnGoTo.Text = "-->";
			btnGoTo.UseVisualStyleBackColor = true;
			// 
			// PrintPreviewDialog1
			// 
			PrintPreviewDialog1.AutoScrollMargin = new Size(0, 0);
			PrintPreviewDialog1.AutoScrollMinSize = new Size(0, 0);
			PrintPreviewDialog1.ClientSize = new Size(400, 300);
			PrintPreviewDialog1.Enabled = true;
			PrintPreviewDialog1.Icon = (Icon)resources.GetObject("PrintPreviewDialog1.Icon");
			PrintPreviewDialog1.Name = "PrintPreviewDialog1";
			PrintPreviewDialog1.Visible = false;
			// 
			// DataGridViewTextBoxColumn1
			// 
			DataGridViewCellStyle5.Alignment = DataGridViewContentAlignment.MiddleCenter;
			DataGridViewTextBoxColumn1.DefaultCellStyle = DataGridViewCellStyle5;
			DataGridViewTextBoxColumn1.HeaderText = "GR";
			DataGridViewTextBoxColumn1.MinimumWidth = 30;
			DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1";
			DataGridViewTextBoxColumn1.ReadOnly = true;
			DataGridViewTextBoxColumn1.SortMode = DataGridViewColumnSortMode.NotSortable;
			DataGridViewTextBoxColumn1.Width = 30;
			// 
			// DataGridViewTextBoxColumn2
			// 
			DataGridViewCellStyle6.Alignment = DataGridViewContentAlignment.MiddleCenter;
			DataGridViewTextBoxColumn2.DefaultCellStyle = DataGridViewCellStyle6;
			DataGridViewTextBoxColumn2.HeaderText = "PV";
			DataGridViewTextBoxColumn2.MinimumWidth = 30;
			DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2";
			DataGridViewTextBoxColumn2.ReadOnly = true;
			DataGridViewTextBoxColumn2.SortMode = DataGridViewColumnSortMode.NotSortable;
			DataGridViewTextBoxColumn2.Width = 30;
			// 
			// DataGridViewTextBoxColumn3
			// 
			DataGridViewTextBoxColumn3.HeaderText = "Offset";
			DataGridViewTextBoxColumn3.MinimumWidth = 50;
			DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3";
			DataGridViewTextBoxColumn3.ReadOnly = true;
			DataGridViewTextBoxColumn3.SortMode = DataGridViewColumnSortMode.NotSortable;
			DataGridViewTextBoxColumn3.Width = 50;
			// 
			// DataGridViewTextBoxColumn4
			// 
			DataGridViewTextBoxColumn4.HeaderText = "#Bits";
			DataGridViewTextBoxColumn4.MinimumWidth = 40;
			DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4";
			DataGridViewTextBoxColumn4.ReadOnly = true;
			DataGridViewTextBoxColumn4.SortMode = DataGridViewColumnSortMode.NotSortable;
			DataGridViewTextBoxColumn4.Width = 40;
			// 
			// DataGridViewTextBoxColumn5
			// 
			DataGridViewCellStyle7.Alignment = DataGridViewContentAlignment.MiddleCenter;
			DataGridViewTextBoxColumn5.DefaultCellStyle = DataGridViewCellStyle7;
			DataGridViewTextBoxColumn5.HeaderText = "BildNr";
			DataGridViewTextBoxColumn5.MinimumWidth = 50;
			DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5";
			DataGridViewTextBoxColumn5.ReadOnly = true;
			DataGridViewTextBoxColumn5.SortMode = DataGridViewColumnSortMode.NotSortable;
			DataGridViewTextBoxColumn5.Width = 50;
			// 
			// DataGridViewTextBoxColumn6
			// 
			DataGridViewCellStyle8.Alignment = DataGridViewContentAlignment.MiddleCenter;
			DataGridViewTextBoxColumn6.DefaultCellStyle = DataGridViewCellStyle8;
			DataGridViewTextBoxColumn6.HeaderText = "FeldNr";
			DataGridViewTextBoxColumn6.MinimumWidth = 50;
			DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6";
			DataGridViewTextBoxColumn6.ReadOnly = true;
			DataGridViewTextBoxColumn6.SortMode = DataGridViewColumnSortMode.NotSortable;
			DataGridViewTextBoxColumn6.Width = 50;
			// 
			// DataGridViewTextBoxColumn7
			// 
			DataGridViewTextBoxColumn7.HeaderText = "Feldtyp";
			DataGridViewTextBoxColumn7.MinimumWidth = 50;
			DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7";
			DataGridViewTextBoxColumn7.ReadOnly = true;
			DataGridViewTextBoxColumn7.SortMode = DataGridViewColumnSortMode.NotSortable;
			// 
			// DataGridViewTextBoxColumn8
			// 
			DataGridViewTextBoxColumn8.HeaderText = "Verwendung";
			DataGridViewTextBoxColumn8.MinimumWidth = 50;
			DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8";
			DataGridViewTextBoxColumn8.ReadOnly = true;
			DataGridViewTextBoxColumn8.SortMode = DataGridViewColumnSortMode.NotSortable;
			DataGridViewTextBoxColumn8.Width = 300;
			// 
			// DataGridViewTextBoxColumn9
			// 
			DataGridViewTextBoxColumn9.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
			DataGridViewTextBoxColumn9.HeaderText = "Name";
			DataGridViewTextBoxColumn9.MinimumWidth = 50;
			DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9";
			DataGridViewTextBoxColumn9.ReadOnly = true;
			DataGridViewTextBoxColumn9.SortMode = DataGridViewColumnSortMode.NotSortable;
			// 
			// frmPVQuerVerweis
			// 
			this.AutoScaleDimensions = new SizeF(6f, 13f);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.BackColor = Color.FromArgb(222, 222, 222);
            this.ClientSize = new Size(637, 411);
            this.Controls.Add(btnGoTo);
            this.Controls.Add(dgvEinträge);
            this.Controls.Add(btnSearch);
            this.Controls.Add(btnClose);
            this.Controls.Add(btnSaveASCII);
            this.Controls.Add(btnPrint);
            this.Controls.Add(lblEinträge);
            this.Controls.Add(btnQuerVerweis);
            this.Controls.Add(GroupBox1);
            this.Controls.Add(nudBisGruppe);
            this.Controls.Add(nudVonGruppe);
            this.Controls.Add(lblBisGruppe);
            this.Controls.Add(lblVonGruppe);
			this.Icon = (Icon)resources.GetObject("$this.Icon");
			this.KeyPreview = true;
			this.Name = "frmPVQuerVerweis";
			this.ShowInTaskbar = false;
            this.Text = "*frmPVQuerverweis";
            this.TopMost = true;
			((System.ComponentModel.ISupportInitialize)nudVonGruppe).EndInit();
			((System.ComponentModel.ISupportInitialize)nudBisGruppe).EndInit();
			GroupBox1.ResumeLayout(false);
			GroupBox1.PerformLayout();
			(this.dgvEinträge as System.ComponentModel.ISupportInitialize).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();
		}
		private Label _lblVonGruppe;

		internal virtual Label lblVonGruppe
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _lblVonGruppe;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_lblVonGruppe = value;
			}
		}
		private Label _lblBisGruppe;

		internal virtual Label lblBisGruppe
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _lblBisGruppe;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_lblBisGruppe = value;
			}
		}
		private NumericUpDown _nudVonGruppe;

		internal virtual NumericUpDown nudVonGruppe
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _nudVonGruppe;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value1 = this.NumericUpDown_GotFocus;
				if (this._nudVonGruppe != null)
				{
					this._nudVonGruppe.GotFocus -= value1;
				}

				this._nudVonGruppe = value;
				if (this._nudVonGruppe != null)
				{
					this._nudVonGruppe.GotFocus += value1;
				}
			}
		}
		private NumericUpDown _nudBisGruppe;

		internal virtual NumericUpDown nudBisGruppe
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _nudBisGruppe;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value1 = this.NumericUpDown_GotFocus;
				if (this._nudBisGruppe != null)
				{
					this._nudBisGruppe.GotFocus -= value1;
				}

				this._nudBisGruppe = value;
				if (this._nudBisGruppe != null)
				{
					this._nudBisGruppe.GotFocus += value1;
				}
			}
		}
		private GroupBox _GroupBox1;

		internal virtual GroupBox GroupBox1
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _GroupBox1;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_GroupBox1 = value;
			}
		}
		private CheckBox _chkFarbe;

		internal virtual CheckBox chkFarbe
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _chkFarbe;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value1 = this.chkFarbe_Click;
				if (this._chkFarbe != null)
				{
					this._chkFarbe.Click -= value1;
				}

				this._chkFarbe = value;
				if (this._chkFarbe != null)
				{
					this._chkFarbe.Click += value1;
				}
			}
		}
		private CheckBox _chkMehrfach;

		internal virtual CheckBox chkMehrfach
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _chkMehrfach;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value1 = this.chkMehrfach_Click;
				if (this._chkMehrfach != null)
				{
					this._chkMehrfach.Click -= value1;
				}

				this._chkMehrfach = value;
				if (this._chkMehrfach != null)
				{
					this._chkMehrfach.Click += value1;
				}
			}
		}
		private Button _btnQuerVerweis;

		internal virtual Button btnQuerVerweis
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _btnQuerVerweis;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value1 = this.btnQuerVerweis_Click;
				if (this._btnQuerVerweis != null)
				{
					this._btnQuerVerweis.Click -= value1;
				}

				this._btnQuerVerweis = value;
				if (this._btnQuerVerweis != null)
				{
					this._btnQuerVerweis.Click += value1;
				}
			}
		}
		private Label _lblEinträge;

		internal virtual Label lblEinträge
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _lblEinträge;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_lblEinträge = value;
			}
		}
		private Button _btnPrint;

		internal virtual Button btnPrint
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _btnPrint;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value1 = this.btnPrint_Click;
				if (this._btnPrint != null)
				{
					this._btnPrint.Click -= value1;
				}

				this._btnPrint = value;
				if (this._btnPrint != null)
				{
					this._btnPrint.Click += value1;
				}
			}
		}
		private Button _btnSaveASCII;

		internal virtual Button btnSaveASCII
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _btnSaveASCII;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value1 = this.btnSaveASCII_Click;
				if (this._btnSaveASCII != null)
				{
					this._btnSaveASCII.Click -= value1;
				}

				this._btnSaveASCII = value;
				if (this._btnSaveASCII != null)
				{
					this._btnSaveASCII.Click += value1;
				}
			}
		}
		private Button _btnClose;

		internal virtual Button btnClose
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _btnClose;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value1 = this.btnClose_Click;
				if (this._btnClose != null)
				{
					this._btnClose.Click -= value1;
				}

				this._btnClose = value;
				if (this._btnClose != null)
				{
					this._btnClose.Click += value1;
				}
			}
		}
		private Button _btnSearch;

		internal virtual Button btnSearch
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _btnSearch;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value1 = this.btnSearch_Click;
				if (this._btnSearch != null)
				{
					this._btnSearch.Click -= value1;
				}

				this._btnSearch = value;
				if (this._btnSearch != null)
				{
					this._btnSearch.Click += value1;
				}
			}
		}
		private SaveFileDialog _sfdSaveASCII;

		internal virtual SaveFileDialog sfdSaveASCII
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _sfdSaveASCII;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_sfdSaveASCII = value;
			}
		}
		private DataGridView _dgvEinträge;

		internal virtual DataGridView dgvEinträge
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _dgvEinträge;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				DataGridViewCellEventHandler value1 = this.dgvEinträge_CellContentClick;
				EventHandler value3 = this.dgvEinträge_LostFocus;
				DataGridViewCellMouseEventHandler value2 = this.dgvEinträge_ColumnHeaderMouseClick;
				EventHandler value4 = this.dgvEinträge_Click;
				DataGridViewCellMouseEventHandler value5 = this.dgvEinträge_CellMouseDoubleClick;
				if (this._dgvEinträge != null)
				{
					this._dgvEinträge.CellContentClick -= value1;
					this._dgvEinträge.LostFocus -= value3;
					this._dgvEinträge.ColumnHeaderMouseClick -= value2;
					this._dgvEinträge.Click -= value4;
					this._dgvEinträge.CellMouseDoubleClick -= value5;
				}

				this._dgvEinträge = value;
				if (this._dgvEinträge != null)
				{
					this._dgvEinträge.CellContentClick += value1;
					this._dgvEinträge.LostFocus += value3;
					this._dgvEinträge.ColumnHeaderMouseClick += value2;
					this._dgvEinträge.Click += value4;
					this._dgvEinträge.CellMouseDoubleClick += value5;
				}
			}
		}
		private Button _btnGoTo;

		internal virtual Button btnGoTo
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _btnGoTo;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value1 = this.btnGoTo_LostFocus;
				EventHandler value2 = this.btnGoTo_Click;
				if (this._btnGoTo != null)
				{
					this._btnGoTo.LostFocus -= value1;
					this._btnGoTo.Click -= value2;
				}

				this._btnGoTo = value;
				if (this._btnGoTo != null)
				{
					this._btnGoTo.LostFocus += value1;
					this._btnGoTo.Click += value2;
				}
			}
		}
		private PrintPreviewDialog _PrintPreviewDialog1;

		internal virtual PrintPreviewDialog PrintPreviewDialog1
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _PrintPreviewDialog1;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_PrintPreviewDialog1 = value;
			}
		}
		private System.Drawing.Printing.PrintDocument _Document;

		internal virtual System.Drawing.Printing.PrintDocument Document
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _Document;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				System.Drawing.Printing.PrintPageEventHandler value1 = this.Document_PrintPage;
				System.Drawing.Printing.PrintEventHandler value3 = this.Document_EndPrint;
				System.Drawing.Printing.PrintEventHandler value2 = this.Document_BeginPrint;
				if (this._Document != null)
				{
					this._Document.PrintPage -= value1;
					this._Document.EndPrint -= value3;
					this._Document.BeginPrint -= value2;
				}

				this._Document = value;
				if (this._Document != null)
				{
					this._Document.PrintPage += value1;
					this._Document.EndPrint += value3;
					this._Document.BeginPrint += value2;
				}
			}
		}
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn1;

		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn1
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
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
			[MethodImpl(MethodImplOptions.Synchronized)]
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
			[MethodImpl(MethodImplOptions.Synchronized)]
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
			[MethodImpl(MethodImplOptions.Synchronized)]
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
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn5;

		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn5
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _DataGridViewTextBoxColumn5;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_DataGridViewTextBoxColumn5 = value;
			}
		}
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn6;

		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn6
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _DataGridViewTextBoxColumn6;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_DataGridViewTextBoxColumn6 = value;
			}
		}
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn7;

		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn7
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _DataGridViewTextBoxColumn7;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_DataGridViewTextBoxColumn7 = value;
			}
		}
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn8;

		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn8
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _DataGridViewTextBoxColumn8;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_DataGridViewTextBoxColumn8 = value;
			}
		}
		private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn9;

		internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn9
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _DataGridViewTextBoxColumn9;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_DataGridViewTextBoxColumn9 = value;
			}
		}
		private DataGridViewTextBoxColumn _clmGruppe;

		internal virtual DataGridViewTextBoxColumn clmGruppe
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _clmGruppe;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_clmGruppe = value;
			}
		}
		private DataGridViewTextBoxColumn _clmPV;

		internal virtual DataGridViewTextBoxColumn clmPV
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _clmPV;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_clmPV = value;
			}
		}
		private DataGridViewTextBoxColumn _clmOffset;

		internal virtual DataGridViewTextBoxColumn clmOffset
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _clmOffset;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_clmOffset = value;
			}
		}
		private DataGridViewTextBoxColumn _clmBitAnzahl;

		internal virtual DataGridViewTextBoxColumn clmBitAnzahl
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _clmBitAnzahl;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_clmBitAnzahl = value;
			}
		}
		private DataGridViewTextBoxColumn _clmBild;

		internal virtual DataGridViewTextBoxColumn clmBild
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _clmBild;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_clmBild = value;
			}
		}
		private DataGridViewTextBoxColumn _clmFeld;

		internal virtual DataGridViewTextBoxColumn clmFeld
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _clmFeld;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_clmFeld = value;
			}
		}
		private DataGridViewTextBoxColumn _clmTyp;

		internal virtual DataGridViewTextBoxColumn clmTyp
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _clmTyp;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_clmTyp = value;
			}
		}
		private DataGridViewTextBoxColumn _clmVerwendung;

		internal virtual DataGridViewTextBoxColumn clmVerwendung
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _clmVerwendung;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_clmVerwendung = value;
			}
		}
		private DataGridViewTextBoxColumn _clmName;

		internal virtual DataGridViewTextBoxColumn clmName
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _clmName;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_clmName = value;
			}
		}
	}
}
