/*
 * Shows a question with Yes, No, Rename and Cancel buttons. Rename swaps those buttons for a text
 * box and an OK button built at runtime. Later code finds these two controls again by name through
 * Controls. Their OK button closes the form with DialogResult.Retry, and the caller can then read
 * the trimmed name from NewProjectName. Escape either leaves rename mode or closes the form, and
 * Return clicks the rename OK button. Window state is restored on Load and saved on FormClosing.
 */
using Microsoft.VisualBasic;
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;


namespace ValvoTra
{
	public partial class frmPrjExists
	{
		
		/// <summary>
		/// Pre-fills the rename text box; stays empty when a null name is passed.
		/// </summary>
		private string _oldPrjName;
		private bool _hideCancelButton;
		
		#region Constructor
		
		/// <summary>
		/// hideCancelButton hides Cancel on load, narrows the form to 400 and shifts the rename
		/// controls left.
		/// </summary>
		public frmPrjExists(string title, string question, string oldName, bool hideCancelButton = false)
		{
			Load += new System.EventHandler(frmPrjExists_Load);
			FormClosing += new System.Windows.Forms.FormClosingEventHandler(frmPrjExists_FormClosing);
			this.KeyUp += new System.Windows.Forms.KeyEventHandler(frmPrjExists_KeyUp);
			_oldPrjName = string.Empty;
			_hideCancelButton = false;
			
			InitializeComponent();

			// set options
			this.Text = title;
			// lblQuestion exists only after InitializeComponent, so the options are applied
			// afterwards.
			lblQuestion.Text = question;
			if (oldName != null) {
				_oldPrjName = oldName;
			}
			_hideCancelButton = hideCancelButton;
		}
		
		#endregion
		
		#region Functions
		
		public string NewProjectName
		{
			get {
				// Looked up by name because the text box exists only after Rename is clicked;
				// before that this returns an empty string.
				System.Windows.Forms.Control tb = this.Controls["txtNewName"];
				if (tb != null && tb is TextBox) {
					// give it trimmed
					return ((TextBox)tb).Text.Trim();
				}
				return string.Empty;
			}
		}
		#endregion
		
		#region Form Events
		/// <summary>
		/// Yes, No and Cancel get their DialogResult from the designer, so Close alone reports the
		/// choice.
		/// </summary>
		private void btnYes_Click(object sender, System.EventArgs e)
		{
			this.Close();
		}
		
		private void btnNo_Click(object sender, System.EventArgs e)
		{
			this.Close();
		}
		
		private void btnCancel_Click(object sender, System.EventArgs e)
		{
			this.Close();
		}

		private void btnRename_Click(object sender, System.EventArgs e)
		{

			// create the wanted objects
			TextBox tb = new TextBox();
			Button btn = new Button();

			// hide some buttons we don't need anymore
			btnYes.Visible = false;
			btnNo.Visible = false;
			btnRename.Visible = false;
			btnCancel.Visible = false;

			// set question
			lblQuestion.Tag = lblQuestion.Text;
			// The original question is kept in Tag so Escape can put it back.
			lblQuestion.Text = GlobalFile.Language.GetString("*prjExists_newName");
			
			// set button
			Button withBlock = btn;
			withBlock.Name = "btnRenameOK";
			withBlock.Text = GlobalFile.Language.GetString("*btnOK");
			withBlock.Image = My.Resources.Resources.btnOK_24;
			withBlock.Width = 108;
			withBlock.Height = 29;
			// Hidden Cancel: OK spans 276 to 384 inside the 400-wide form; otherwise it spans 354
			// to 462.
			if (_hideCancelButton) {
				withBlock.Left = 276;
				withBlock.Top = 55;
			} else {
				withBlock.Left = 354;
				withBlock.Top = 55;
			}
			withBlock.TextImageRelation = TextImageRelation.ImageBeforeText;
			withBlock.ImageAlign = ContentAlignment.MiddleCenter;
			withBlock.TextAlign = ContentAlignment.MiddleRight;
			withBlock.UseVisualStyleBackColor = true;
			// Starts disabled even with a pre-filled name; only a text change enables it.
			withBlock.Enabled = false;

			// set text box
			TextBox withBlock1 = tb;
			withBlock1.Name = "txtNewName";
			withBlock1.Text = _oldPrjName;
			if (_hideCancelButton) {
				withBlock1.Width = 218;
			} else {
				withBlock1.Width = 296;
			}
			withBlock1.Left = 52;
			withBlock1.Top = 60;
			withBlock1.MaxLength = 128;

			// add objects
			Controls.Add(tb);
			Controls.Add(btn);

			// show objects
			tb.Show();
			btn.Show();

			// focus
			tb.Focus();
			tb.SelectAll();

			// add events
			tb.TextChanged += new System.EventHandler(NameChanged);
			// Handlers are attached after Text is set, so filling in the old name does not run
			// NameChanged.
			btn.Click += new System.EventHandler(RenameOK);

		}

		private void NameChanged(object sender, System.EventArgs e)
		{
			if (sender is TextBox) {
				// try to get the button
				System.Windows.Forms.Control btn = this.Controls["btnRenameOK"];
				if (btn != null && btn is Button) {
					// set enabled
					if (((TextBox)sender).Text != string.Empty) {
						((Button)btn).Enabled = true;
					} else {
						((Button)btn).Enabled = false;
					}
				}
			}
		}

		private void RenameOK(object sender, System.EventArgs e)
		{
			// set result
			this.DialogResult = System.Windows.Forms.DialogResult.Retry;
			// close
			this.Close();
		}
		
		private void frmPrjExists_Load(object sender, System.EventArgs e)
		{
			// Restore state
			GlobalFile.LoadFormState(this, "");
			
			// update strings
			foreach (System.Windows.Forms.Control ctl in this.Controls) {
				// Each designer text, such as "*Yes", is used as a language key and replaced by
				// its translation.
				ctl.Text = GlobalFile.Language.GetString(ctl.Text);
			}

			if (_hideCancelButton) {
				btnCancel.Visible = false;
				btnCancel.Enabled = false;
				this.Width = 400;
			}
		}
		
		private void frmPrjExists_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
		{
			// save form state
			GlobalFile.SaveFormState(this, "");
		}
		
		private void frmPrjExists_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			
			// KeyPreview is set in the designer, so these keys reach the form even while the text
			// box has focus.
			if (e.KeyCode == Keys.Escape) {
				// check if we show the rename dialog
				Button btn = (Button) this.Controls["btnRenameOK"];
				TextBox tb = (TextBox) this.Controls["txtNewName"];
				if (btn != null && tb != null) {
					// Removing both controls lets a later Rename click create them afresh without
					// name clashes.
					this.Controls.Remove(btn);
					this.Controls.Remove(tb);
					if (lblQuestion.Tag != null && lblQuestion.Tag is string) {
						lblQuestion.Text = (string) lblQuestion.Tag;
					}
					btnYes.Visible = true;
					btnNo.Visible = true;
					btnRename.Visible = true;
					if (!_hideCancelButton) {
						btnCancel.Visible = true;
					}
				} else {
					// close
					this.Close();
				}
			} else if (e.KeyCode == Keys.Return) {
				// perform the click on the renameOK button
				System.Windows.Forms.Control btn = this.Controls["btnRenameOK"];
				// Return does nothing outside rename mode.
				if (btn != null) {
					((Button) btn).PerformClick();
				}
			}
		}
		
		#endregion
		
	}
}
