/*
 * A dialog that shows a symbol's incoming image beside the one already present and lets the user
 * choose how to proceed; each button carries a DialogResult (Yes, No, Retry, OK, Abort) that the
 * caller reads after the form closes. The constructor stores the group, number, both image paths
 * and the rotated flag. Load restores the saved form state, translates the control texts, builds
 * the description line and loads both previews. OnPaint draws the metallic backgrounds and frame
 * lines, and Dispose releases the preview bitmaps and unhooks the button handlers.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace ValvoTra
{
	public class frmCopySymbols : Form
	{
		/// <summary>
		/// Shown in the description as two-digit numbers.
		/// </summary>
		private int _gr;
		private int _nr;
		private bool _rotated;
		private string _srcImgPath;
		private string _tarImgPath;
		/// <summary>
		/// In-memory copies of the preview images, owned by this form and released in Dispose.
		/// </summary>
		private Image _srcImg;
		private Image _tarImg;

		internal virtual Button btnYes { get; set; }

		internal virtual Button btnNo { get; set; }

		internal virtual Button btnSkipExisting { get; set; }

		internal virtual Button btnReplaceAll { get; set; }

		internal virtual Button btnNoSymbols { get; set; }

		internal virtual Panel pnlOldImage { get; set; }

		internal virtual Panel pnlNewImage { get; set; }

		internal virtual Label lblOldImageSize { get; set; }

		internal virtual Label lblNewImageSize { get; set; }

		internal virtual Label lblDescription { get; set; }

		internal virtual PictureBox PictureBox1 { get; set; }

		private void InitializeComponent()
		{
			PictureBox1 = new PictureBox();
			lblDescription = new Label();
			lblNewImageSize = new Label();
			lblOldImageSize = new Label();
			pnlNewImage = new Panel();
			pnlOldImage = new Panel();
			btnNoSymbols = new Button();
			btnReplaceAll = new Button();
			btnSkipExisting = new Button();
			btnNo = new Button();
			btnYes = new Button();
			((System.ComponentModel.ISupportInitialize)PictureBox1).BeginInit();
			SuspendLayout();


			PictureBox1.BackgroundImage = My.Resources.Resources.button_rechts1;
			PictureBox1.BackgroundImageLayout = ImageLayout.Center;
			PictureBox1.Location = new Point(155, 96);
			PictureBox1.Name = "PictureBox1";
			PictureBox1.Size = new Size(36, 41);
			PictureBox1.TabIndex = 28;
			PictureBox1.TabStop = false;

			lblDescription.BackColor = Color.Transparent;
			lblDescription.Font = new Font("Microsoft Sans Serif", 9.0f, FontStyle.Regular, GraphicsUnit.Point, 0);
			lblDescription.Location = new Point(4, 5);
			lblDescription.Name = "lblDescription";
			lblDescription.Size = new Size(338, 34);
			lblDescription.TabIndex = 27;
			lblDescription.Text = "---";
			lblDescription.TextAlign = ContentAlignment.MiddleCenter;

			lblNewImageSize.BackColor = Color.Transparent;
			lblNewImageSize.Location = new Point(4, 197);
			lblNewImageSize.Name = "lblNewImageSize";
			lblNewImageSize.Size = new Size(145, 17);
			lblNewImageSize.TabIndex = 26;
			lblNewImageSize.Text = "N/A";
			lblNewImageSize.TextAlign = ContentAlignment.MiddleCenter;

			lblOldImageSize.BackColor = Color.Transparent;
			lblOldImageSize.Location = new Point(195, 197);
			lblOldImageSize.Name = "lblOldImageSize";
			lblOldImageSize.Size = new Size(145, 17);
			lblOldImageSize.TabIndex = 25;
			lblOldImageSize.Text = "N/A";
			lblOldImageSize.TextAlign = ContentAlignment.MiddleCenter;

			pnlNewImage.BackgroundImageLayout = ImageLayout.Center;
			pnlNewImage.Location = new Point(6, 40);
			pnlNewImage.Name = "pnlNewImage";
			pnlNewImage.Size = new Size(145, 154);
			pnlNewImage.TabIndex = 24;

			pnlOldImage.BackgroundImageLayout = ImageLayout.Center;
			pnlOldImage.Location = new Point(196, 40);
			pnlOldImage.Name = "pnlOldImage";
			pnlOldImage.Size = new Size(145, 154);
			pnlOldImage.TabIndex = 23;

			btnNoSymbols.DialogResult = DialogResult.Abort;
			btnNoSymbols.Location = new Point(348, 177);
			btnNoSymbols.Name = "btnNoSymbols";
			btnNoSymbols.Size = new Size(97, 37);
			btnNoSymbols.TabIndex = 19;
			btnNoSymbols.Text = "*frmCopySymbols_btnNoSymbols";
			btnNoSymbols.UseVisualStyleBackColor = true;

			btnReplaceAll.DialogResult = DialogResult.OK;
			btnReplaceAll.Location = new Point(348, 134);
			btnReplaceAll.Name = "btnReplaceAll";
			btnReplaceAll.Size = new Size(97, 37);
			btnReplaceAll.TabIndex = 18;
			btnReplaceAll.Text = "*frmCopySymbols_btnReplaceAll";
			btnReplaceAll.UseVisualStyleBackColor = true;

			btnSkipExisting.DialogResult = DialogResult.Retry;
			btnSkipExisting.Location = new Point(348, 91);
			btnSkipExisting.Name = "btnSkipExisting";
			btnSkipExisting.Size = new Size(97, 37);
			btnSkipExisting.TabIndex = 17;
			btnSkipExisting.Text = "*frmCopySymbols_btnSkipExisting";
			btnSkipExisting.UseVisualStyleBackColor = true;

			btnNo.DialogResult = DialogResult.No;
			btnNo.Image = My.Resources.Resources._24_em_cross;
			btnNo.Location = new Point(348, 48);
			btnNo.Name = "btnNo";
			btnNo.Size = new Size(97, 37);
			btnNo.TabIndex = 16;
			btnNo.Text = "*No";
			btnNo.TextAlign = ContentAlignment.MiddleRight;
			btnNo.TextImageRelation = TextImageRelation.ImageBeforeText;
			btnNo.UseVisualStyleBackColor = true;

			btnYes.DialogResult = DialogResult.Yes;
			btnYes.Image = My.Resources.Resources.btnOK_24;
			btnYes.Location = new Point(348, 5);
			btnYes.Name = "btnYes";
			btnYes.Size = new Size(97, 37);
			btnYes.TabIndex = 15;
			btnYes.Text = "*Yes";
			btnYes.TextAlign = ContentAlignment.MiddleRight;
			btnYes.TextImageRelation = TextImageRelation.ImageBeforeText;
			btnYes.UseVisualStyleBackColor = true;

			BackColor = Color.FromArgb(222, 222, 222);
			ClientSize = new Size(451, 219);
			Controls.Add(lblOldImageSize);
			Controls.Add(PictureBox1);
			Controls.Add(lblDescription);
			Controls.Add(lblNewImageSize);
			Controls.Add(pnlNewImage);
			Controls.Add(pnlOldImage);
			Controls.Add(btnNoSymbols);
			Controls.Add(btnReplaceAll);
			Controls.Add(btnSkipExisting);
			Controls.Add(btnNo);
			Controls.Add(btnYes);
			FormBorderStyle = FormBorderStyle.FixedSingle;
			MaximizeBox = false;
			MinimizeBox = false;
			MinimumSize = new Size(457, 251);
			Name = "frmCopySymbols";
			ShowIcon = false;
			ShowInTaskbar = false;
			Text = "*frmCopySymbols";
			TopMost = true;
			((System.ComponentModel.ISupportInitialize)PictureBox1).EndInit();
			ResumeLayout(false);
		}

		public frmCopySymbols(int Gr, int Nr, string srcImgPath, string tarImgPath, bool rotated)
		{
			// Both handlers only run once the form is shown, so attaching them before
			// InitializeComponent is harmless.
			Load += frmCopySymbols_Load;
			FormClosing += frmCopySymbols_FormClosing;
			InitializeComponent();
			_gr = Gr;
			_nr = Nr;
			_rotated = rotated;
			_srcImgPath = srcImgPath;
			_tarImgPath = tarImgPath;

		}

		protected override void Dispose(bool disposing)
		{
			try
			{
				if (_srcImg is object)
				{
					_srcImg.Dispose();
					_srcImg = null;
				}
				if (_tarImg is object)
				{
					_tarImg.Dispose();
					_tarImg = null;
				}
				// Removes the ButtonClick handlers that Load attached to every button.
				foreach (var ctrl in Controls)
				{
					if (ctrl is Button)
					{
						var btn = (Button)ctrl;
						btn.Click -= ButtonClick;
						btn = null;
					}
				}
			}
			catch (Exception)
			{
			}
			base.Dispose(disposing);
		}

		private void frmCopySymbols_Load(object sender, EventArgs e)
		{
			GlobalFile.LoadFormState(this, "");

			// Fill language strings
			// ######################################################
			foreach (Control ctrl_loopVariable in Controls)
			{
				var ctrl = ctrl_loopVariable;
				// Control texts hold language keys such as "*Yes", which are replaced by their
				// translated strings here.
				ctrl.Text = GlobalFile.Language.GetString(ctrl.Text);
				if (ctrl is Button)
					((Button)ctrl).Click += ButtonClick;
			}
			Text = GlobalFile.Language.GetString(Text);

			string srcType = string.Empty;
			string rotatedVal = string.Empty;

			// The type is taken from the source path's extension, or from the target path if there
			// is no source; "sym.png" gives ".png", then "png", then "PNG". With both paths null
			// it stays empty.
			if (_srcImgPath is object)
				srcType = Path.GetExtension(_srcImgPath).Trim('.').ToUpper();
			else if (_tarImgPath is object)
				srcType = Path.GetExtension(_tarImgPath).Trim('.').ToUpper();

			if (_rotated == true)
				rotatedVal = GlobalFile.Language.GetString("*Yes");
			else
				rotatedVal = GlobalFile.Language.GetString("*No");

			// The "00" format pads single digits, so group 3 and number 7 appear as "03" and "07".
			lblDescription.Text = GlobalFile.Language.GetString("*symbGroup") + " " + Strings.Format(_gr, "00") + ", " + GlobalFile.Language.GetString("*symbNr") + " " + Strings.Format(_nr, "00") + ", " + GlobalFile.Language.GetString("*symbType") + " " + srcType + ", " + GlobalFile.Language.GetString("*symbRotated") + " " + rotatedVal;


			// Preivew images
			// ######################################################
			if (_srcImgPath is object && Operators.CompareString(_srcImgPath, string.Empty, false) != 0 && File.Exists(_srcImgPath))
			{
				FileStream fs = null;
				try
				{
					fs = new FileStream(_srcImgPath, FileMode.Open, FileAccess.Read);
					// The image is copied into a new Bitmap because an image from Image.FromStream
					// needs its stream to stay open; the copy stays valid after the stream is
					// closed below.
					using (var tmp = Image.FromStream(fs))
						_srcImg = new Bitmap(tmp);
					if (_srcImg is object)
					{
						// The panel is 145 x 154, so a 200 x 100 image is zoomed to fit, while a
						// 100 x 100 image is centred at its real size.
						if (_srcImg.Width > pnlNewImage.Width || _srcImg.Height > pnlNewImage.Height)
							pnlNewImage.BackgroundImageLayout = ImageLayout.Zoom;
						else
							pnlNewImage.BackgroundImageLayout = ImageLayout.Center;

						pnlNewImage.BackgroundImage = _srcImg;
						lblNewImageSize.Text = _srcImg.Width.ToString() + " x " + _srcImg.Height.ToString() + " px";
					}
				}
				catch (Exception ex)
				{
					// On failure the panel gets no image and the size label keeps "N/A".
					GlobalFile.WriteToErrorLog(ex.ToString());
				}
				finally
				{
					if (fs is object)
					{
						fs.Close();
						fs.Dispose();
						fs = null;
					}
				}
			}

			// Preivew images
			// ######################################################
			if (_tarImgPath is object && Operators.CompareString(_tarImgPath, string.Empty, false) != 0 && File.Exists(_tarImgPath))
			{
				// The existing target image goes into the right-hand panel, matching the source
				// handling above.
				FileStream fs = null;
				try
				{
					fs = new FileStream(_tarImgPath, FileMode.Open, FileAccess.Read);
					using (var tmp = Image.FromStream(fs))
						_tarImg = new Bitmap(tmp);
					if (_tarImg is object)
					{
						if (_tarImg.Width > pnlOldImage.Width || _tarImg.Height > pnlOldImage.Height)
							pnlOldImage.BackgroundImageLayout = ImageLayout.Zoom;
						else
							pnlOldImage.BackgroundImageLayout = ImageLayout.Center;

						pnlOldImage.BackgroundImage = _tarImg;
						lblOldImageSize.Text = _tarImg.Width.ToString() + " x " + _tarImg.Height.ToString() + " px";
					}
				}
				catch (Exception ex)
				{
					GlobalFile.WriteToErrorLog(ex.ToString());
				}
				finally
				{
					if (fs is object)
					{
						fs.Close();
						fs.Dispose();
						fs = null;
					}
				}
			}
		}

		private void frmCopySymbols_FormClosing(object sender, FormClosingEventArgs e)
		{
			// Saved here so the next Load can restore the position.
			GlobalFile.SaveFormState(this, "");
		}

		private void ButtonClick(object sender, EventArgs e)
		{
			// Any button closes the form, and its preset DialogResult becomes the result.
			Close();
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			Pen penFrame = null;
			Pen penShadow = null;
			try
			{
				penFrame = new Pen(GlobalFile.BrightnessColor(Color.AliceBlue, 200), 1.0F);
				penShadow = new Pen(GlobalFile.BrightnessColor(Color.AliceBlue, 60), 1.0F);

				Graphics g = e.Graphics;
				// DrawEffect takes the Graphics by ref, so g is reset from e.Graphics before the
				// second call.
				GlobalFile.DrawEffect(ref g, FieldEffect.Metallic_4, lblDescription.Left, lblDescription.Top, lblDescription.Width, lblDescription.Height, Color.AliceBlue, Color.AliceBlue);
				g = e.Graphics;
				GlobalFile.DrawEffect(ref g, FieldEffect.Metallic_4, lblNewImageSize.Left, lblNewImageSize.Top, lblDescription.Width, lblNewImageSize.Height, Color.AliceBlue, Color.AliceBlue);

				// Each side gets a shadow line on the label edge and a frame line one pixel inside
				// it. The checked blocks raise OverflowException on overflow, which the catch
				// logs.
				e.Graphics.DrawLine(penShadow, lblDescription.Left, lblDescription.Bottom, lblDescription.Left, lblOldImageSize.Top);
				checked{e.Graphics.DrawLine(penFrame, lblDescription.Left + 1, lblDescription.Bottom + 1, lblDescription.Left + 1, lblOldImageSize.Top - 1);}

				e.Graphics.DrawLine(penShadow, lblDescription.Right, lblDescription.Bottom, lblDescription.Right, lblNewImageSize.Top);
				checked{e.Graphics.DrawLine(penFrame, lblDescription.Right - 1, lblDescription.Bottom + 1, lblDescription.Right - 1, lblNewImageSize.Top - 1);}
			}
			catch (Exception ex)
			{
				GlobalFile.WriteToErrorLog(ex.ToString());
			}
			finally
			{
				// The pens are disposed even when drawing fails.
				if (penFrame is object)
				{
					penFrame.Dispose();
					penFrame = null;
				}
				if (penShadow is object)
				{
					penShadow.Dispose();
					penShadow = null;
				}
			}
		}
	}
}
