/*
 * Shows one symbol image file in a single reusable window. getInstance hands out the live
 * instance, or builds a new one once the old one was disposed. Callers set Filename, which loads
 * the file, sizes the picture box and window by file type, sets the caption and starts a 15-second
 * timer that keeps bringing the window forward. GIF and WMF files appear through PictureBox1.
 * Other formats load as its BackgroundImage and, unless ShowOriginalSize is set, the Paint handler
 * draws them onto the form, scaled to the client area with nearest-neighbour sampling. Form state
 * is saved on close and restored on load through GlobalFile.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.IO;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace ValvoTra
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public partial class frmSymbolPreview : System.Windows.Forms.Form
    {

        /// <summary>
        /// Handlers are attached before InitializeComponent runs, so changes made there, such as
        /// setting ClientSize, already reach frmSymbolPreview_Resize.
        /// </summary>
        public frmSymbolPreview()
        {
            FormClosed += new System.Windows.Forms.FormClosedEventHandler(frmSymbolPreview_FormClosed);
            Load += new System.EventHandler(frmSymbolPreview_Load);
            Paint += new System.Windows.Forms.PaintEventHandler(frmSymbolPreview_Paint);
            Resize += new System.EventHandler(frmSymbolPreview_Resize);
            ResizeEnd += new System.EventHandler(frmSymbolPreview_ResizeEnd);
            InitializeComponent();
        }

        // UserForm overrides dispose to clean up the component list.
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

        // Required by the Windows Form Designer
        private System.ComponentModel.IContainer components;

        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.
        // Do not modify it using the code editor.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(frmSymbolPreview));
            PictureBox1 = new System.Windows.Forms.PictureBox();
            Timer1 = new System.Windows.Forms.Timer(components);
            Label1 = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)PictureBox1).BeginInit();
            SuspendLayout();
            // 
            // PictureBox1
            // 
            PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
            PictureBox1.Location = new System.Drawing.Point(0, 20);
            PictureBox1.Name = "PictureBox1";
            PictureBox1.Size = new System.Drawing.Size(253, 181);
            PictureBox1.TabIndex = 0;
            PictureBox1.TabStop = false;
            PictureBox1.Visible = false;
            // 
            // Timer1
            // 
            Timer1.Interval = 15000;
            // 
            // Label1
            // 
            Label1.AutoSize = true;
            Label1.Location = new System.Drawing.Point(1, 1);
            Label1.Name = "Label1";
            Label1.Size = new System.Drawing.Size(39, 13);
            Label1.TabIndex = 1;
            Label1.Text = "Label1";
            // 
            // frmSymbolPreview
            // 
            AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            ClientSize = new System.Drawing.Size(260, 209);
            Controls.Add(Label1);
            Controls.Add(PictureBox1);
            Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "frmSymbolPreview";
            Text = "frmSymbolPreview";
            ((System.ComponentModel.ISupportInitialize)PictureBox1).EndInit();
            ResumeLayout(false);
            PerformLayout();
        }

        internal virtual PictureBox PictureBox1
        {
            get
            {
                return _PictureBox1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _PictureBox1 = value;
            }
        }

        private PictureBox _PictureBox1;
        internal virtual Timer Timer1
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Timer1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // Replacing the timer moves the Tick handler from the old instance to the new one;
                // InitializeComponent assigns through this property, which is how Timer1_Tick gets
                // attached. Removal works with a freshly built delegate because delegates for the
                // same method on the same target compare equal.
                EventHandler EventHandler = new EventHandler(Timer1_Tick);
                if (_Timer1 != null)
                {
                    _Timer1.Tick -= EventHandler;
                }

                _Timer1 = value;
                if (_Timer1 != null)
                {
                    _Timer1.Tick += EventHandler;
                }
            }
        }

        private Timer _Timer1;
        internal virtual Label Label1
        {
            get
            {
                return _Label1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _Label1 = value;
            }
        }

        private Label _Label1;
        /// <summary>
        /// When true, Filename shows the image at its own size in PictureBox1 and the Paint handler
        /// draws nothing.
        /// </summary>
        private bool p_ShowOriginalSize;
        /// <summary>
        /// Bitmap that PaintBitmap cached for _lastBitmapFilename; it is reloaded only when the
        /// name changes.
        /// </summary>
        private Bitmap bmp;
        public bool ShowOriginalSize
        {
            get
            {
                return p_ShowOriginalSize;
            }

            set
            {
                p_ShowOriginalSize = value;
            }
        }

        public string Filename
        {
            // Returns the window caption rather than a stored path. The setter writes the file
            // path there, and in original-size mode it appends the image size.
            get
            {
                return Text;
            }

            set
            {
                // Setting the same name again does nothing, because the name is first compared
                // case-sensitively with _lastFilename. The stored name is updated before the
                // existence check, so a missing file is not tried again until a different name has
                // been set in between.
                if (Operators.CompareString(_lastFilename, value, false) != 0)
                {
                    _lastFilename = value;
                    if (File.Exists(value))
                    {
                        // PictureBox1 starts 2 pixels below the label: a label at top 1 with
                        // height 13 puts the box at top 16. Both image slots are cleared before
                        // loading.
                        PictureBox1.Left = 0;
                        PictureBox1.Top = checked(Label1.Top + Label1.Height + 2);
                        PictureBox1.Image = null;
                        PictureBox1.BackgroundImage = null;
                        // Original-size mode sizes the box to the image and puts the path and size
                        // in the caption. The return skips the timer, BringToFront and Invalidate
                        // at the end.
                        if (ShowOriginalSize)
                        {
                            PictureBox1.Image = Image.FromFile(value);
                            PictureBox1.Width = PictureBox1.Image.Width;
                            PictureBox1.Height = PictureBox1.Image.Height;
                            Text = value + "   " + (Conversions.ToString(PictureBox1.Image.Width) + " x " + Conversions.ToString(PictureBox1.Image.Height));
                            PictureBox1.Visible = true;
                            Label1.Visible = false;
                            return;
                        }
                        else if (string.Compare(Path.GetExtension(value), ".gif", true) == 0)
                        {
                            // GIFs go into Image, where PictureBox1 renders them itself; the label
                            // then reads, for example, "GIF 32 x 32".
                            PictureBox1.Image = Image.FromFile(value);
                            PictureBox1.Width = PictureBox1.Image.Width;
                            PictureBox1.Height = PictureBox1.Image.Height;
                            Label1.Text = "GIF " + Conversions.ToString(PictureBox1.Image.Width) + " x " + Conversions.ToString(PictureBox1.Image.Height);
                            PictureBox1.Visible = true;
                        }
                        else
                        {
                            // Other formats load into BackgroundImage. PNG and BMP hide the box so
                            // that only the Paint handler's scaled drawing shows, while WMF is
                            // made visible and stretched further down.
                            PictureBox1.BackgroundImage = Image.FromFile(value);
                            Label1.Text = "";
                            if (string.Compare(Path.GetExtension(value), ".png", true) == 0)
                            {
                                Label1.Text = "PNG ";
                                PictureBox1.Visible = false;
                            }

                            if (string.Compare(Path.GetExtension(value), ".bmp", true) == 0)
                            {
                                Label1.Text = "BMP ";
                                PictureBox1.Visible = false;
                            }

                            if (string.Compare(Path.GetExtension(value), ".wmf", true) == 0)
                            {
                                Label1.Text = "WMF ";
                            }

                            // The label reads, for example, "PNG 400 x 200"; an extension matched
                            // by none of the checks gets no prefix.
                            Label1.Text = Label1.Text + Conversions.ToString(PictureBox1.BackgroundImage.Width) + " x " + Conversions.ToString(PictureBox1.BackgroundImage.Height);
                            int w = PictureBox1.BackgroundImage.Width;
                            int h = PictureBox1.BackgroundImage.Height;
                            // ratio is width over height and drives both enlargements. An image of
                            // 400 x 200 (ratio 2) in a 260 x 209 client area widens it to 400 and
                            // sets the height to 200 plus a 13-pixel label, giving 213. The next
                            // check compares 200 with 213 + 13 and leaves the size alone.
                            var ratio = (double)w / (double)h;
                            if (PictureBox1.BackgroundImage.Width > ClientSize.Width)
                            {
                                Size clientSize = ClientSize;
                                clientSize.Width = PictureBox1.BackgroundImage.Width;
                                clientSize.Height = checked((int)Math.Round(clientSize.Width / ratio));
                                clientSize.Height = checked(clientSize.Height + Label1.Height);
                                ClientSize = clientSize;
                            }

                            // A tall image, such as 100 x 300 (ratio 1/3) in the default 260 x 209
                            // area, passes the width test unchanged but exceeds 209 + 13, so the
                            // client area becomes 100 x 313.
                            if (PictureBox1.BackgroundImage.Height > checked(ClientSize.Height + Label1.Height))
                            {
                                Size clientSize = ClientSize;
                                clientSize.Height = PictureBox1.BackgroundImage.Height;
                                clientSize.Height = checked(clientSize.Height + Label1.Height);
                                clientSize.Width = checked((int)Math.Round(PictureBox1.BackgroundImage.Height * ratio));
                                ClientSize = clientSize;
                            }

                            if (string.Compare(Path.GetExtension(value), ".wmf", true) == 0)
                            {
                                // For a WMF wider or taller than 800, the client area is reset
                                // with one side set to 800 and the other side derived from ratio.
                                if (PictureBox1.BackgroundImage.Width > 800 || PictureBox1.BackgroundImage.Height > 800)
                                {
                                    Size clientSize = ClientSize;
                                    if (PictureBox1.BackgroundImage.Width > 800)
                                    {
                                        clientSize.Width = 800;
                                        clientSize.Height = checked((int)Math.Round(800d * ratio));
                                    }
                                    else
                                    {
                                        clientSize.Width = checked((int)Math.Round(800d * ratio));
                                        clientSize.Height = 800;
                                    }

                                    ClientSize = clientSize;
                                }
                            }

                            // Every WMF is stretched to 800 on its longer side: 1000 x 500 gives
                            // an 800 x 400 box, and 500 x 1000 gives a 400 x 800 box. The outer
                            // window is then set 10 wider and 58 taller than the box, replacing
                            // the client sizes chosen above.
                            if (string.Compare(Path.GetExtension(value), ".wmf", true) == 0)
                            {
                                PictureBox1.BackgroundImageLayout = ImageLayout.Stretch;
                                if (w > h)
                                {
                                    PictureBox1.Width = 800;
                                    PictureBox1.Height = (int)Math.Round(800d / ratio);
                                }
                                else
                                {
                                    PictureBox1.Height = 800;
                                    PictureBox1.Width = (int)Math.Round(800d * ratio);
                                }

                                PictureBox1.Visible = true;
                                Width = checked(PictureBox1.Width + 10);
                                Height = checked(PictureBox1.Height + 58);
                            }
                        }

                        Text = value;
                        // With the timer running, Timer1_Tick brings the window forward every 15
                        // seconds until the form closes. Invalidate makes the Paint handler draw
                        // the newly loaded file.
                        Timer1.Enabled = true;
                        BringToFront();
                        Invalidate();
                    }
                }
            }
        }

        /// <summary>
        /// Draws the file stretched into the rectangle x, y, w, h. The bitmap is loaded once per
        /// distinct file name and kept in bmp, so repaints after a resize reuse it.
        /// Nearest-neighbour sampling with a half-pixel offset keeps enlarged pixels as hard-edged
        /// blocks. Both modes are reset afterwards because goff is the paint event's Graphics.
        /// </summary>
        private void PaintBitmap(string Filename, Graphics goff, int x, int y, int w, int h)
        {
            if (!File.Exists(Filename))
            {
                return;
            }

            if (Operators.CompareString(_lastBitmapFilename, Filename, false) != 0)
            {
                bmp = (Bitmap)Image.FromFile(Filename);
                _lastBitmapFilename = Filename;
            }

            if (bmp == null)
            {
                return;
            }

            // An ImageAttributes with no settings applies no colour adjustment; it only fills this
            // DrawImage overload's parameter.
            var NoScale = new ImageAttributes();
            goff.SmoothingMode = SmoothingMode.None;
            goff.PixelOffsetMode = PixelOffsetMode.Half;
            goff.InterpolationMode = InterpolationMode.NearestNeighbor;
            goff.DrawImage(bmp, new Rectangle(x, y, w, h), 0, 0, bmp.Width, bmp.Height, GraphicsUnit.Pixel, NoScale);
            goff.PixelOffsetMode = PixelOffsetMode.Default;
            goff.InterpolationMode = InterpolationMode.Default;
        }


        // find or create a form instance
        private static frmSymbolPreview CurrentInstance;

        /// <summary>
        /// Returns the same window while it is alive. A form shown with Show is disposed when it
        /// closes, so the next call after closing creates a fresh instance, which restores its
        /// saved state on Load.
        /// </summary>
        public static frmSymbolPreview getInstance()
        {

            // see if there is an old instance lying around
            if (CurrentInstance != null)
            {

                // possibly an old instance
                if (!CurrentInstance.IsDisposed)
                {

                    // if we still have a valid instance, return it
                    return CurrentInstance;
                }
            }

            // if not, create a new instance and return it
            CurrentInstance = new frmSymbolPreview();
            return CurrentInstance;
        }

        private void frmSymbolPreview_FormClosed(object sender, System.Windows.Forms.FormClosedEventArgs e)
        {
            // The timer is stopped first, so no further Tick raises the closing window.
            Timer1.Enabled = false;
            GlobalFile.SaveFormState(this);
        }

        private void frmSymbolPreview_Load(object sender, EventArgs e)
        {
            GlobalFile.LoadFormState(this);
        }

        private void Timer1_Tick(object sender, EventArgs e)
        {
            BringToFront();
        }

        private void frmSymbolPreview_Paint(object sender, PaintEventArgs e)
        {
            // Draws only formats other than GIF and WMF, which PictureBox1 displays, and only
            // outside original-size mode. The target starts 3 pixels below the label and leaves 2
            // pixels on the right: a 400 x 213 client area with a 13-pixel label gives a rectangle
            // at (0, 16) of 398 x 197.
            if (string.Compare(Path.GetExtension(Filename), ".gif", true) != 0)
            {
                if (string.Compare(Path.GetExtension(Filename), ".wmf", true) != 0)
                {
                    if (!ShowOriginalSize)
                    {
                        PaintBitmap(Filename, e.Graphics, 0, Label1.Height + 3, checked(ClientSize.Width - 2), checked(ClientSize.Height - Label1.Height - 3));
                    }
                }
            }
        }

        private void frmSymbolPreview_Resize(object sender, EventArgs e)
        {
            // Repaints on every resize so the scaled bitmap follows the new client size.
            Invalidate();
        }

        private void frmSymbolPreview_ResizeEnd(object sender, EventArgs e)
        {
        }

        private string _lastFilename = "";
        private string _lastBitmapFilename;
    }

}
