/*
 * Shows the images at two file paths side by side and asks Yes or No, with a check box whose state
 * is read through ApplyToAll. The constructor only stores the paths. Load restores saved form
 * state, translates the designer texts, builds the description from the paths and loads each
 * existing image into its panel; FormClosing saves the state again. Each image is copied into a
 * Bitmap the form owns and releases in Dispose. OnPaint draws the shaded areas and edge lines
 * around the description.
 */
using Microsoft.VisualBasic;
using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using System.IO;

namespace ValvoTra
{
	[global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
	public class frmDeleteSymbols : System.Windows.Forms.Form
	{
		IContainer components;
		[AccessedThroughProperty("PictureBox1")]
		private PictureBox _PictureBox1;
		[AccessedThroughProperty("lblDescription")]
		private Label _lblDescription;
		[AccessedThroughProperty("pnlNewImage")]
		private Panel _pnlNewImage;
		[AccessedThroughProperty("pnlOldImage")]
		private Panel _pnlOldImage;
		[AccessedThroughProperty("btnNo")]
		private Button _btnNo;
		[AccessedThroughProperty("btnYes")]
		private Button _btnYes;
		[AccessedThroughProperty("chkAll")]
		private CheckBox _chkAll;
		[AccessedThroughProperty("lblOldImageSize")]
		private Label _lblOldImageSize;
		[AccessedThroughProperty("lblNewImageSize")]
		private Label _lblNewImageSize;
		// NOTE: The following procedure is required by the Windows Forms Designer
		// It can be modified using the Windows Forms Designer.  
		// Do not modify it using the code editor.
		[DebuggerStepThrough()]private void InitializeComponent()
		{
			this.PictureBox1 = new System.Windows.Forms.PictureBox();
			this.lblDescription = new System.Windows.Forms.Label();
			this.pnlNewImage = new System.Windows.Forms.Panel();
			this.pnlOldImage = new System.Windows.Forms.Panel();
			this.btnNo = new System.Windows.Forms.Button();
			this.btnYes = new System.Windows.Forms.Button();
			this.chkAll = new System.Windows.Forms.CheckBox();
			this.lblOldImageSize = new System.Windows.Forms.Label();
			this.lblNewImageSize = new System.Windows.Forms.Label();
			((System.ComponentModel.ISupportInitialize)(this.PictureBox1)).BeginInit();
			this.SuspendLayout();
			// 
			// PictureBox1
			// 
			this.PictureBox1.BackgroundImage = global::ValvoTra.My.Resources.Resources.button_rechts1;
			this.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
			this.PictureBox1.Location = new System.Drawing.Point(151, 111);
			this.PictureBox1.Name = "PictureBox1";
			this.PictureBox1.Size = new System.Drawing.Size(36, 41);
			this.PictureBox1.TabIndex = 39;
			this.PictureBox1.TabStop = false;
			// 
			// lblDescription
			// 
			this.lblDescription.BackColor = System.Drawing.Color.Transparent;
			this.lblDescription.Font = new System.Drawing.Font("Microsoft Sans Serif", 9f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.lblDescription.Location = new System.Drawing.Point(0, 0);
			this.lblDescription.Name = "lblDescription";
			this.lblDescription.Size = new System.Drawing.Size(338, 52);
			this.lblDescription.TabIndex = 38;
			this.lblDescription.Text = "---";
			this.lblDescription.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// pnlNewImage
			// 
			this.pnlNewImage.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
			this.pnlNewImage.Location = new System.Drawing.Point(2, 55);
			this.pnlNewImage.Name = "pnlNewImage";
			this.pnlNewImage.Size = new System.Drawing.Size(145, 154);
			this.pnlNewImage.TabIndex = 35;
			// 
			// pnlOldImage
			// 
			this.pnlOldImage.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
			this.pnlOldImage.Location = new System.Drawing.Point(192, 55);
			this.pnlOldImage.Name = "pnlOldImage";
			this.pnlOldImage.Size = new System.Drawing.Size(145, 154);
			this.pnlOldImage.TabIndex = 34;
			// 
			// btnNo
			// 
			this.btnNo.DialogResult = System.Windows.Forms.DialogResult.No;
			this.btnNo.Location = new System.Drawing.Point(343, 98);
			this.btnNo.Name = "btnNo";
			this.btnNo.Size = new System.Drawing.Size(97, 37);
			this.btnNo.TabIndex = 30;
			this.btnNo.Text = "*No";
			this.btnNo.UseVisualStyleBackColor = true;
			// 
			// btnYes
			// 
			this.btnYes.DialogResult = System.Windows.Forms.DialogResult.Yes;
			this.btnYes.Location = new System.Drawing.Point(343, 55);
			this.btnYes.Name = "btnYes";
			this.btnYes.Size = new System.Drawing.Size(97, 37);
			this.btnYes.TabIndex = 29;
			this.btnYes.Text = "*Yes";
			this.btnYes.UseVisualStyleBackColor = true;
			// 
			// chkAll
			// 
			this.chkAll.Location = new System.Drawing.Point(343, 141);
			this.chkAll.Name = "chkAll";
			this.chkAll.Size = new System.Drawing.Size(97, 47);
			this.chkAll.TabIndex = 40;
			this.chkAll.Text = "*frmDeleteSymbols_chkAll";
			this.chkAll.UseVisualStyleBackColor = true;
			// 
			// lblOldImageSize
			// 
			this.lblOldImageSize.BackColor = System.Drawing.Color.Transparent;
			this.lblOldImageSize.Location = new System.Drawing.Point(191, 212);
			this.lblOldImageSize.Name = "lblOldImageSize";
			this.lblOldImageSize.Size = new System.Drawing.Size(145, 17);
			this.lblOldImageSize.TabIndex = 41;
			this.lblOldImageSize.Text = "N/A";
			this.lblOldImageSize.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// lblNewImageSize
			// 
			this.lblNewImageSize.BackColor = System.Drawing.Color.Transparent;
			this.lblNewImageSize.Location = new System.Drawing.Point(0, 212);
			this.lblNewImageSize.Name = "lblNewImageSize";
			this.lblNewImageSize.Size = new System.Drawing.Size(145, 17);
			this.lblNewImageSize.TabIndex = 42;
			this.lblNewImageSize.Text = "N/A";
			this.lblNewImageSize.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// frmDeleteSymbols
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
			this.ClientSize = new System.Drawing.Size(449, 228);
			this.Controls.Add(this.lblOldImageSize);
			this.Controls.Add(this.lblNewImageSize);
			this.Controls.Add(this.chkAll);
			this.Controls.Add(this.PictureBox1);
			this.Controls.Add(this.lblDescription);
			this.Controls.Add(this.pnlNewImage);
			this.Controls.Add(this.pnlOldImage);
			this.Controls.Add(this.btnNo);
			this.Controls.Add(this.btnYes);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "frmDeleteSymbols";
			this.ShowIcon = false;
			this.ShowInTaskbar = false;
			this.Text = "*frmDeleteSymbols";
			this.TopMost = true;
			((System.ComponentModel.ISupportInitialize)(this.PictureBox1)).EndInit();
			this.ResumeLayout(false);

		}

		/// <summary>
		/// The designer code assigns every control through these virtual properties. Each setter is
		/// Synchronized, so an assignment locks on the form instance.
		/// </summary>
		internal virtual PictureBox PictureBox1
		{
			get
			{
				return _PictureBox1;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]set
			{
				_PictureBox1 = value;
			}
		}

		internal virtual Label lblDescription
		{
			get
			{
				return _lblDescription;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]set
			{
				_lblDescription = value;
			}
		}

		internal virtual Panel pnlNewImage
		{
			get
			{
				return _pnlNewImage;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]set
			{
				_pnlNewImage = value;
			}
		}

		internal virtual Panel pnlOldImage
		{
			get
			{
				return _pnlOldImage;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]set
			{
				_pnlOldImage = value;
			}
		}

		internal virtual Button btnNo
		{
			get
			{
				return _btnNo;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]set
			{
				_btnNo = value;
			}
		}

		internal virtual Button btnYes
		{
			get
			{
				return _btnYes;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]set
			{
				_btnYes = value;
			}
		}

		internal virtual CheckBox chkAll
		{
			get
			{
				return _chkAll;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]set
			{
				_chkAll = value;
			}
		}

		internal virtual Label lblOldImageSize
		{
			get
			{
				return _lblOldImageSize;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]set
			{
				_lblOldImageSize = value;
			}
		}

		internal virtual Label lblNewImageSize
		{
			get
			{
				return _lblNewImageSize;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]set
			{
				_lblNewImageSize = value;
			}
		}
		#region Private Variables
		
		private string _oldImgPath;
		private string _newImgPath;
		private Image _oldImg;
		private Image _newImg;
		
		#endregion

		#region Form Events
		
		/// <summary>
		/// The handlers are attached before InitializeComponent, and no file is touched here.
		/// Either path may be null, in which case Load skips the description and that image.
		/// </summary>
		public frmDeleteSymbols(string oldImgPath, string newImgPath)
		{
			this.FormClosing += frmDeleteSymbols_FormClosing;
			this.Load += frmDeleteSymbols_Load;

			InitializeComponent();

			_oldImgPath = oldImgPath;
			_newImgPath = newImgPath;
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		/// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
		protected override void Dispose(bool disposing)
		{
			// The form's own images are released first and any exception is swallowed. The nested
			// finally blocks make sure components and base.Dispose still run.
			try {
				_oldImgPath = null;
				_newImgPath = null;
				if (_oldImg != null) {
					_oldImg.Dispose();
					_oldImg = null;
				}
				if (_newImg != null) {
					_newImg.Dispose();
					_newImg = null;
				}
			} catch (Exception) {
				// ignored
			} finally {
				try {
					if (disposing && components != null) {
						components.Dispose();
					}
				} finally {
					base.Dispose(disposing);
				}
			}
		}

		/// <summary>
		/// Both buttons carry a DialogResult of Yes or No, which closes a modally shown form. This
		/// property reports the check box, so it still holds its value after the form has closed.
		/// </summary>
		public bool ApplyToAll 
		{
			get { return chkAll.Checked; }
		}
		
		private void frmDeleteSymbols_FormClosing(System.Object sender, System.Windows.Forms.FormClosingEventArgs e)
		{
			// Uses the same empty second argument as the LoadFormState call in Load, so both calls
			// refer to the same saved state.
			GlobalFile.SaveFormState(this, "");
		}

		private void frmDeleteSymbols_Load(System.Object sender, System.EventArgs e)
		{
			GlobalFile.LoadFormState(this, "");
			
			// Only the form's direct children are visited. Each designer text, such as "*Yes", is
			// replaced by whatever GetString returns for it.
			foreach (Control ctrl in this.Controls)
				ctrl.Text = GlobalFile.Language.GetString(ctrl.Text);
			
			Text = GlobalFile.Language.GetString(Text);

            // Runs only when both paths are non-null. Any failure leaves the description at "---"
            // and is written to the error log.
            if (_oldImgPath != null && _newImgPath != null)
            {
                try
                {
                    // For "C:\Lib\Pumps\a.png" the parent's Name is "Pumps", which replaces XXX.
                    // GetParent returns null for a root path, so .Name then throws and the catch
                    // handles it.
                    var parentDir = Directory.GetParent(_oldImgPath);
                    var catName = parentDir.Name;

                    var descr = GlobalFile.Language.GetString("*frmDelteSymbols_lblDescription");
                    descr = descr.Replace("XXX", catName).Replace("YYY", Path.GetFileName(_oldImgPath)).Replace("ZZZ", Path.GetFileName(_newImgPath));
                    lblDescription.Text = descr;
                }
                catch (Exception ex)
                {
                    GlobalFile.WriteToErrorLog(ex.ToString());
                }
            }
			
			// Each image is handled on its own. A missing file leaves its label at "N/A" and its
			// panel empty.
			if (_oldImgPath != null && _oldImgPath != "" 
                    && System.IO.File.Exists(_oldImgPath))
			{
                lblOldImageSize.Text = Path.GetFileName(_oldImgPath);
                FileStream oldStream = null;
				try
				{
					// The file is read through a stream that is closed in the finally block.
					// Image.FromStream needs the stream for the life of its Image, so a copy is kept.
					oldStream = new FileStream(_oldImgPath, FileMode.Open, FileAccess.Read);
					using (Image oldTmp = Image.FromStream(oldStream))
						_oldImg = new Bitmap(oldTmp);
					if (_oldImg != null)
					{
						if (_oldImg.Width > pnlNewImage.Width || _oldImg.Height > pnlNewImage.Height)
							pnlOldImage.BackgroundImageLayout = ImageLayout.Zoom;
						else
							pnlOldImage.BackgroundImageLayout = ImageLayout.Center;
						pnlOldImage.BackgroundImage = _oldImg;
					}
				}
				catch (Exception ex)
				{
					GlobalFile.WriteToErrorLog(ex.ToString());
				}
				finally { 
                    // Runs whether or not decoding succeeded, so the file is never left open. The
                    // image has already been copied and no longer needs the stream.
                    if (oldStream != null) {
                        oldStream.Close();
                        oldStream.Dispose();
                        oldStream = null;
                    }
                }
			}
			
			if (_newImgPath != null && _newImgPath != "" && System.IO.File.Exists(_newImgPath))
			{
                lblNewImageSize.Text = Path.GetFileName(_newImgPath);
				FileStream newStream = null;
				try
				{
					newStream = new FileStream(_newImgPath, FileMode.Open, FileAccess.Read);
					using (Image newTmp = Image.FromStream(newStream))
						_newImg = new Bitmap(newTmp);
					if (_newImg != null)
					{
						// Both panels are 145 x 154 in the designer. A 200 x 100 image exceeds the
						// width and is zoomed to fit, while a 100 x 100 image is shown centred at
						// full size.
						if (_newImg.Width > pnlNewImage.Width || _newImg.Height > pnlNewImage.Height)
							pnlNewImage.BackgroundImageLayout = ImageLayout.Zoom;
						else
							pnlNewImage.BackgroundImageLayout = ImageLayout.Center;
						pnlNewImage.BackgroundImage = _newImg;
					}
				}
				catch (Exception ex)
				{
					GlobalFile.WriteToErrorLog(ex.ToString());
				}
				finally { 
                    if (newStream != null)
                    {
                        newStream.Close();
                        newStream.Dispose();
                        newStream = null;
                    }
                }
			}
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			// The pens are declared outside the try so that the finally block can dispose of them
			// even if drawing throws.
			Pen pen1 = null, pen2 = null;
			
			try
			{
				pen1 = new Pen(GlobalFile.BrightnessColor(Color.AliceBlue, 200), 1);
				pen2 = new Pen(GlobalFile.BrightnessColor(Color.AliceBlue, 60), 1);

				Graphics g = e.Graphics;
				GlobalFile.DrawEffect(ref g, FieldEffect.Metallic_4, lblDescription.Left, lblDescription.Top, lblDescription.Width, lblDescription.Height, Color.AliceBlue, Color.AliceBlue);
				// g is passed by ref, so it is reset from e.Graphics rather than reusing whatever
				// the first call left in it.
				g = e.Graphics;
				GlobalFile.DrawEffect(ref g, FieldEffect.Metallic_4, lblNewImageSize.Left, lblNewImageSize.Top, lblDescription.Width, lblNewImageSize.Height, Color.AliceBlue, Color.AliceBlue);

				// With the designer layout this draws x = 0 from y = 52 to y = 212. The next line
				// adds x = 1 from 53 to 211, one pixel inward in the other pen.
				e.Graphics.DrawLine(pen2, lblDescription.Left, lblDescription.Bottom, lblDescription.Left, lblOldImageSize.Top);
				// The checked arithmetic turns int overflow into an OverflowException, which the
				// catch below logs.
				checked {
					e.Graphics.DrawLine(pen1, lblDescription.Left + 1, lblDescription.Bottom + 1, lblDescription.Left + 1, lblOldImageSize.Top - 1);
				}
				// This mirrors the left edge on the right side at lblDescription.Right, which is
				// 338 in the designer, with the inner line at 337.
				e.Graphics.DrawLine(pen2, lblDescription.Right, lblDescription.Bottom, lblDescription.Right, lblNewImageSize.Top);
				checked {
					e.Graphics.DrawLine(pen1, lblDescription.Right - 1, lblDescription.Bottom + 1, lblDescription.Right - 1, lblNewImageSize.Top - 1);
				}
			}
			catch (Exception ex)
			{
				GlobalFile.WriteToErrorLog(ex.ToString());
			}
			finally
			{
				if (pen1 != null)
				{
					pen1.Dispose();
					pen1 = null;
				}
				if (pen2 != null)
				{
					pen2.Dispose();
					pen2 = null;
				}
			}
		}
		#endregion
	}

}
