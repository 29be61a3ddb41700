#pragma warning disable CS1591

namespace ValvoTra
{
    [Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public partial class frmToolBox : WeifenLuo.WinFormsUI.Docking.DockContent
    {

        // Form overrides dispose to clean up the component list.
        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            if (disposing && components is not null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        // Required by the Windows Form Designer

        private System.ComponentModel.IContainer components;

        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            var _Tab1 = new IP.Components.Toolbox.Tab();
            var _Item1 = new IP.Components.Toolbox.Item();
            var _Item2 = new IP.Components.Toolbox.Item();
            var _Item3 = new IP.Components.Toolbox.Item();
            var _Item4 = new IP.Components.Toolbox.Item();
            var _Item5 = new IP.Components.Toolbox.Item();
            var _Item6 = new IP.Components.Toolbox.Item();
            var _Item7 = new IP.Components.Toolbox.Item();
            var _Item8 = new IP.Components.Toolbox.Item();
            var _Item9 = new IP.Components.Toolbox.Item();
            var _Item10 = new IP.Components.Toolbox.Item();
            var _Item11 = new IP.Components.Toolbox.Item();
            var _Item12 = new IP.Components.Toolbox.Item();
            var _Tab3 = new IP.Components.Toolbox.Tab();
            var _Tab4 = new IP.Components.Toolbox.Tab();
            var _Item13 = new IP.Components.Toolbox.Item();
            var _Item14 = new IP.Components.Toolbox.Item();
            var _Item15 = new IP.Components.Toolbox.Item();
            var _Tab5 = new IP.Components.Toolbox.Tab();
            var _Item16 = new IP.Components.Toolbox.Item();
            var _Item17 = new IP.Components.Toolbox.Item();
            var _Item18 = new IP.Components.Toolbox.Item();
            var _Item19 = new IP.Components.Toolbox.Item();
            var _Item20 = new IP.Components.Toolbox.Item();
            var _Item21 = new IP.Components.Toolbox.Item();
            var _Item22 = new IP.Components.Toolbox.Item();
            var _Item23 = new IP.Components.Toolbox.Item();
            var _Tab6 = new IP.Components.Toolbox.Tab();
            var _Tab7 = new IP.Components.Toolbox.Tab();
            var _Item24 = new IP.Components.Toolbox.Item();
            var _Item25 = new IP.Components.Toolbox.Item();
            var _Item26 = new IP.Components.Toolbox.Item();
            var _Item27 = new IP.Components.Toolbox.Item();
            var _Item28 = new IP.Components.Toolbox.Item();
            var _Item29 = new IP.Components.Toolbox.Item();
            var _Item30 = new IP.Components.Toolbox.Item();
            var _Item31 = new IP.Components.Toolbox.Item();
            var _Item32 = new IP.Components.Toolbox.Item();
            var _Item33 = new IP.Components.Toolbox.Item();
            var _Item34 = new IP.Components.Toolbox.Item();
            var _Item35 = new IP.Components.Toolbox.Item();
            var _Item36 = new IP.Components.Toolbox.Item();
            var _Item37 = new IP.Components.Toolbox.Item();
            var _Item38 = new IP.Components.Toolbox.Item();
            Toolbox1 = new IP.Components.Toolbox(false);
            SuspendLayout();
            // 
            // Toolbox1
            // 
            Toolbox1.AllowDrop = true;
            Toolbox1.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            Toolbox1.BackColorGradientEnd = System.Drawing.Color.FromArgb(222, 222, 222);
            Toolbox1.BackColorGradientStart = System.Drawing.Color.FromArgb(222, 222, 222);
            Toolbox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
            _Tab1.AllowDelete = false;
            _Item1.Image = ValvoTra.My.Resources.Resources.Dezimal;
            _Item1.Tag = "*field_type_dezimal";
            _Item1.Text = "*field_type_dezimal";
            _Item1.Tooltip = "*fieldToolTip_dezimal";
            _Item2.Image = ValvoTra.My.Resources.Resources.Schalter;
            _Item2.Tag = "*field_type_schalter";
            _Item2.Text = "*field_type_schalter";
            _Item2.Tooltip = "*fieldToolTip_schalter";
            _Item3.Image = ValvoTra.My.Resources.Resources.Taster;
            _Item3.Tag = "*field_type_taster";
            _Item3.Text = "*field_type_taster";
            _Item3.Tooltip = "*fieldToolTip_taster";
            _Item4.Image = ValvoTra.My.Resources.Resources.Bitschalter;
            _Item4.Tag = "*field_type_bitschalter";
            _Item4.Text = "*field_type_bitschalter";
            _Item4.Tooltip = "*fieldToolTip_bitschalter";
            _Item5.Image = ValvoTra.My.Resources.Resources.Meldetext;
            _Item5.Tag = "*field_type_meldetext";
            _Item5.Text = "*field_type_meldetext";
            _Item5.Tooltip = "*fieldToolTip_meldetext";
            _Item6.Image = ValvoTra.My.Resources.Resources.Analog_Balken;
            _Item6.Tag = "*field_type_analogbalken";
            _Item6.Text = "*field_type_analogbalken";
            _Item6.Tooltip = "*fieldToolTip_analogbalken";
            _Item7.Image = ValvoTra.My.Resources.Resources.Zeit;
            _Item7.Tag = "*field_type_zeit";
            _Item7.Text = "*field_type_zeit";
            _Item7.Tooltip = "*fieldToolTip_zeit";
            _Item8.Image = ValvoTra.My.Resources.Resources.Datum;
            _Item8.Tag = "*field_type_datum";
            _Item8.Text = "*field_type_datum";
            _Item8.Tooltip = "*fieldToolTip_datum";
            _Item9.Image = ValvoTra.My.Resources.Resources.Zeitleiste_a_20;
            _Item9.Tag = "*field_Type_Timeline";
            _Item9.Text = "*field_Type_Timeline";
            _Item9.Tooltip = "*fieldToolTip_Timeline";
            _Item10.Image = ValvoTra.My.Resources.Resources.ASCII_Zeichenkette;
            _Item10.Tag = "*field_type_asciistring";
            _Item10.Text = "*field_type_asciistring";
            _Item10.Tooltip = "*fieldToolTip_asciistring";
            _Item11.Image = ValvoTra.My.Resources.Resources.Kreiszeiger;
            _Item11.Tag = "*field_type_kreiszeiger";
            _Item11.Text = "*field_type_kreiszeiger";
            _Item11.Tooltip = "*fieldToolTip_kreiszeiger";
            _Item12.Image = ValvoTra.My.Resources.Resources.Bezeichnung;
            _Item12.Tag = "*field_type_bezeichnung";
            _Item12.Text = "*field_type_bezeichnung";
            _Item12.Tooltip = "*fieldToolTip_bezeichnung";
            _Tab1.Items.AddRange(new IP.Components.Toolbox.Item[] { _Item1, _Item2, _Item3, _Item4, _Item5, _Item6, _Item7, _Item8, _Item9, _Item10, _Item11, _Item12 });
            _Tab1.Opened = true;
            _Tab1.Tag = "*field_LanneTecFields";
            _Tab1.Text = "*field_LanneTecFields";
            _Tab3.AllowDelete = false;
            _Item13.Image = ValvoTra.My.Resources.Resources.Rezept_Laden;
            _Item13.Tag = "*field_rezept_rezeptladen";
            _Item13.Text = "*field_rezept_rezeptladen";
            _Item13.Tooltip = "*fieldToolTip_rezeptladen";
            _Item14.Image = ValvoTra.My.Resources.Resources.Rezept_Speichern;
            _Item14.Tag = "*field_rezept_rezeptspeichern";
            _Item14.Text = "*field_rezept_rezeptspeichern";
            _Item14.Tooltip = "*fieldToolTip_rezeptspeichern";
            _Item15.Image = ValvoTra.My.Resources.Resources.Rezept_Löschen;
            _Item15.Tag = "*field_rezept_rezeptlöschen";
            _Item15.Text = "*field_rezept_rezeptlöschen";
            _Item15.Tooltip = "*fieldToolTip_rezeptlöschen";
            _Tab4.Items.AddRange(new IP.Components.Toolbox.Item[] { _Item13, _Item14, _Item15 });
            _Tab4.Tag = "*field_rezept";
            _Tab4.Text = "*field_rezept";
            _Item16.Image = ValvoTra.My.Resources.Resources.DB_Report;
            _Item16.Tag = "*field_report_db";
            _Item16.Text = "*field_report_db";
            _Item16.Tooltip = "*fieldToolTip_db";
            _Item17.Image = ValvoTra.My.Resources.Resources.Textreport;
            _Item17.Tag = "*field_report_text";
            _Item17.Text = "*field_report_text";
            _Item17.Tooltip = "*fieldToolTip_text";
            _Item18.Image = ValvoTra.My.Resources.Resources.Meldestatistik;
            _Item18.Tag = "*field_type_meldestatistik";
            _Item18.Text = "*field_type_meldestatistik";
            _Item18.Tooltip = "*fieldToolTip_meldestatistik";
            _Item19.Image = ValvoTra.My.Resources.Resources.ReportFeld;
            _Item19.Tag = "*field_type_logview";
            _Item19.Text = "*field_type_logview";
            _Item19.Tooltip = "*field_type_logview";
            _Tab5.Items.AddRange(new IP.Components.Toolbox.Item[] { _Item16, _Item17, _Item18, _Item19 });
            _Tab5.Tag = "*field_reports";
            _Tab5.Text = "*field_reports";
            _Tab3.Categories.AddRange(new IP.Components.Toolbox.Tab[] { _Tab4, _Tab5 });
            _Item20.Image = ValvoTra.My.Resources.Resources.Menüfeld;
            _Item20.Tag = "*field_type_menu";
            _Item20.Text = "*field_type_menu";
            _Item20.Tooltip = "*fieldToolTip_menu";
            _Item21.Image = ValvoTra.My.Resources.Resources.Menüschalter;
            _Item21.Tag = "*field_type_menüschalter";
            _Item21.Text = "*field_type_menüschalter";
            _Item21.Tooltip = "*fieldToolTip_menüschalter";
            _Item22.Image = ValvoTra.My.Resources.Resources.Applikation_Ende;
            _Item22.Tag = "*field_type_applikationende";
            _Item22.Text = "*field_type_applikationende";
            _Item22.Tooltip = "*fieldToolTip_applikationende";
            _Item23.Image = ValvoTra.My.Resources.Resources.Aufruf;
            _Item23.Tag = "*field_type_aufruf";
            _Item23.Text = "*field_type_aufruf";
            _Item23.Tooltip = "*fieldToolTip_aufruf";
            _Tab3.Items.AddRange(new IP.Components.Toolbox.Item[] { _Item20, _Item21, _Item22, _Item23 });
            _Tab3.Opened = true;
            _Tab3.Tag = "*field_LanneTecFields2";
            _Tab3.Text = "*field_LanneTecFields2";
            _Tab6.AllowDelete = false;
            _Item24.Image = ValvoTra.My.Resources.Resources.Verhaeltnis_Diagramm_20;
            _Item24.Tag = "*field_type_chart";
            _Item24.Text = "*field_type_chart";
            _Item24.Tooltip = "*field_type_chart";
            _Item25.Image = ValvoTra.My.Resources.Resources._16_16_Liniendiagramm;
            _Item25.Tag = "*field_type_liniendiagramm";
            _Item25.Text = "*field_type_liniendiagramm";
            _Item25.Tooltip = "*field_type_liniendiagramm";
            _Tab7.Items.AddRange(new IP.Components.Toolbox.Item[] { _Item24, _Item25 });
            _Tab7.Opened = true;
            _Tab7.Tag = "*field_diagrams";
            _Tab7.Text = "*field_diagrams";
            _Tab6.Categories.AddRange(new IP.Components.Toolbox.Tab[] { _Tab7 });
            _Item26.Image = ValvoTra.My.Resources.Resources.Form_Farbschalter;
            _Item26.Tag = "*field_type_formfarbschalter";
            _Item26.Text = "*field_type_formfarbschalter";
            _Item26.Tooltip = "*fieldToolTip_formfarbschalter";
            _Item27.Image = ValvoTra.My.Resources.Resources.Symbolanimation;
            _Item27.Tag = "*field_type_symbolanimation";
            _Item27.Text = "*field_type_symbolanimation";
            _Item27.Tooltip = "*fieldToolTip_symbolanimation";
            _Item28.Image = ValvoTra.My.Resources.Resources.Tabelle;
            _Item28.Tag = "*field_type_tabelle";
            _Item28.Text = "*field_type_tabelle";
            _Item28.Tooltip = "*fieldToolTip_tabelle";
            _Item29.Image = ValvoTra.My.Resources.Resources.Linienformat;
            _Item29.Tag = "*field_type_linienanimation";
            _Item29.Text = "*field_type_linienanimation";
            _Item29.Tooltip = "*fieldToolTip_linienanimation";
            _Item30.Image = ValvoTra.My.Resources.Resources.Pro_Format;
            _Item30.Tag = "*field_type_proformat";
            _Item30.Text = "*field_type_proformat";
            _Item30.Tooltip = "*fieldToolTip_proformat";
            _Item31.Image = ValvoTra.My.Resources.Resources.Bildformat;
            _Item31.Tag = "*field_type_bildformat";
            _Item31.Text = "*field_type_bildformat";
            _Item31.Tooltip = "*fieldToolTip_bildformat";
            _Item32.Image = ValvoTra.My.Resources.Resources.Tastentransfer;
            _Item32.Tag = "*field_type_tastentransfer";
            _Item32.Text = "*field_type_tastentransfer";
            _Item32.Tooltip = "*fieldToolTip_tastentransfer";
            _Item33.Image = ValvoTra.My.Resources.Resources.Protokoll_Block;
            _Item33.Tag = "*field_type_protokollblock";
            _Item33.Text = "*field_type_protokollblock";
            _Item33.Tooltip = "*fieldToolTip_protokollblock";
            _Item34.Image = ValvoTra.My.Resources.Resources.Mediafeld;
            _Item34.Tag = "*field_type_media";
            _Item34.Text = "*field_type_media";
            _Item34.Tooltip = "*fieldToolTip_media";
            _Item35.Image = ValvoTra.My.Resources.Resources.Linienschreiber;
            _Item35.Tag = "*field_type_linienschreiber";
            _Item35.Text = "*field_type_linienschreiber";
            _Item35.Tooltip = "*field_tooltip_linienschreiber";
            _Item36.Image = ValvoTra.My.Resources.Resources.Skala;
            _Item36.Tag = "*field_type_skala";
            _Item36.Text = "*field_type_skala";
            _Item36.Tooltip = "*field_tooltip_skala";
            _Item37.Image = ValvoTra.My.Resources.Resources.DBProvider;
            _Item37.Tag = "*field_type_dbdataprovider";
            _Item37.Text = "*field_type_dbdataprovider";
            _Item37.Tooltip = "*field_type_dbdataprovider";
            _Item38.Image = ValvoTra.My.Resources.Resources._16_16_Systemfeld;
            _Item38.Tag = "*field_type_systemfeld";
            _Item38.Text = "*field_type_systemfeld";
            _Item38.Tooltip = "*field_type_systemfeld";
            _Tab6.Items.AddRange(new IP.Components.Toolbox.Item[] { _Item26, _Item27, _Item28, _Item29, _Item30, _Item31, _Item32, _Item33, _Item34, _Item35, _Item36, _Item37, _Item38 });
            _Tab6.Opened = true;
            _Tab6.Tag = "*field_LanneTecFields3";
            _Tab6.Text = "*field_LanneTecFields3";
            Toolbox1.Categories.AddRange(new IP.Components.Toolbox.Tab[] { _Tab1, _Tab3, _Tab6 });
            Toolbox1.ItemHeight = 25;
            Toolbox1.ItemHoverColor = System.Drawing.Color.FromArgb(123, 180, 217);
            Toolbox1.ItemMenu = null;
            Toolbox1.ItemSelectBorderColor = System.Drawing.Color.FromArgb(0, 114, 118);
            Toolbox1.Location = new System.Drawing.Point(-3, -2);
            Toolbox1.Name = "Toolbox1";
            Toolbox1.ShowPointer = false;
            Toolbox1.Size = new System.Drawing.Size(298, 752);
            Toolbox1.TabIndex = 2;
            Toolbox1.TabMenu = null;
            Toolbox1.Text = "Toolbox1";
            // 
            // frmToolBox
            // 
            AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            AutoScroll = true;
            BackColor = System.Drawing.Color.FromArgb(222, 222, 222);
            ClientSize = new System.Drawing.Size(300, 762);
            Controls.Add(Toolbox1);
            DockAreas = WeifenLuo.WinFormsUI.Docking.DockAreas.Float | WeifenLuo.WinFormsUI.Docking.DockAreas.DockLeft | WeifenLuo.WinFormsUI.Docking.DockAreas.DockRight;
            HideOnClose = true;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "frmToolBox";
            TabText = "frmToolBox";
            Text = "frmToolBox";
            ResumeLayout(false);
        }

        [System.Runtime.CompilerServices.AccessedThroughProperty("Toolbox1")]
        private IP.Components.Toolbox _Toolbox1;

        internal virtual IP.Components.Toolbox Toolbox1
        {
            get
            {
                return _Toolbox1;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler eValue = Toolbox1_Click;
                System.EventHandler<IP.Components.ItemSelectionEventArgs> eValue1 = Toolbox1_SelectItem;
                System.Windows.Forms.MouseEventHandler eValue2 = Toolbox1_MouseDoubleClick;
                if (_Toolbox1 is not null)
                {
                    _Toolbox1.Click -= eValue;
                    _Toolbox1.SelectItem -= eValue1;
                    _Toolbox1.MouseDoubleClick -= eValue2;
                }
                _Toolbox1 = value;
                if (_Toolbox1 is not null)
                {
                    _Toolbox1.Click += eValue;
                    _Toolbox1.SelectItem += eValue1;
                    _Toolbox1.MouseDoubleClick += eValue2;
                }
            }
        }
    }
}
