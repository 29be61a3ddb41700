namespace ValvoTra
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    partial class frmLannetecForm
    {
        // Form overrides dispose to clean up the component list.
        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components is object)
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
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(frmLannetecForm));
            PictureBox1 = new System.Windows.Forms.PictureBox();
            lblMouse = new System.Windows.Forms.Label();
            ToolTip = new System.Windows.Forms.ToolTip(components);
            ToolTip1 = new System.Windows.Forms.ToolTip(components);
            ctxType = new System.Windows.Forms.ContextMenuStrip(components);
            mnuText = new System.Windows.Forms.ToolStripMenuItem();
            mnuBitmap = new System.Windows.Forms.ToolStripMenuItem();
            mnuMeldung1 = new System.Windows.Forms.ToolStripMenuItem();
            mnuMeldung2 = new System.Windows.Forms.ToolStripMenuItem();
            mnuShape = new System.Windows.Forms.ToolStripMenuItem();
            mnuTrend = new System.Windows.Forms.ToolStripMenuItem();
            mnuBalken = new System.Windows.Forms.ToolStripMenuItem();
            mnuCodeTable = new System.Windows.Forms.ToolStripMenuItem();
            mnuKreiszeiger = new System.Windows.Forms.ToolStripMenuItem();
            mnuMeldungsSchalter = new System.Windows.Forms.ToolStripMenuItem();
            mnuVarInt = new System.Windows.Forms.ToolStripMenuItem();
            mnuDynMeldung = new System.Windows.Forms.ToolStripMenuItem();
            mnuGA_Taste = new System.Windows.Forms.ToolStripMenuItem();
            mnuProgressbar = new System.Windows.Forms.ToolStripMenuItem();
            MnuDynBitmap = new System.Windows.Forms.ToolStripMenuItem();
            mnuSpinGadget = new System.Windows.Forms.ToolStripMenuItem();
            mnuListbox = new System.Windows.Forms.ToolStripMenuItem();
            mnuAlarmSumme = new System.Windows.Forms.ToolStripMenuItem();
            mnuDrehMagnet = new System.Windows.Forms.ToolStripMenuItem();
            mnuMultiStateText = new System.Windows.Forms.ToolStripMenuItem();
            mnuMultiStateBitmap = new System.Windows.Forms.ToolStripMenuItem();
            mnuIndexSymbol = new System.Windows.Forms.ToolStripMenuItem();
            mnuThemedBitmap = new System.Windows.Forms.ToolStripMenuItem();
            mnuThemedText = new System.Windows.Forms.ToolStripMenuItem();
            mnuAddFeld = new System.Windows.Forms.ToolStripMenuItem();
            mnuDelFeld = new System.Windows.Forms.ToolStripMenuItem();
            mnu3DRahmen = new System.Windows.Forms.ToolStripMenuItem();
            mnuRahmenLokal = new System.Windows.Forms.ToolStripMenuItem();
            mnuRahmenGlobal = new System.Windows.Forms.ToolStripMenuItem();
            mnuRahmenRunden = new System.Windows.Forms.ToolStripMenuItem();
            mnuRahmenEckig = new System.Windows.Forms.ToolStripMenuItem();
            mnuVertZentrieren = new System.Windows.Forms.ToolStripMenuItem();
            mnuHoriZentrieren = new System.Windows.Forms.ToolStripMenuItem();
            ToolStripMenuItem1 = new System.Windows.Forms.ToolStripSeparator();
            mnuText_Vorwaerts = new System.Windows.Forms.ToolStripMenuItem();
            mnuText_Rueckwaerts = new System.Windows.Forms.ToolStripMenuItem();
            mnuText_Untereinander = new System.Windows.Forms.ToolStripMenuItem();
            mnuText_Array = new System.Windows.Forms.ToolStripMenuItem();
            mnuBitmap_Vorwaerts = new System.Windows.Forms.ToolStripMenuItem();
            mnuBitmap_Rueckwaerts = new System.Windows.Forms.ToolStripMenuItem();
            mnuBitmap_NachBinCode = new System.Windows.Forms.ToolStripMenuItem();
            mnuBitmap_NachBCD = new System.Windows.Forms.ToolStripMenuItem();
            mnuBitmap_Untereinander = new System.Windows.Forms.ToolStripMenuItem();
            mnuBitmap_Quersumme = new System.Windows.Forms.ToolStripMenuItem();
            mnuBitmap_BinCode = new System.Windows.Forms.ToolStripMenuItem();
            mnuBitmap_BCD = new System.Windows.Forms.ToolStripMenuItem();
            mnuBitmap_Array = new System.Windows.Forms.ToolStripMenuItem();
            cmdReload = new System.Windows.Forms.Timer(components);
            cmdInvalidate = new System.Windows.Forms.Timer(components);
            cmdClickHold = new System.Windows.Forms.Timer(components);
            tmrAbfrage = new System.Windows.Forms.Timer(components);
            tmrSchreiben = new System.Windows.Forms.Timer(components);
            tmrAlarmsummenFenster = new System.Windows.Forms.Timer(components);
            ctxType.SuspendLayout();
            SuspendLayout();
            // 
            // PictureBox1
            // 
            PictureBox1.BackColor = System.Drawing.Color.Transparent;
            PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            PictureBox1.Location = new System.Drawing.Point(418, 150);
            PictureBox1.Name = "PictureBox1";
            PictureBox1.Size = new System.Drawing.Size(3601, 2935);
            PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
            PictureBox1.TabIndex = 0;
            PictureBox1.TabStop = false;
            // 
            // lblMouse
            // 
            lblMouse.BackColor = System.Drawing.Color.Transparent;
            lblMouse.Location = new System.Drawing.Point(4052, 150);
            lblMouse.Name = "lblMouse";
            lblMouse.RightToLeft = System.Windows.Forms.RightToLeft.No;
            lblMouse.Size = new System.Drawing.Size(304, 217);
            lblMouse.TabIndex = 1;
            // 
            // ToolTip
            // 
            ToolTip.AutomaticDelay = 0;
            ToolTip.AutoPopDelay = 10000;
            ToolTip.InitialDelay = 0;
            ToolTip.IsBalloon = true;
            ToolTip.ReshowDelay = 100;
            ToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info;
            // 
            // ToolTip1
            // 
            ToolTip1.Tag = "";
            ToolTip1.ToolTipTitle = "Debug-Infos";
            // 
            // ctxType
            // 
            ctxType.ImageScalingSize = new System.Drawing.Size(24, 24);
            ctxType.Items.AddRange(new System.Windows.Forms.ToolStripItem[] { mnuText, mnuBitmap, mnuShape, mnuTrend, mnuBalken, mnuCodeTable, mnuKreiszeiger, mnuMeldungsSchalter, mnuVarInt, mnuDynMeldung, mnuGA_Taste, mnuProgressbar, MnuDynBitmap, mnuSpinGadget, mnuListbox, mnuAlarmSumme, mnuDrehMagnet, mnuMultiStateText, mnuMultiStateBitmap, mnuIndexSymbol, mnuThemedBitmap, mnuThemedText, mnuAddFeld, mnuDelFeld, mnu3DRahmen, mnuVertZentrieren, mnuHoriZentrieren, ToolStripMenuItem1, mnuText_Vorwaerts, mnuText_Rueckwaerts, mnuText_Untereinander, mnuText_Array, mnuBitmap_Vorwaerts, mnuBitmap_Rueckwaerts, mnuBitmap_NachBinCode, mnuBitmap_NachBCD, mnuBitmap_Untereinander, mnuBitmap_Quersumme, mnuBitmap_BinCode, mnuBitmap_BCD, mnuBitmap_Array });
            ctxType.Name = "ctxType";
            ctxType.Size = new System.Drawing.Size(222, 966);
            // 
            // mnuText
            // 
            resources.ApplyResources(mnuText, "mnuText");
            mnuText.Name = "mnuText";
            // 
            // mnuBitmap
            // 
            mnuBitmap.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] { mnuMeldung1, mnuMeldung2 });
            resources.ApplyResources(mnuBitmap, "mnuBitmap");
            mnuBitmap.Name = "mnuBitmap";
            // 
            // mnuMeldung1
            // 
            resources.ApplyResources(mnuMeldung1, "mnuMeldung1");
            mnuMeldung1.Name = "mnuMeldung1";
            // 
            // mnuMeldung2
            // 
            resources.ApplyResources(mnuMeldung2, "mnuMeldung2");
            mnuMeldung2.Name = "mnuMeldung2";
            // 
            // mnuShape
            // 
            resources.ApplyResources(mnuShape, "mnuShape");
            mnuShape.Name = "mnuShape";
            // 
            // mnuTrend
            // 
            resources.ApplyResources(mnuTrend, "mnuTrend");
            mnuTrend.Name = "mnuTrend";
            // 
            // mnuBalken
            // 
            resources.ApplyResources(mnuBalken, "mnuBalken");
            mnuBalken.Name = "mnuBalken";
            // 
            // mnuCodeTable
            // 
            resources.ApplyResources(mnuCodeTable, "mnuCodeTable");
            mnuCodeTable.Name = "mnuCodeTable";
            // 
            // mnuKreiszeiger
            // 
            resources.ApplyResources(mnuKreiszeiger, "mnuKreiszeiger");
            mnuKreiszeiger.Name = "mnuKreiszeiger";
            // 
            // mnuMeldungsSchalter
            // 
            resources.ApplyResources(mnuMeldungsSchalter, "mnuMeldungsSchalter");
            mnuMeldungsSchalter.Name = "mnuMeldungsSchalter";
            // 
            // mnuVarInt
            // 
            resources.ApplyResources(mnuVarInt, "mnuVarInt");
            mnuVarInt.Name = "mnuVarInt";
            // 
            // mnuDynMeldung
            // 
            resources.ApplyResources(mnuDynMeldung, "mnuDynMeldung");
            mnuDynMeldung.Name = "mnuDynMeldung";
            // 
            // mnuGA_Taste
            // 
            resources.ApplyResources(mnuGA_Taste, "mnuGA_Taste");
            mnuGA_Taste.Name = "mnuGA_Taste";
            // 
            // mnuProgressbar
            // 
            resources.ApplyResources(mnuProgressbar, "mnuProgressbar");
            mnuProgressbar.Name = "mnuProgressbar";
            // 
            // MnuDynBitmap
            // 
            resources.ApplyResources(MnuDynBitmap, "MnuDynBitmap");
            MnuDynBitmap.Name = "MnuDynBitmap";
            // 
            // mnuSpinGadget
            // 
            resources.ApplyResources(mnuSpinGadget, "mnuSpinGadget");
            mnuSpinGadget.Name = "mnuSpinGadget";
            // 
            // mnuListbox
            // 
            resources.ApplyResources(mnuListbox, "mnuListbox");
            mnuListbox.Name = "mnuListbox";
            // 
            // mnuAlarmSumme
            // 
            resources.ApplyResources(mnuAlarmSumme, "mnuAlarmSumme");
            mnuAlarmSumme.Name = "mnuAlarmSumme";
            // 
            // mnuDrehMagnet
            // 
            resources.ApplyResources(mnuDrehMagnet, "mnuDrehMagnet");
            mnuDrehMagnet.Name = "mnuDrehMagnet";
            // 
            // mnuMultiStateText
            // 
            resources.ApplyResources(mnuMultiStateText, "mnuMultiStateText");
            mnuMultiStateText.Name = "mnuMultiStateText";
            // 
            // mnuMultiStateBitmap
            // 
            resources.ApplyResources(mnuMultiStateBitmap, "mnuMultiStateBitmap");
            mnuMultiStateBitmap.Name = "mnuMultiStateBitmap";
            // 
            // mnuIndexSymbol
            // 
            resources.ApplyResources(mnuIndexSymbol, "mnuIndexSymbol");
            mnuIndexSymbol.Name = "mnuIndexSymbol";
            // 
            // mnuThemedBitmap
            // 
            resources.ApplyResources(mnuThemedBitmap, "mnuThemedBitmap");
            mnuThemedBitmap.Name = "mnuThemedBitmap";
            // 
            // mnuThemedText
            // 
            resources.ApplyResources(mnuThemedText, "mnuThemedText");
            mnuThemedText.Name = "mnuThemedText";
            // 
            // mnuAddFeld
            // 
            resources.ApplyResources(mnuAddFeld, "mnuAddFeld");
            mnuAddFeld.Name = "mnuAddFeld";
            // 
            // mnuDelFeld
            // 
            resources.ApplyResources(mnuDelFeld, "mnuDelFeld");
            mnuDelFeld.Name = "mnuDelFeld";
            // 
            // mnu3DRahmen
            // 
            mnu3DRahmen.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] { mnuRahmenLokal, mnuRahmenGlobal, mnuRahmenRunden, mnuRahmenEckig });
            resources.ApplyResources(mnu3DRahmen, "mnu3DRahmen");
            mnu3DRahmen.Name = "mnu3DRahmen";
            // 
            // mnuRahmenLokal
            // 
            resources.ApplyResources(mnuRahmenLokal, "mnuRahmenLokal");
            mnuRahmenLokal.Name = "mnuRahmenLokal";
            // 
            // mnuRahmenGlobal
            // 
            resources.ApplyResources(mnuRahmenGlobal, "mnuRahmenGlobal");
            mnuRahmenGlobal.Name = "mnuRahmenGlobal";
            // 
            // mnuRahmenRunden
            // 
            resources.ApplyResources(mnuRahmenRunden, "mnuRahmenRunden");
            mnuRahmenRunden.Name = "mnuRahmenRunden";
            // 
            // mnuRahmenEckig
            // 
            resources.ApplyResources(mnuRahmenEckig, "mnuRahmenEckig");
            mnuRahmenEckig.Name = "mnuRahmenEckig";
            // 
            // mnuVertZentrieren
            // 
            resources.ApplyResources(mnuVertZentrieren, "mnuVertZentrieren");
            mnuVertZentrieren.Name = "mnuVertZentrieren";
            // 
            // mnuHoriZentrieren
            // 
            resources.ApplyResources(mnuHoriZentrieren, "mnuHoriZentrieren");
            mnuHoriZentrieren.Name = "mnuHoriZentrieren";
            // 
            // ToolStripMenuItem1
            // 
            ToolStripMenuItem1.Name = "ToolStripMenuItem1";
            resources.ApplyResources(ToolStripMenuItem1, "ToolStripMenuItem1");
            // 
            // mnuText_Vorwaerts
            // 
            resources.ApplyResources(mnuText_Vorwaerts, "mnuText_Vorwaerts");
            mnuText_Vorwaerts.Name = "mnuText_Vorwaerts";
            // 
            // mnuText_Rueckwaerts
            // 
            resources.ApplyResources(mnuText_Rueckwaerts, "mnuText_Rueckwaerts");
            mnuText_Rueckwaerts.Name = "mnuText_Rueckwaerts";
            // 
            // mnuText_Untereinander
            // 
            resources.ApplyResources(mnuText_Untereinander, "mnuText_Untereinander");
            mnuText_Untereinander.Name = "mnuText_Untereinander";
            // 
            // mnuText_Array
            // 
            resources.ApplyResources(mnuText_Array, "mnuText_Array");
            mnuText_Array.Name = "mnuText_Array";
            // 
            // mnuBitmap_Vorwaerts
            // 
            resources.ApplyResources(mnuBitmap_Vorwaerts, "mnuBitmap_Vorwaerts");
            mnuBitmap_Vorwaerts.Name = "mnuBitmap_Vorwaerts";
            // 
            // mnuBitmap_Rueckwaerts
            // 
            resources.ApplyResources(mnuBitmap_Rueckwaerts, "mnuBitmap_Rueckwaerts");
            mnuBitmap_Rueckwaerts.Name = "mnuBitmap_Rueckwaerts";
            // 
            // mnuBitmap_NachBinCode
            // 
            resources.ApplyResources(mnuBitmap_NachBinCode, "mnuBitmap_NachBinCode");
            mnuBitmap_NachBinCode.Name = "mnuBitmap_NachBinCode";
            // 
            // mnuBitmap_NachBCD
            // 
            resources.ApplyResources(mnuBitmap_NachBCD, "mnuBitmap_NachBCD");
            mnuBitmap_NachBCD.Name = "mnuBitmap_NachBCD";
            // 
            // mnuBitmap_Untereinander
            // 
            resources.ApplyResources(mnuBitmap_Untereinander, "mnuBitmap_Untereinander");
            mnuBitmap_Untereinander.Name = "mnuBitmap_Untereinander";
            // 
            // mnuBitmap_Quersumme
            // 
            resources.ApplyResources(mnuBitmap_Quersumme, "mnuBitmap_Quersumme");
            mnuBitmap_Quersumme.Name = "mnuBitmap_Quersumme";
            // 
            // mnuBitmap_BinCode
            // 
            resources.ApplyResources(mnuBitmap_BinCode, "mnuBitmap_BinCode");
            mnuBitmap_BinCode.Name = "mnuBitmap_BinCode";
            // 
            // mnuBitmap_BCD
            // 
            resources.ApplyResources(mnuBitmap_BCD, "mnuBitmap_BCD");
            mnuBitmap_BCD.Name = "mnuBitmap_BCD";
            // 
            // mnuBitmap_Array
            // 
            resources.ApplyResources(mnuBitmap_Array, "mnuBitmap_Array");
            mnuBitmap_Array.Name = "mnuBitmap_Array";
            // 
            // cmdReload
            // 
            cmdReload.Interval = 200;
            // 
            // cmdClickHold
            // 
            cmdClickHold.Interval = 500;
            // 
            // tmrAbfrage
            // 
            tmrAbfrage.Enabled = true;
            tmrAbfrage.Interval = 50;
            // 
            // tmrSchreiben
            // 
            tmrSchreiben.Interval = 10;
            // 
            // tmrAlarmsummenFenster
            // 
            tmrAlarmsummenFenster.Interval = 250;
            // 
            // frmLannetecForm
            // 
            resources.ApplyResources(this, "$this");
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            BackColor = System.Drawing.SystemColors.Control;
            Controls.Add(PictureBox1);
            Controls.Add(lblMouse);
            Cursor = System.Windows.Forms.Cursors.Arrow;
            ForeColor = System.Drawing.Color.Black;
            Icon = Properties.Resources.Sonne;
            Location = new System.Drawing.Point(3, 21);
            MinimizeBox = false;
            Name = "frmLannetecForm";
            ctxType.ResumeLayout(false);
            ResumeLayout(false);
        }
        internal System.Windows.Forms.PictureBox PictureBox1;
        internal System.Windows.Forms.Label lblMouse;
        internal System.Windows.Forms.ToolTip ToolTip;
        internal System.Windows.Forms.ToolTip ToolTip1;
        internal System.Windows.Forms.ContextMenuStrip ctxType;
        internal System.Windows.Forms.ToolStripMenuItem mnuBitmap;
        internal System.Windows.Forms.ToolStripMenuItem mnuMeldung1;
        internal System.Windows.Forms.ToolStripMenuItem mnuMeldung2;
        internal System.Windows.Forms.ToolStripMenuItem mnuText;
        internal System.Windows.Forms.ToolStripMenuItem mnuTrend;
        internal System.Windows.Forms.ToolStripMenuItem mnuBalken;
        internal System.Windows.Forms.ToolStripMenuItem mnuCodeTable;
        internal System.Windows.Forms.ToolStripMenuItem mnuShape;
        internal System.Windows.Forms.ToolStripMenuItem mnuKreiszeiger;
        internal System.Windows.Forms.ToolStripMenuItem mnuMeldungsSchalter;
        internal System.Windows.Forms.ToolStripMenuItem mnuVarInt;
        internal System.Windows.Forms.ToolStripMenuItem mnuDynMeldung;
        internal System.Windows.Forms.ToolStripMenuItem mnuGA_Taste;
        internal System.Windows.Forms.ToolStripMenuItem mnuProgressbar;
        internal System.Windows.Forms.ToolStripMenuItem MnuDynBitmap;
        internal System.Windows.Forms.ToolStripMenuItem mnuSpinGadget;
        internal System.Windows.Forms.ToolStripMenuItem mnuListbox;
        internal System.Windows.Forms.ToolStripMenuItem mnuAlarmSumme;
        internal System.Windows.Forms.ToolStripMenuItem mnuDrehMagnet;
        internal System.Windows.Forms.ToolStripMenuItem mnuMultiStateText;
        internal System.Windows.Forms.ToolStripMenuItem mnuMultiStateBitmap;
        internal System.Windows.Forms.ToolStripMenuItem mnuIndexSymbol;
        internal System.Windows.Forms.ToolStripMenuItem mnuThemedBitmap;
        internal System.Windows.Forms.ToolStripMenuItem mnuThemedText;
        internal System.Windows.Forms.ToolStripMenuItem mnuAddFeld;
        internal System.Windows.Forms.ToolStripMenuItem mnuDelFeld;
        internal System.Windows.Forms.ToolStripMenuItem mnu3DRahmen;
        internal System.Windows.Forms.ToolStripMenuItem mnuRahmenLokal;
        internal System.Windows.Forms.ToolStripMenuItem mnuRahmenGlobal;
        internal System.Windows.Forms.ToolStripMenuItem mnuRahmenRunden;
        internal System.Windows.Forms.ToolStripMenuItem mnuRahmenEckig;
        internal System.Windows.Forms.ToolStripMenuItem mnuVertZentrieren;
        internal System.Windows.Forms.ToolStripMenuItem mnuHoriZentrieren;
        internal System.Windows.Forms.ToolStripSeparator ToolStripMenuItem1;
        internal System.Windows.Forms.ToolStripMenuItem mnuText_Vorwaerts;
        internal System.Windows.Forms.ToolStripMenuItem mnuText_Rueckwaerts;
        internal System.Windows.Forms.ToolStripMenuItem mnuText_Untereinander;
        internal System.Windows.Forms.ToolStripMenuItem mnuText_Array;
        internal System.Windows.Forms.ToolStripMenuItem mnuBitmap_Vorwaerts;
        internal System.Windows.Forms.ToolStripMenuItem mnuBitmap_Rueckwaerts;
        internal System.Windows.Forms.ToolStripMenuItem mnuBitmap_NachBinCode;
        internal System.Windows.Forms.ToolStripMenuItem mnuBitmap_NachBCD;
        internal System.Windows.Forms.ToolStripMenuItem mnuBitmap_Untereinander;
        internal System.Windows.Forms.ToolStripMenuItem mnuBitmap_Quersumme;
        internal System.Windows.Forms.ToolStripMenuItem mnuBitmap_BinCode;
        internal System.Windows.Forms.ToolStripMenuItem mnuBitmap_BCD;
        internal System.Windows.Forms.ToolStripMenuItem mnuBitmap_Array;
        internal System.Windows.Forms.Timer cmdReload;
        internal System.Windows.Forms.Timer cmdInvalidate;
        internal System.Windows.Forms.Timer cmdClickHold;
        internal System.Windows.Forms.Timer tmrAbfrage;
        internal System.Windows.Forms.Timer tmrSchreiben;
        internal System.Windows.Forms.Timer tmrAlarmsummenFenster;
    }
}
