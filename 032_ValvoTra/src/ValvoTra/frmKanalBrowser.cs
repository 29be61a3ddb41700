/*
 * Lets the user pick one channel of the loaded project from a list and exposes the chosen channel
 * number through KanalNR. A caller can first set one of the Nur… flags so that Load lists only
 * channels of one type code; otherwise every configured channel is listed. Load walks
 * GlobalFile.glbProject, adds one "number : text" line per matching channel, and closes the form
 * at once if the list is empty or holds a single entry. A click on an entry parses the number back
 * out of its text, stores it in KanalNR and closes the form.
 */
#pragma warning disable CS0105

using System;
using System.Windows;
using System.Drawing;
using System.Diagnostics;
using System.Windows.Forms;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    /// <summary>
    /// Small top-most tool window. It holds a single list box that the Resize handler keeps
    /// stretched over the whole client area.
    /// </summary>
    [DesignerGenerated()]
    public class frmKanalBrowser : Form
    {
        /// <summary>
        /// Container for designer components. Nothing in the shown code adds to it, so Dispose only
        /// releases it when it is non-null.
        /// </summary>
        private IContainer components;

        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            // Components are released only on an explicit dispose, not from a finalizer, and only
            // if the container was ever created.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the list box and the form layout. Assigning ListBox1 here goes through the
        /// property setter, which is what connects the list's event handlers.
        /// </summary>
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.ListBox1 = new System.Windows.Forms.ListBox();
            this.SuspendLayout();
            // 
            // ListBox1
            // 
            this.ListBox1.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            this.ListBox1.FormattingEnabled = true;
            this.ListBox1.ItemHeight = 16;
            this.ListBox1.Location = new System.Drawing.Point(0, 0);
            this.ListBox1.Name = "ListBox1";
            this.ListBox1.Size = new System.Drawing.Size(397, 164);
            this.ListBox1.TabIndex = 0;
            // 
            // frmKanalBrowser
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(400, 164);
            this.Controls.Add(this.ListBox1);
            this.FormBorderStyle = FormBorderStyle.SizableToolWindow;
            this.Name = "frmKanalBrowser";
            this.ShowIcon = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "*frmKanalBrowser";
            this.TopMost = true;
            this.ResumeLayout(false);
        }

        /// <summary>
        /// Backing field for ListBox1. Code should assign the property rather than this field, or
        /// the event wiring is skipped.
        /// </summary>
        [AccessedThroughProperty("ListBox1")]
        private ListBox _ListBox1;

        /// <summary>
        /// Accessor whose setter moves the Click and SelectedIndexChanged handlers from the old
        /// list box to the new one, so a list is never left with handlers attached twice.
        /// </summary>
        internal virtual ListBox ListBox1
        {
            get
            {
                return _ListBox1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // Fresh delegates are created on each call. Removing them from the old list still
                // works because delegates compare equal by target and method.
                EventHandler eventHandler = ListBox1_Click;
                EventHandler eventHandler2 = ListBox1_SelectedIndexChanged;
                if (_ListBox1 != null)
                {
                    _ListBox1.Click -= eventHandler;
                    _ListBox1.SelectedIndexChanged -= eventHandler2;
                }

                _ListBox1 = value;
                if (_ListBox1 != null)
                {
                    _ListBox1.Click += eventHandler;
                    _ListBox1.SelectedIndexChanged += eventHandler2;
                }
            }
        }

        /// <summary>
        /// 1-based channel number as shown in the list text, not the 0-based array index. It stays
        /// at whatever the caller set, or 0, if no entry is chosen.
        /// </summary>
        private int m_KanalNR;
        /// <summary>
        /// Type filters. Load tests them in the order OPC, Beckhoff, Wago, KNX, BACnet, SNMP,
        /// ZREST, RDLC, and only the first one that is true takes effect.
        /// </summary>
        private bool m_NurOPC = false;
        private bool m_NurBeckhoff = false;
        private bool m_NurWago = false;
        private bool m_NurKNX = false;
        private bool m_NurBACnet = false;
        private bool m_NurSNMP = false;
        private bool m_NurZREST = false;
        private bool m_NurRDLC = false;
        public bool NurRDLC
        {
            get
            {
                return m_NurRDLC;
            }

            set
            {
                m_NurRDLC = value;
            }
        }

        public bool NurZREST
        {
            get
            {
                return m_NurZREST;
            }

            set
            {
                m_NurZREST = value;
            }
        }

        public bool NurSNMP
        {
            get
            {
                return m_NurSNMP;
            }

            set
            {
                m_NurSNMP = value;
            }
        }

        public bool NurBACnet
        {
            get
            {
                return m_NurBACnet;
            }

            set
            {
                m_NurBACnet = value;
            }
        }

        public bool NurKNX
        {
            get
            {
                return m_NurKNX;
            }

            set
            {
                m_NurKNX = value;
            }
        }

        public bool NurWago
        {
            get
            {
                return m_NurWago;
            }

            set
            {
                m_NurWago = value;
            }
        }

        public bool NurOPC
        {
            get
            {
                return m_NurOPC;
            }

            set
            {
                m_NurOPC = value;
            }
        }

        public bool NurBeckhoff
        {
            get
            {
                return m_NurBeckhoff;
            }

            set
            {
                m_NurBeckhoff = value;
            }
        }

        /// <summary>
        /// Result of the selection. It is written by Load when a single entry is auto-selected and
        /// by ListBox1_Click.
        /// </summary>
        public int KanalNR
        {
            get
            {
                return m_KanalNR;
            }

            set
            {
                m_KanalNR = value;
            }
        }

        /// <summary>
        /// Handlers are attached before InitializeComponent, so Load and Resize are in place before
        /// the form is shown.
        /// </summary>
        public frmKanalBrowser() : base()
        {
            FormClosing += frmKanalBrowser_FormClosing;
            Load += frmKanalBrowser_Load;
            Resize += frmKanalBrowser_Resize;
            InitializeComponent();
        }

        private void frmKanalBrowser_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Passes the form to GlobalFile.SaveFormState each time it closes, including the
            // automatic close during Load.
            GlobalFile.SaveFormState(this, "");
        }

        private void frmKanalBrowser_Load(object sender, EventArgs e)
        {
            try
            {
                // The designer title is a language key that is replaced by its translated text.
                this.Text = GlobalFile.Language.GetString("*frmKanalBrowser");
                int i = 0;
                // Channel indices run from 0 to GetChannelCount() - 1. A count of 0 gives loopTo =
                // -1, so the loop body never runs.
                var loopTo = GlobalFile.GetChannelCount() - 1;
                for (i = 0; i <= loopTo; i++)
                {
                    // Indices 8 to 14 are never listed from the channel table. Index 8 can still
                    // be added further down as the entry "9 :".
                    switch (i)
                    {
                        case 8:
                        case 9:
                        case 10:
                        case 11:
                        case 12:
                        case 13:
                        case 14:
                            {
                                continue;
                            }
                    }

                    // A type code of 0 in Kanal[i, 0] marks an unused channel. That code also
                    // indexes ChannelNames to get the type's display name.
                    if (GlobalFile.glbProject.Kanal[i, 0] != 0)
                    {
                        int kk = GlobalFile.glbProject.Kanal[i, 0];
                        // With a filter set, only channels whose type code matches are listed,
                        // with alias and remote name appended. For example, with NurKNX set, index
                        // 4 with code 81 gives "5 : <type name> <alias> <remote name>".
                        if (m_NurOPC == true)
                        {
                            if (kk == 12)
                            {
                                ListBox1.Items.Add((i + 1).ToString() + " : " + GlobalFile.ChannelNames[kk].Name + " " + GlobalFile.glbProject.Channel_Alias_Names[i] + " " + GlobalFile.glbProject.RemoteName[i]);
                            }
                        }
                        else
                        {
                            if (m_NurBeckhoff == true)
                            {
                                if (kk == 15)
                                {
                                    ListBox1.Items.Add((i + 1).ToString() + " : " + GlobalFile.ChannelNames[kk].Name + " " + GlobalFile.glbProject.Channel_Alias_Names[i] + " " + GlobalFile.glbProject.RemoteName[i]);
                                }
                            }
                            else
                            {
                                if (m_NurWago == true)
                                {
                                    if (kk == 57)
                                    {
                                        ListBox1.Items.Add((i + 1).ToString() + " : " + GlobalFile.ChannelNames[kk].Name + " " + GlobalFile.glbProject.Channel_Alias_Names[i] + " " + GlobalFile.glbProject.RemoteName[i]);
                                    }
                                }
                                else
                                {
                                    if (m_NurKNX == true)
                                    {
                                        if (kk == 81)
                                        {
                                            ListBox1.Items.Add((i + 1).ToString() + " : " + GlobalFile.ChannelNames[kk].Name + " " + GlobalFile.glbProject.Channel_Alias_Names[i] + " " + GlobalFile.glbProject.RemoteName[i]);
                                        }
                                    }
                                    else
                                    {
                                        if (m_NurBACnet == true)
                                        {
                                            if (kk == 88)
                                            {
                                                ListBox1.Items.Add((i + 1).ToString() + " : " + GlobalFile.ChannelNames[kk].Name + " " + GlobalFile.glbProject.Channel_Alias_Names[i] + " " + GlobalFile.glbProject.RemoteName[i]);
                                            }
                                        }
                                        else
                                        {
                                            if (m_NurSNMP == true)
                                            {
                                                if (kk == 87)
                                                {
                                                    ListBox1.Items.Add((i + 1).ToString() + " : " + GlobalFile.ChannelNames[kk].Name + " " + GlobalFile.glbProject.Channel_Alias_Names[i] + " " + GlobalFile.glbProject.RemoteName[i]);
                                                }
                                            }
                                            else
                                            {
                                                if (m_NurZREST == true)
                                                {
                                                    if (kk == 94)
                                                    {
                                                        ListBox1.Items.Add((i + 1).ToString() + " : " + GlobalFile.ChannelNames[kk].Name + " " + GlobalFile.glbProject.Channel_Alias_Names[i] + " " + GlobalFile.glbProject.RemoteName[i]);
                                                    }
                                                }
                                                else
                                                {
                                                    if (m_NurRDLC == true)
                                                    {
                                                        if (kk == 102)
                                                        {
                                                            ListBox1.Items.Add((i + 1).ToString() + " : " + GlobalFile.ChannelNames[kk].Name + " " + GlobalFile.glbProject.Channel_Alias_Names[i] + " " + GlobalFile.glbProject.RemoteName[i]);
                                                        }
                                                    }
                                                    else
                                                    {
                                                        // No filter is set, so every configured channel is
                                                        // listed. Code 12 also shows its remote name; every
                                                        // other code shows only the type name.
                                                        switch (kk)
                                                        {
                                                            case 12:
                                                                {
                                                                    ListBox1.Items.Add((i + 1).ToString() + " : " + GlobalFile.ChannelNames[kk].Name + " " + GlobalFile.glbProject.RemoteName[i]);
                                                                    break;
                                                                }

                                                            default:
                                                                {
                                                                    ListBox1.Items.Add((i + 1).ToString() + " : " + GlobalFile.ChannelNames[kk].Name);
                                                                    break;
                                                                }
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }

                // The entry for channel index 8 is added only in the unfiltered view, so a
                // filtered list never offers it.
                if (m_NurOPC == false && m_NurKNX == false && m_NurBACnet == false && m_NurBeckhoff == false && m_NurWago == false && m_NurSNMP == false && m_NurZREST == false && m_NurRDLC == false)
                {
                    // Virtuell OK/CANCEL/TEXT
                    if (GlobalFile.glbProject.RemoteName[8].Length > 0)
                    {
                        // A remote name made only of blanks counts as empty, so no entry is added
                        // for it.
                        if (GlobalFile.glbProject.RemoteName[8].Trim().Length > 0)
                        {
                            ListBox1.Items.Add(("9 : " + GlobalFile.Language.GetString("*frmChannels_VOKTCPIP")));
                        }
                    }
                }

                // Bei nur einem Kanal gleich Kanal auswählen
                if (ListBox1.Items.Count < 2)
                {
                    // Wenn kein Kanal vorhanden format schliessen
                    if (ListBox1.Items.Count == 0)
                    {
                        // An empty list closes the form, leaving KanalNR unchanged.
                        Close();
                    }

                    string strKanalBrw;
                    // With exactly one entry, that entry is chosen automatically and the user is
                    // never asked.
                    strKanalBrw = Conversions.ToString(ListBox1.Items[0]);
                    if (Strings.InStr(strKanalBrw, ":") != 0)
                    {
                        // The number is the text before the first colon. For "12 : X", InStr gives
                        // 4, Left takes "12 ", Trim gives "12" and Val gives 12, so KanalNR
                        // becomes 12.
                        KanalNR = (int)Math.Round(Conversion.Val(Strings.Left(strKanalBrw, Strings.InStr(strKanalBrw, ":") - 1).Trim()));
                        Close();
                    }
                }
            }
            catch (Exception ex)
            {
            }

            // Runs after the try block in every case, whether the list was filled, skipped or the
            // form was already closed.
            GlobalFile.LoadFormState(this, "");
        }

        /// <summary>
        /// A click selects the entry under the cursor and ends the dialog. SelectedIndexChanged
        /// plays no part.
        /// </summary>
        private void ListBox1_Click(object sender, EventArgs e)
        {
            try
            {
                // A click on empty list space leaves SelectedIndex at -1, so nothing is chosen and
                // the form stays open.
                if (ListBox1.SelectedIndex >= 0)
                {
                    string strKanalBrw;
                    strKanalBrw = Conversions.ToString(ListBox1.Items[ListBox1.SelectedIndex]);
                    if (Strings.InStr(strKanalBrw, ":") != 0)
                    {
                        // Uses the same text parsing as the single-entry case in Load, so both
                        // paths give the same 1-based number.
                        KanalNR = (int)Math.Round(Conversion.Val(Strings.Left(strKanalBrw, Strings.InStr(strKanalBrw, ":") - 1).Trim()));
                        Close();
                    }
                }
            }
            catch (Exception ex)
            {
            } // wenn auf den Listboxinhalt geklickt wird während die ListBox gerade gefüllt wird
        }

        /// <summary>
        /// Connected through the ListBox1 setter but has no body, so selection changes alone choose
        /// nothing.
        /// </summary>
        private void ListBox1_SelectedIndexChanged(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Fills the client area with the list on every resize. This keeps the fixed design size
        /// from leaving gaps in the sizable tool window.
        /// </summary>
        private void frmKanalBrowser_Resize(object sender, EventArgs e)
        {
            ListBox1.Left = 0;
            ListBox1.Top = 0;
            ListBox1.Width = ClientSize.Width;
            ListBox1.Height = ClientSize.Height;
        }
    }
}
