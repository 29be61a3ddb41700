/*
 * Small dialog for entering a pair of numbers, a group number and a PV number, each kept in the
 * range 0..255. The caller sets GR and PV before showing the dialog. Load restores the saved
 * window state, translates the captions and fills both text boxes from those fields. Pressing
 * Enter moves focus from the group box to the PV box and then to OK. OK parses and clamps both
 * texts back into GR and PV, while the "..." button opens frmVDFGruppe on the current pair and
 * copies the chosen pair back.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
namespace ValvoTra
{
	[global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
	public class frmGruppeVDF_eingeben : global::System.Windows.Forms.Form
	{
		//Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
		[DebuggerNonUserCode()]
		protected override void Dispose(bool disposing)
		{
			// The designer container is released only when disposing is true; base.Dispose runs in
			// both cases.
			if (disposing && components != null) {
				components.Dispose();
			}
			base.Dispose(disposing);
		}
		
		//Wird vom Windows Form-Designer benötigt.
		private System.ComponentModel.IContainer components;
		
//HINWEIS: Das folgende Verfahren ist für den Windows Form-Designer erforderlich.
//Es kann mit dem Windows Form-Designer modifiziert werden.
//Verwenden Sie nicht den Code-Editor zur Bearbeitung.
		[DebuggerStepThrough()]
		private void InitializeComponent()
		{
			this.btnOK = new System.Windows.Forms.Button();
			this.txtValueGruppe = new System.Windows.Forms.TextBox();
			this.txtValuePV = new System.Windows.Forms.TextBox();
			this.Label1 = new System.Windows.Forms.Label();
			this.Label2 = new System.Windows.Forms.Label();
			this.Label3 = new System.Windows.Forms.Label();
			this.Button1 = new System.Windows.Forms.Button();
			this.SuspendLayout();
			//
			//btnOK
			//
			this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.btnOK.Image = global::ValvoTra.My.Resources.Resources.btnOK_24;
			this.btnOK.Location = new System.Drawing.Point(12, 46);
			this.btnOK.Name = "btnOK";
			this.btnOK.Size = new System.Drawing.Size(108, 29);
			this.btnOK.TabIndex = 3;
			this.btnOK.Text = "*btnOK";
			this.btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
			this.btnOK.UseVisualStyleBackColor = true;
			//
			//txtValueGruppe
			//
			this.txtValueGruppe.Location = new System.Drawing.Point(12, 20);
			this.txtValueGruppe.Name = "txtValueGruppe";
			this.txtValueGruppe.Size = new System.Drawing.Size(26, 20);
			this.txtValueGruppe.TabIndex = 6;
			this.txtValueGruppe.Text = "255";
			//
			//txtValuePV
			//
			this.txtValuePV.Location = new System.Drawing.Point(59, 19);
			this.txtValuePV.Name = "txtValuePV";
			this.txtValuePV.Size = new System.Drawing.Size(26, 20);
			this.txtValuePV.TabIndex = 7;
			//
			//Label1
			//
			this.Label1.AutoSize = true;
			this.Label1.Location = new System.Drawing.Point(9, 4);
			this.Label1.Name = "Label1";
			this.Label1.Size = new System.Drawing.Size(67, 13);
			this.Label1.TabIndex = 8;
			this.Label1.Text = "*VDFGruppe";
			//
			//Label2
			//
			this.Label2.AutoSize = true;
			this.Label2.Location = new System.Drawing.Point(68, 4);
			this.Label2.Name = "Label2";
			this.Label2.Size = new System.Drawing.Size(46, 13);
			this.Label2.TabIndex = 9;
			this.Label2.Text = "*VDFPV";
			//
			//Label3
			//
			this.Label3.AutoSize = true;
			this.Label3.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (byte)0);
			this.Label3.Location = new System.Drawing.Point(42, 17);
			this.Label3.Name = "Label3";
			this.Label3.Size = new System.Drawing.Size(15, 24);
			this.Label3.TabIndex = 10;
			this.Label3.Text = "/";
			//
			//Button1
			//
			this.Button1.Location = new System.Drawing.Point(90, 19);
			this.Button1.Name = "Button1";
			this.Button1.Size = new System.Drawing.Size(30, 20);
			this.Button1.TabIndex = 11;
			this.Button1.Text = "...";
			this.Button1.UseVisualStyleBackColor = true;
			//
			//frmGruppeVDF_eingeben
			//
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
			this.ClientSize = new System.Drawing.Size(125, 78);
			this.ControlBox = false;
			this.Controls.Add(this.Button1);
			this.Controls.Add(this.Label3);
			this.Controls.Add(this.Label2);
			this.Controls.Add(this.Label1);
			this.Controls.Add(this.txtValuePV);
			this.Controls.Add(this.txtValueGruppe);
			this.Controls.Add(this.btnOK);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "frmGruppeVDF_eingeben";
			this.Text = "*frmGruppeVDF_eingeben";
			this.ResumeLayout(false);
			this.PerformLayout();
		}
		/// <summary>
		/// Each control property moves its event handler when the control is replaced, detaching it
		/// from the old instance before attaching it to the new one. The assignments in
		/// InitializeComponent are what first hook these handlers up.
		/// </summary>
		internal virtual System.Windows.Forms.Button btnOK {
			get { return _btnOK; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				EventHandler value_Click = btnOK_Click;
				if (_btnOK != null) {
					_btnOK.Click -= value_Click;
				}
				_btnOK = value;
				if (_btnOK != null) {
					_btnOK.Click += value_Click;
				}
			}
		}
		private System.Windows.Forms.Button _btnOK;
		internal virtual System.Windows.Forms.TextBox txtValueGruppe {
			get { return _txtValueGruppe; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				KeyPressEventHandler value_KeyPress = txtValueGruppe_KeyPress;
				if (_txtValueGruppe != null) {
					_txtValueGruppe.KeyPress -= value_KeyPress;
				}
				_txtValueGruppe = value;
				if (_txtValueGruppe != null) {
					_txtValueGruppe.KeyPress += value_KeyPress;
				}
			}
		}
		private System.Windows.Forms.TextBox _txtValueGruppe;
		internal virtual System.Windows.Forms.TextBox txtValuePV {
			get { return _txtValuePV; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				KeyPressEventHandler value_KeyPress = txtValuePV_KeyPress;
				if (_txtValuePV != null) {
					_txtValuePV.KeyPress -= value_KeyPress;
				}
				_txtValuePV = value;
				if (_txtValuePV != null) {
					_txtValuePV.KeyPress += value_KeyPress;
				}
			}
		}
		private System.Windows.Forms.TextBox _txtValuePV;
		internal virtual System.Windows.Forms.Label Label1 {
			get { return _Label1; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _Label1 = value; }
		}
		private System.Windows.Forms.Label _Label1;
		internal virtual System.Windows.Forms.Label Label2 {
			get { return _Label2; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _Label2 = value; }
		}
		private System.Windows.Forms.Label _Label2;
		internal virtual System.Windows.Forms.Label Label3 {
			get { return _Label3; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _Label3 = value; }
		}
		private System.Windows.Forms.Label _Label3;
		internal virtual System.Windows.Forms.Button Button1 {
			get { return _Button1; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				EventHandler value_Click = Button1_Click;
				if (_Button1 != null) {
					_Button1.Click -= value_Click;
				}
				_Button1 = value;
				if (_Button1 != null) {
					_Button1.Click += value_Click;
				}
			}
		}
		private System.Windows.Forms.Button _Button1;
		
		/// <summary>
		/// Set by the caller before ShowDialog to seed the text boxes, and read back after OK
		/// closes the dialog.
		/// </summary>
		public int GR;
		public int PV;
		public frmGruppeVDF_eingeben() : base()
		{
			// Lifecycle handlers are subscribed here, while control events are wired by the
			// property setters during InitializeComponent.
			FormClosing += new System.Windows.Forms.FormClosingEventHandler(frmGruppeVDF_eingeben_FormClosing);
			Load += new System.EventHandler(frmGruppeVDF_eingeben_Load);
			this.GR = 0;
			this.PV = 0;
			//Dieser Aufruf ist für den Windows Form-Designer erforderlich.
			InitializeComponent();
		}
		private void txtValueGruppe_KeyPress(System.Object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			// Enter ('\r') moves focus from group to PV to OK, so the pair can be typed without
			// the mouse.
			if (e.KeyChar == '\r')
				txtValuePV.Focus();
		}
		
		private void txtValuePV_KeyPress(System.Object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			if (e.KeyChar == '\r')
				btnOK.Focus();
		}
		
		private void btnOK_Click(System.Object sender, System.EventArgs e)
		{
			// Empty or non-numeric text keeps the dialog open; values that parse are clamped
			// below, for example "300" becomes 255 and "-4" becomes 0.
			long g, p;
			if (!long.TryParse(txtValueGruppe.Text, out g) || !long.TryParse(txtValuePV.Text, out p)) {
				this.DialogResult = System.Windows.Forms.DialogResult.None;
				return;
			}
			GR = (int)Math.Max(0, Math.Min(255, g));
			PV = (int)Math.Max(0, Math.Min(255, p));
			this.Close();
		}
		
		private void frmGruppeVDF_eingeben_FormClosing(object sender, FormClosingEventArgs e)
		{
			GlobalFile.SaveFormState(this);
		}
		
		private void frmGruppeVDF_eingeben_Load(object sender, EventArgs e)
		{
			GlobalFile.LoadFormState(this);
			// Applied after LoadFormState, so any restored size is replaced by 135 x 114.
			this.Width = 135;
			this.Height = 114;
			// Only the form's direct controls are translated. The text boxes' designer text goes
			// through GetString as well, but the next lines overwrite it.
			foreach (Control c in this.Controls) {
				c.Text = GlobalFile.Language.GetString(c.Text);
			}
			Text = GlobalFile.Language.GetString(Text);
			
			// The caller's GR and PV replace the designer's "255" and empty text.
			txtValueGruppe.Text = GR.ToString();
			txtValuePV.Text = PV.ToString();
			txtValueGruppe.Focus();
		}
		
		private void Button1_Click(System.Object sender, System.EventArgs e)
		{
			// Same parsing and clamping as OK; text that does not parse keeps the previous value,
			// so the chooser always opens on a valid 0..255 address.
			long g, p;
			if (long.TryParse(txtValueGruppe.Text, out g))
				GR = (int)Math.Max(0, Math.Min(255, g));
			if (long.TryParse(txtValuePV.Text, out p))
				PV = (int)Math.Max(0, Math.Min(255, p));
			if (GR < 0)
				GR = 0;
			if (GR > 255)
				GR = 255;
			if (PV < 0)
				PV = 0;
			if (PV > 255)
				PV = 255;
			// The checked casts to short cannot overflow because both values were clamped to
			// 0..255 just above.
			PVADR Data = new PVADR();
			checked {
                Data.GR = (short)GR;
			}
			checked {
                Data.PV = (short)PV;
			}
            frmVDFGruppe frmVDFGruppeData = new frmVDFGruppe(Data, 2);

            // If the chooser returns anything other than OK, GR, PV and the text boxes stay as
            // they were.
            if (frmVDFGruppeData.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                // The accepted pair goes into both the fields and the text boxes so that a
                // following OK parses the same values. Focus then moves to OK for confirmation.
                GR = frmVDFGruppeData.ActualPV.GR;
                PV = frmVDFGruppeData.ActualPV.PV;
                txtValueGruppe.Text = GR.ToString();
                txtValuePV.Text = PV.ToString();
                btnOK.Focus();
            }
		}
	}
}
