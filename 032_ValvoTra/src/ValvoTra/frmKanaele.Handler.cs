/*
 * Dialog for the device's communication channels: a grid lists the channels, and a property grid
 * edits the settings of the selected one. On load, the project's channel tables are copied into
 * the working structure ch_type, and the grid rows are built and filled. Choosing a type, changing
 * or double-clicking a property, and copying or clearing ranges all change only ch_type. OK writes
 * ch_type back to GlobalFile.glbProject and refreshes the project tree; Cancel, Escape and closing
 * the window drop the edits. Grid row r shows channel index r - 1; rows 0 and 10 to 19 have no
 * properties, and rows from 20 on exist only with more than 18 channels.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Drawing;
using System.Linq;
using System.Text;
using System.Threading.Tasks;
using System.Windows.Forms;


namespace ValvoTra
{
    public partial class frmKanäle : Form
    {

        /// <summary>
        /// Set on load from the CALROZO version. When true, rows 6 to 8 are greyed and read-only,
        /// and their lists get no channel types.
        /// </summary>
        private bool only5Channels;
        /// <summary>
        /// Set for version 8. When set, rows 3 to 5 get no channel types, and rows 3 to 8 are
        /// greyed only if only5Channels is false.
        /// </summary>
        private bool only2Channels;
        /// <summary>
        /// Zero-based index into ch_type of the channel being edited, which is the grid row minus
        /// one. It is -1 while row 0 is current.
        /// </summary>
        private int currentChannel;
        /// <summary>
        /// Set when a different type is chosen for a channel. The next setProperties then loads
        /// that channel's defaults and writes them into ch_type. It is cleared there and on every
        /// cell change.
        /// </summary>
        private bool ChannelIsNew;
        private int m_Helptopic;
        /// <summary>
        /// The one window handed out by getInstance.
        /// </summary>
        private static frmKanäle CurrentInstance;
        /// <summary>
        /// Working copy of all channel tables. The handlers edit only this copy, and btnOK_Click
        /// alone writes it back to the project.
        /// </summary>
        private Channel.pr_ch_type ch_type;

        /// <summary>
        /// Returns the open window as long as it is not disposed, so repeated calls reuse one
        /// dialog. After disposal a new one is created.
        /// </summary>
        public static frmKanäle getInstance()
        {
            if (CurrentInstance != null && !CurrentInstance.IsDisposed)
            {
                return CurrentInstance;
            }

            CurrentInstance = new frmKanäle();
            return CurrentInstance;
        }


        /// <summary>
        /// Selects a channel from outside by its 1-based number and shows its properties. Row 0 is
        /// the offline row, so the 1-based number is also the grid row. Numbers below 1 are
        /// ignored.
        /// </summary>
        public void SetChannelNumber(int dranetraNr)
        {
            try
            {
                if (dranetraNr < 1)
                {
                    return;
                }

                currentChannel = dranetraNr;

                if (currentChannel > 1000)
                {
                    // Integer division: for example, 3005 becomes channel 3. Values that are still
                    // above 255 after this return below.
                    currentChannel = currentChannel / 1000;
                    dranetraNr = currentChannel;
                }

                if (currentChannel > 255)
                {
                    return;
                }

                // Now zero-based, so channel 3 reads index 2. The type comes from the project
                // table rather than from ch_type.
                currentChannel -= 1;
                int i = GlobalFile.glbProject.Kanal[currentChannel, 0];

                // Selecting the row does not move the grid's current cell.
                dgvVKK.Rows[dranetraNr].Selected = true;

                // Rows 0, 10 and 12 to 19 show no properties. Rows 1 to 9, and rows from 20 on
                // (which no case matches), continue.
                switch (dranetraNr)
                {
                    case 0:
                    case 10:
                    case 11:
                        {
                            pgrChannelProperties.SelectedObject = null;
                            pgrChannelProperties.Enabled = false;
                            return;
                        }
                    case 1:
                    case 2:
                    case 3:
                    case 4:
                    case 5:
                    case 6:
                    case 7:
                    case 8:
                    case 9:
                        {
                            break;
                        }
                    case 12:
                    case 13:
                    case 14:
                    case 15:
                    case 16:
                    case 17:
                    case 18:
                    case 19:
                        {
                            pgrChannelProperties.SelectedObject = null;
                            pgrChannelProperties.Enabled = false;
                            return;
                        }
                }

                string varName = "";
                // Type 998 is set by the RemoteName handler for channel index 8 and takes its
                // caption from the language table. Type 999 shows nothing. Any other type indexes
                // ChannelNames, and a blank name leaves varName empty, which setProperties
                // ignores.
                if (i == 998)
                {
                    varName = GlobalFile.Language.GetString("*frmChannels_VOKTCPIP");
                }
                else if (i == 999)
                {
                    return;
                }
                else
                {
                    if (GlobalFile.ChannelNames[i].Name != null && GlobalFile.ChannelNames[i].Name.Trim().Length > 0)
                    {
                        varName = GlobalFile.ChannelNames[i].Name.Trim();
                    }
                }

                // The overload with an explicit index is used because the current row can differ
                // from the row just selected.
                setProperties(varName, currentChannel);
            }
            catch (Exception)
            {
            }
        }


        private void frmKanäle_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Only the form state is saved here; closing never writes ch_type back.
            GlobalFile.SaveFormState(this, "");
        }

        private void frmKanäle_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            // getKanalHelpTopic may also store a newly chosen type for the current channel as a
            // side effect.
            m_Helptopic = getKanalHelpTopic();

            if (m_Helptopic != 0)
            {
                GlobalFile.CallHelp(this, m_Helptopic);
                m_Helptopic = 0;
            }
            else
            {
                // Topic 30000 is used when the channel's type has no topic or its name is not
                // found.
                GlobalFile.CallHelp(this, 30000);
            }
        }

        private void frmKanäle_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Return || e.KeyCode == Keys.F2)
            {
                // Enter or F2 opens the selected property for editing unless the grid or a button
                // has the focus; there the keys keep their usual meaning.
                if (!dgvVKK.Focused && !btnCancel.Focused && !btnOK.Focused)
                {
                    EditOnEnterOrF2();
                }
            }
        }

        private void frmKanäle_KeyUp(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
            {
                // Escape closes the window without writing ch_type back.
                Close();
            }
        }

        private void frmKanäle_Load(object sender, EventArgs e)
        {
            GlobalFile.LoadFormState(this, "");

            // Versions 5 and 7 enable all rows. Version 8 sets only2Channels and leaves
            // only5Channels at the constructor's value of true. Every other version sets
            // only5Channels.
            switch ((int)GlobalFile.glbProject.CALROZOVersion)
            {
                case 5:
                case 7:
                    {
                        only5Channels = false;
                        only2Channels = false;
                        break;
                    }
                case 8:
                    {
                        only2Channels = true;
                        break;
                    }
                default:
                    {
                        only5Channels = true;
                        break;
                    }
            }

            ChannelIsNew = false;

            // Top-level control texts are language keys and are replaced by their translations.
            foreach (Control item in Controls)
                item.Text = GlobalFile.Language.GetString(item.Text);

            Text = GlobalFile.Language.GetString("*frmChannels");

            // Appends the device variant to the caption; versions without a case keep the plain
            // caption.
            switch ((int)GlobalFile.glbProject.CALROZOVersion)
            {
                case 4:
                    {
                        Text += " " + GlobalFile.Language.GetString("*CALROZO_DotNetCompactPlus");
                        break;
                    }
                case 5:
                    {
                        Text += " " + GlobalFile.Language.GetString("*CALROZO_DotNetPro");
                        break;
                    }
                case 6:
                    {
                        Text += " " + GlobalFile.Language.GetString("*CALROZO_DotNetLight");
                        break;
                    }
                case 7:
                    {
                        Text += " " + GlobalFile.Language.GetString("*CALROZO_DotNetServer");
                        break;
                    }
                case 8:
                    {
                        Text += " " + GlobalFile.Language.GetString("*CALROZO_DotNetCompact");
                        break;
                    }
            }

            ch_type.Initialize();

            // Copies all 20 numeric slots and the strings of every channel the device has, so that
            // edits never touch the project directly.
            int loopTo = GlobalFile.GetChannelCount() - 1;
            for (int iCH = 0; iCH <= loopTo; iCH++)
            {
                int loopTo1 = 19;
                for (int j = 0; j <= loopTo1; j++)
                {
                    ch_type.Kanal[iCH, j] = GlobalFile.glbProject.Kanal[iCH, j];
                }

                ch_type.RemoteName[iCH] = GlobalFile.glbProject.RemoteName[iCH];
                ch_type.RemotePort[iCH] = GlobalFile.glbProject.RemotePort[iCH];
                ch_type.RemoteZusatz[iCH] = GlobalFile.glbProject.RemoteZusatz[iCH];

                // RemotePort may hold port, user name and encoded password joined by character
                // 255. With at least three parts they are split into their own fields and the
                // password is decoded; btnOK_Click joins them again. With fewer parts RemotePort
                // stays as it is.
                if (Strings.InStr(1, ch_type.RemotePort[iCH], Strings.Chr(255) + "", CompareMethod.Binary) > 0)
                {
                    var splits = Strings.Split(ch_type.RemotePort[iCH], Strings.Chr(255) + "");
                    if (splits.Length > 2)
                    {
                        ch_type.RemotePort[iCH] = splits[0];
                        ch_type.Username[iCH] = splits[1];
                        ch_type.Password[iCH] = GlobalFile.XOREncryptDecrypt(splits[2]);
                    }
                }

                // The alias shows in the tooltips and in the copy menu text.
                ch_type.Channel_Alias_Name[iCH] = GlobalFile.glbProject.Channel_Alias_Names[iCH];
            }

            // Separators carry no language key and are skipped.
            foreach (var item in ContextMenuStrip1.Items)
            {
                if (!(item is ToolStripSeparator))
                {
                    ToolStripItem tsSender = (ToolStripItem)item;
                    tsSender.Text = GlobalFile.Language.GetString(tsSender.Text);
                }
            }

            // initializeGrid must run before loadChannels, which can show a type only if it is
            // already in the row's combo list.
            initializeGrid();
            loadChannels();
        }




        /// <summary>
        /// Builds the rows, cell types, colours and combo lists. With up to 18 channels the grid
        /// has 12 rows. With more there is one row per channel: rows 12 to 19 hold fixed entries,
        /// and channel index i sits in row i + 1 from row 20 on.
        /// </summary>
        private void initializeGrid()
        {
            dgvVKK.RowCount = 12;

            for (int i = 0; i <= 11; i++)
            {
                // Column 0 shows the row number, which is also the 1-based channel number.
                dgvVKK[0, i].Value = i + "   ";
            }


            if (GlobalFile.GetChannelCount() > 18)
            {
                // The row labels are rewritten for the larger row count.
                dgvVKK.RowCount = GlobalFile.GetChannelCount();
                int loopTo = GlobalFile.GetChannelCount() - 1;
                for (int i = 0; i <= loopTo; i++)
                {
                    dgvVKK[0, i].Value = i + "   ";
                }
            }

            // Rows 1 to 5 always get combo cells. Rows 6 to 8 get them only when neither
            // restriction applies, and rows from 20 on only with more than 18 channels; all other
            // rows keep text cells.
            for (int i = 1; i <= 5; i++)
            {
                dgvVKK[1, i] = new DataGridViewComboBoxCell();
            }

            // Fixed rows get a read-only value cell: rows 0, 9 and 11 cyan, row 10 grey.
            dgvVKK[0, 0].Style.BackColor = Color.LightCyan;
            dgvVKK[1, 0].Style.BackColor = Color.LightCyan;
            dgvVKK[1, 0].ReadOnly = true;
            dgvVKK[0, 9].Style.BackColor = Color.LightCyan;
            dgvVKK[1, 9].Style.BackColor = Color.LightCyan;
            dgvVKK[1, 9].ReadOnly = true;
            dgvVKK[0, 10].Style.BackColor = Color.LightGray;
            dgvVKK[1, 10].Style.BackColor = Color.LightGray;
            dgvVKK[1, 10].ReadOnly = true;
            dgvVKK[0, 11].Style.BackColor = Color.LightCyan;
            dgvVKK[1, 11].Style.BackColor = Color.LightCyan;
            dgvVKK[1, 11].ReadOnly = true;



            if (GlobalFile.GetChannelCount() > 18)
            {
                // Rows 12 to 14 hold fixed captions that loadChannels writes.
                dgvVKK[0, 12].Style.BackColor = Color.LightCyan;
                dgvVKK[1, 12].Style.BackColor = Color.LightCyan;
                dgvVKK[1, 12].ReadOnly = true;
                dgvVKK[0, 13].Style.BackColor = Color.LightCyan;
                dgvVKK[1, 13].Style.BackColor = Color.LightCyan;
                dgvVKK[1, 13].ReadOnly = true;
                dgvVKK[0, 14].Style.BackColor = Color.LightCyan;
                dgvVKK[1, 14].Style.BackColor = Color.LightCyan;
                dgvVKK[1, 14].ReadOnly = true;
            }

            // only5Channels is tested first, so the two-channel branch runs only when
            // only5Channels is false.
            if (only5Channels == true)
            {
                dgvVKK[0, 6].Style.BackColor = Color.LightGray;
                dgvVKK[0, 7].Style.BackColor = Color.LightGray;
                dgvVKK[0, 8].Style.BackColor = Color.LightGray;
                dgvVKK[1, 6].Style.BackColor = Color.LightGray;
                dgvVKK[1, 7].Style.BackColor = Color.LightGray;
                dgvVKK[1, 8].Style.BackColor = Color.LightGray;
                dgvVKK[1, 6].ReadOnly = true;
                dgvVKK[1, 7].ReadOnly = true;
                dgvVKK[1, 8].ReadOnly = true;
            }
            else if (only2Channels == true)
            {
                for (int i = 3; i <= 8; i++)
                {
                    dgvVKK[0, i].Style.BackColor = Color.LightGray;
                    dgvVKK[1, i].Style.BackColor = Color.LightGray;
                    dgvVKK[1, i].ReadOnly = true;
                }
            }
            else
            {
                // Without restrictions rows 6 to 8 become selectable like rows 1 to 5.
                for (int i = 6; i <= 8; i++)
                {
                    dgvVKK[1, i] = new DataGridViewComboBoxCell();
                }
            }

            if (GlobalFile.GetChannelCount() > 18)
            {
                for (int i = 15; i <= 19; i++)
                {
                    // Rows 15 to 19 stay empty, grey and read-only.
                    dgvVKK[0, i].Style.BackColor = Color.LightGray;
                    dgvVKK[1, i].Style.BackColor = Color.LightGray;
                    dgvVKK[1, i].ReadOnly = true;
                }

                int loopTo1 = GlobalFile.GetChannelCount() - 1;
                for (int i = 20; i <= loopTo1; i++)
                {
                    dgvVKK[1, i] = new DataGridViewComboBoxCell();
                }
            }



            // The outer loop runs over sort numbers and the inner loop over all names, so each
            // list comes out ordered by SortNR. Names with SortNR 2, 0 and 1 are added in the
            // order 0, 1, 2. Both loops stop one short of UBound.
            int loopTo2 = Information.UBound(GlobalFile.ChannelNames, 1) - 1;
            for (int n = 0; n <= loopTo2; n++)
            {
                int loopTo3 = Information.UBound(GlobalFile.ChannelNames, 1) - 1;
                for (int v = 0; v <= loopTo3; v++)
                {
                    if (GlobalFile.ChannelNames[v].SortNR == n)
                    {
                        // Only non-blank names valid for the project's CALROZO version are
                        // offered. The same trimmed name is added to the list of every enabled
                        // row.
                        if (Operators.CompareString(GlobalFile.ChannelNames[v].Name.Trim(), "", false) != 0 && GlobalFile.checkCALROZOVersion(GlobalFile.ChannelNames[v].CalrozoVersion))
                        {
                            ((DataGridViewComboBoxCell)dgvVKK[1, 1]).Items.Add(GlobalFile.ChannelNames[v].Name.Trim());
                            ((DataGridViewComboBoxCell)dgvVKK[1, 2]).Items.Add(GlobalFile.ChannelNames[v].Name.Trim());

                            // Rows 3 to 5 stay without types when only2Channels is set, even
                            // though they are combo cells.
                            if (!only2Channels)
                            {
                                ((DataGridViewComboBoxCell)dgvVKK[1, 3]).Items.Add(GlobalFile.ChannelNames[v].Name.Trim());
                                ((DataGridViewComboBoxCell)dgvVKK[1, 4]).Items.Add(GlobalFile.ChannelNames[v].Name.Trim());
                                ((DataGridViewComboBoxCell)dgvVKK[1, 5]).Items.Add(GlobalFile.ChannelNames[v].Name.Trim());
                            }

                            if (!only5Channels)
                            {
                                ((DataGridViewComboBoxCell)dgvVKK[1, 6]).Items.Add(GlobalFile.ChannelNames[v].Name.Trim());
                                ((DataGridViewComboBoxCell)dgvVKK[1, 7]).Items.Add(GlobalFile.ChannelNames[v].Name.Trim());
                                ((DataGridViewComboBoxCell)dgvVKK[1, 8]).Items.Add(GlobalFile.ChannelNames[v].Name.Trim());
                            }

                            if (GlobalFile.GetChannelCount() > 18)
                            {
                                int loopTo4 = GlobalFile.GetChannelCount() - 1;
                                // Every extended channel row gets the full list.
                                for (int vv = 20; vv <= loopTo4; vv++)
                                {
                                    ((DataGridViewComboBoxCell)dgvVKK[1, vv]).Items.Add(GlobalFile.ChannelNames[v].Name.Trim());
                                }
                            }
                        }
                    }
                }
            }
            // With many channels the grid scrolls vertically and the value column is widened.
            if (GlobalFile.GetChannelCount() > 18)
            {
                dgvVKK.ScrollBars = ScrollBars.Vertical;
                dgvVKK.Columns[1].Width = 248;
            }
        }

        /// <summary>
        /// Writes the fixed captions and each channel's current type name into the grid. A channel
        /// whose type is not in its row's combo list, for example one not valid for this CALROZO
        /// version, is reset to type 0 in ch_type. The empty catch leaves the grid partly filled if
        /// a lookup fails.
        /// </summary>
        private void loadChannels()
        {
            try
            {
                dgvVKK[1, 0].Value = GlobalFile.Language.GetString("*frmChannels_Offline");
                dgvVKK[1, 9].Value = GlobalFile.Language.GetString("*frmChannels_VOKTCPIP");
                dgvVKK[1, 11].Value = GlobalFile.Language.GetString("*frmChannels_VDFIntern");

                // Channel indexes 0 to 7 fill rows 1 to 8.
                for (int i = 0; i <= 7; i++)
                {
                    int j = ch_type.Kanal[i, 0];
                    // A negative type shows entry 0 of ChannelNames.
                    if (j > -1)
                    {
                        string tmp = GlobalFile.ChannelNames[j].Name;
                        // Text cells, such as greyed rows, show the name without checking it
                        // against any list.
                        if (dgvVKK[1, i + 1] is DataGridViewComboBoxCell)
                        {
                            if (((DataGridViewComboBoxCell)dgvVKK[1, i + 1]).Items.Contains(tmp))
                            {
                                dgvVKK[1, i + 1].Value = tmp;
                            }
                            else
                            {
                                // The reset also changes ch_type, so OK afterwards saves type 0
                                // for this channel.
                                ch_type.Kanal[i, 0] = 0;
                                dgvVKK[1, i + 1].Value = GlobalFile.ChannelNames[0];
                            }
                        }
                        else
                        {
                            dgvVKK[1, i + 1].Value = tmp;
                        }
                    }
                    else
                    {
                        dgvVKK[1, i + 1].Value = GlobalFile.ChannelNames[0];
                    }
                }


                if (GlobalFile.GetChannelCount() > 18)
                {
                    for (int i = 15; i <= 19; i++)
                    {
                        // Rows 15 to 19 are blanked.
                        dgvVKK[1, i].Value = "";
                    }

                    dgvVKK[1, 12].Value = GlobalFile.Language.GetString("*Channelname_FiFo");
                    dgvVKK[1, 13].Value = GlobalFile.Language.GetString("*Channelname_Remanent");
                    dgvVKK[1, 14].Value = GlobalFile.Language.GetString("*Channelname_DBConnection");


                    int loopTo = GlobalFile.GetChannelCount() - 1;
                    // Channel indexes from 19 on fill rows from 20 on.
                    for (int i = 19; i <= loopTo; i++)
                    {
                        int j = ch_type.Kanal[i, 0];
                        if (j > -1)
                        {
                            string tmp = GlobalFile.ChannelNames[j].Name;
                            if (dgvVKK[1, i + 1] is DataGridViewComboBoxCell)
                            {
                                if (((DataGridViewComboBoxCell)dgvVKK[1, i + 1]).Items.Contains(tmp))
                                {
                                    dgvVKK[1, i + 1].Value = tmp;
                                }
                                else
                                {
                                    ch_type.Kanal[i, 0] = 0;
                                    dgvVKK[1, i + 1].Value = GlobalFile.ChannelNames[0];
                                    // Unlike the first eight channels, an invalid extended channel
                                    // is also reported in a message box.
                                    Interaction.MsgBox("Channel(" + i + ") =  " + j + " " + tmp + "\r\n\r\nNOT VALID IN This CALROZO-Version, will be set unused!", MsgBoxStyle.OkOnly);
                                }
                            }
                            else
                            {
                                dgvVKK[1, i + 1].Value = tmp;
                            }
                        }
                        else
                        {
                            dgvVKK[1, i + 1].Value = GlobalFile.ChannelNames[0];
                        }
                    }
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Sets a tooltip on the value cell of each channel row whose type is above 0: "[row] ",
        /// the type name and a line break, then the alias. For example, row 3 with type name X and
        /// alias Y shows "[3] X" with "Y" on the next line.
        /// </summary>
        public void dataGridView1_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            try
            {
                if (e.ColumnIndex == 1 && e.Value != null && e.RowIndex > 0)
                {
                    // Row r maps to channel r - 1. A row beyond ch_type throws, and the empty
                    // catch swallows it.
                    int index = ch_type.Kanal[e.RowIndex - 1, 0];
                    if (index > 0)
                    {
                        string tip = "";
                        tip = "[" + e.RowIndex + "] ";
                        if (GlobalFile.ChannelNames[index].Name != null && GlobalFile.ChannelNames[index].Name.Trim().Length > 0)
                        {
                            tip = tip + GlobalFile.ChannelNames[index].Name.Trim() + "\r\n";
                        }

                        if (ch_type.Channel_Alias_Name[e.RowIndex - 1] != null && ch_type.Channel_Alias_Name[e.RowIndex - 1].Length > 0)
                        {
                            tip = tip + ch_type.Channel_Alias_Name[e.RowIndex - 1];
                        }

                        dgvVKK.Rows[e.RowIndex].Cells[e.ColumnIndex].ToolTipText = tip;
                    }
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Follows every move of the current cell. It sets currentChannel, which all later edits
        /// use, and clears ChannelIsNew so that only a type change made in this row loads defaults.
        /// </summary>
        private void dgvVKK_CurrentCellChanged(object sender, EventArgs e)
        {
            if (dgvVKK.CurrentRow != null)
            {
                ChannelIsNew = false;
                currentChannel = dgvVKK.CurrentRow.Index - 1;
                // Row 0 is the offline row and has no channel.
                if (currentChannel == -1)
                {
                    return;
                }

                // The version warning comes before the properties and appears on every cell change
                // within an affected row.
                CheckChannelLimitations(dgvVKK.CurrentCell.RowIndex);
                // Same row classes as in SetChannelNumber.
                switch (dgvVKK.CurrentCell.RowIndex)
                {
                    case 0:
                    case 10:
                    case 11:
                        {
                            pgrChannelProperties.SelectedObject = null;
                            pgrChannelProperties.Enabled = false;
                            return;
                        }
                    case 1:
                    case 2:
                    case 3:
                    case 4:
                    case 5:
                    case 6:
                    case 7:
                    case 8:
                    case 9:
                        {
                            break;
                        }
                    case 12:
                    case 13:
                    case 14:
                    case 15:
                    case 16:
                    case 17:
                    case 18:
                    case 19:
                        {
                            pgrChannelProperties.SelectedObject = null;
                            pgrChannelProperties.Enabled = false;
                            return;
                        }
                }

                if (dgvVKK.CurrentRow.Cells[1] != null)
                {
                    // The displayed type name decides what setProperties shows; the "unused" text
                    // or "-" disables the grid.
                    setProperties(dgvVKK.CurrentRow.Cells[1].Value.ToString());
                }
            }
        }

        /// <summary>
        /// Shows an information box that does not block the selection. Version 6 warns for rows 2
        /// to 8 and version 8 for rows 6 to 8; other versions never warn.
        /// </summary>
        private void CheckChannelLimitations(int channelNr)
        {
            switch ((int)GlobalFile.glbProject.CALROZOVersion)
            {
                case 6:
                    {
                        if (channelNr > 1 && channelNr < 9)
                        {
                            _ = Interaction.MsgBox(GlobalFile.Language.GetString("*CALROZOWarning_Channel_LightUL"), MsgBoxStyle.Information, GlobalFile.Language.GetString("*CALROZOWarning_Limitation"));
                        }

                        break;
                    }
                case 7:
                    {
                        break;
                    }
                case 8:
                    {
                        if (channelNr > 5 && channelNr < 9)
                        {
                            _ = Interaction.MsgBox(GlobalFile.Language.GetString("*CALROZOWarning_Channel_EC"), MsgBoxStyle.Information, GlobalFile.Language.GetString("*CALROZOWarning_Limitation"));
                        }

                        break;
                    }
            }
        }

        /// <summary>
        /// Shows the properties of the channel in the current grid row for the given type name. The
        /// "unused" text or "-" empties and disables the grid. Any other name wraps a Channel over
        /// ch_type for the property grid, and when ChannelIsNew is set, that channel's defaults are
        /// loaded and written into ch_type.
        /// </summary>
        private void setProperties(string dranetraName)
        {
            // VB string comparison treats null like an empty string, so both null and "" skip
            // everything below.
            if (Operators.CompareString(dranetraName, null, false) != 0)
            {
                if (dranetraName.Length == 0)
                {
                    return;
                }

                if (Operators.CompareString(dranetraName, GlobalFile.Language.GetString("*frmChannels_Channel_unbenutzt"), false) == 0 ||
                    Operators.CompareString(dranetraName, "-", false) == 0)
                {
                    pgrChannelProperties.SelectedObject = null;
                    pgrChannelProperties.Enabled = false;
                }
                else
                {
                    pgrChannelProperties.Enabled = true;
                    int channelIndex = dgvVKK.CurrentRow.Index - 1;
                    // ch_type is passed by reference, so the Channel works on the working copy
                    // itself.
                    Channel c = new Channel(channelIndex, ref ch_type);

                    if (ChannelIsNew)
                    {
                        c.setToDefaults();

                        try
                        {
                            // A new type starts with an empty remote name, port, extra data, user
                            // name and password.
                            ch_type.RemoteName[channelIndex] = string.Empty;
                            ch_type.RemotePort[channelIndex] = string.Empty;
                            ch_type.RemoteZusatz[channelIndex] = string.Empty;
                            ch_type.Password[channelIndex] = string.Empty;
                            ch_type.Username[channelIndex] = string.Empty;
                        }
                        catch (Exception ex)
                        {
                            GlobalFile.WriteToErrorLog(ex.ToString());
                        }
                    }

                    // The wrapper, not the Channel itself, becomes SelectedObject. Other handlers
                    // reach the Channel again through Unwrap.
                    pgrChannelProperties.SelectedObject = new ChannelPropertyDescriptorWrapper(c);

                    if (ChannelIsNew)
                    {
                        // Walks up from the selected item to the root. setValue is then called
                        // once per item directly below the root, so each default shown lands in
                        // ch_type.
                        var label = pgrChannelProperties.SelectedGridItem;
                        while (label.Parent != null)
                        {
                            label = label.Parent;
                        }

                        foreach (System.Windows.Forms.GridItem item in label.GridItems)
                        {
                            c.setValue(channelIndex, item.Label, ref ch_type);
                        }

                        // Cleared so that later selections of the same channel keep the edited
                        // values.
                        ChannelIsNew = false;
                    }

                    // Removing the handler before adding it keeps a single double-click
                    // subscription, however often this runs.
                    foreach (System.Windows.Forms.Control ctrl in pgrChannelProperties.Controls)
                    {
                        foreach (System.Windows.Forms.Control ctrl1 in ctrl.Controls)
                        {
                            ctrl1.MouseDoubleClick -= editOnDoubleClick;
                            ctrl1.MouseDoubleClick += editOnDoubleClick;
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Same steps as the overload above, but the channel index is passed in instead of read
        /// from the current row; SetChannelNumber uses this form.
        /// </summary>
        private void setProperties(string dranetraName, int channelindex)
        {
            if (Operators.CompareString(dranetraName, null, false) != 0)
            {
                if (dranetraName.Length == 0)
                {
                    return;
                }

                if (Operators.CompareString(dranetraName, GlobalFile.Language.GetString("*frmChannels_Channel_unbenutzt"), false) == 0 ||
                    Operators.CompareString(dranetraName, "-", false) == 0)
                {
                    pgrChannelProperties.SelectedObject = null;
                    pgrChannelProperties.Enabled = false;
                }
                else
                {
                    pgrChannelProperties.Enabled = true;
                    Channel c = new Channel(channelindex, ref ch_type);

                    if (ChannelIsNew)
                    {
                        c.setToDefaults();

                        try
                        {
                            ch_type.RemoteName[channelindex] = string.Empty;
                            ch_type.RemotePort[channelindex] = string.Empty;
                            ch_type.Username[channelindex] = string.Empty;
                            ch_type.Password[channelindex] = string.Empty;
                            ch_type.RemoteZusatz[channelindex] = string.Empty;
                        }
                        catch (Exception ex)
                        {
                            GlobalFile.WriteToErrorLog(ex.ToString());
                        }
                    }

                    pgrChannelProperties.SelectedObject = new ChannelPropertyDescriptorWrapper(c);

                    if (ChannelIsNew)
                    {
                        var label = pgrChannelProperties.SelectedGridItem;
                        while (label.Parent != null)
                        {
                            label = label.Parent;
                        }

                        foreach (System.Windows.Forms.GridItem item in label.GridItems)
                        {
                            c.setValue(channelindex, item.Label, ref ch_type);
                        }

                        ChannelIsNew = false;
                    }

                    foreach (System.Windows.Forms.Control ctrl in pgrChannelProperties.Controls)
                    {
                        foreach (System.Windows.Forms.Control ctrl1 in ctrl.Controls)
                        {
                            ctrl1.MouseDoubleClick -= editOnDoubleClick;
                            ctrl1.MouseDoubleClick += editOnDoubleClick;
                        }
                    }

                }
            }
        }


        /// <summary>
        /// Double-clicking a property steps its value: choice properties cycle, the checksum flag
        /// toggles, and counters count up and wrap to 0. The property is found by the translated
        /// label of the selected grid item, and the new value is set on the Channel behind the
        /// wrapper.
        /// </summary>
        private void editOnDoubleClick(object sender, MouseEventArgs e)
        {
            string varLabel = pgrChannelProperties.SelectedGridItem.Label;

            if (Operators.CompareString(varLabel, GlobalFile.Language.GetString("*frmChannels_Parity"), false) == 0)
            {
                // Parity cycles 0, 1, 2, 0.
                if (Operators.ConditionalCompareObjectEqual(pgrChannelProperties.SelectedGridItem.Value, 0, false))
                {
                    ((Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap).Parität = 1;
                }
                else if (Operators.ConditionalCompareObjectEqual(pgrChannelProperties.SelectedGridItem.Value, 1, false))
                {
                    ((Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap).Parität = 2;
                }
                else if (Operators.ConditionalCompareObjectEqual(pgrChannelProperties.SelectedGridItem.Value, 2, false))
                {
                    ((Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap).Parität = 0;
                }
            }
            else if (Operators.CompareString(varLabel, GlobalFile.Language.GetString("*frmChannels_Checksum"), false) == 0)
            {
                // The checksum flag toggles between true and false.
                if (Operators.ConditionalCompareObjectEqual(pgrChannelProperties.SelectedGridItem.Value, false, false))
                {
                    ((Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap).Checksumme = true;
                }
                else if (Operators.ConditionalCompareObjectEqual(pgrChannelProperties.SelectedGridItem.Value, true, false))
                {
                    ((Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap).Checksumme = false;
                }
            }
            else if (Operators.CompareString(varLabel, GlobalFile.Language.GetString("*frmChannels_FXTyp"), false) == 0)
            {
                // FX type toggles between 0 and 1.
                if (Operators.ConditionalCompareObjectEqual(pgrChannelProperties.SelectedGridItem.Value, 0, false))
                {
                    ((Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap).FXTyp = 1;
                }
                else if (Operators.ConditionalCompareObjectEqual(pgrChannelProperties.SelectedGridItem.Value, 1, false))
                {
                    ((Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap).FXTyp = 0;
                }
            }
            else if (Operators.CompareString(varLabel, GlobalFile.Language.GetString("*frmChannels_MTCPTyp"), false) == 0)
            {
                // The MTCP label toggles the same FXTyp property between 0 and 2; a value of 1
                // matches no branch and is left as it is.
                if (Operators.ConditionalCompareObjectEqual(pgrChannelProperties.SelectedGridItem.Value, 0, false))
                {
                    ((Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap).FXTyp = 2;
                }
                else if (Operators.ConditionalCompareObjectEqual(pgrChannelProperties.SelectedGridItem.Value, 2, false))
                {
                    ((Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap).FXTyp = 0;
                }
            }
            else if (Operators.CompareString(varLabel, GlobalFile.Language.GetString("*frmChannels_timeout"), false) == 0)
            {
                // The timeout counts up by one while it is below 32767 and restarts at 0 from
                // there. The boxed value is compared numerically.
                if (Operators.ConditionalCompareObjectLess(pgrChannelProperties.SelectedGridItem.Value, 32767, false))
                {
                    ((Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap).TimeOut += 1;
                }
                else
                {
                    ((Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap).TimeOut = 0;
                }
            }
            else if (Operators.CompareString(varLabel, GlobalFile.Language.GetString("*frmChannels_Wiederanlauf"), false) == 0)
            {
                // The restart value follows the same rule: below 32767 count up, otherwise 0.
                if (Operators.ConditionalCompareObjectLess(pgrChannelProperties.SelectedGridItem.Value, 32767, false))
                {
                    ((Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap).Wiederanlauf += 1;
                }
                else
                {
                    ((Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap).Wiederanlauf = 0;
                }
            }
            else if (Operators.CompareString(varLabel, GlobalFile.Language.GetString("*frmChannels_verbNr"), false) == 0)
            {
                // The connection number follows the same rule: below 32767 count up, otherwise 0.
                if (Operators.ConditionalCompareObjectLess(pgrChannelProperties.SelectedGridItem.Value, 32767, false))
                {
                    ((Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap).VerbindungsNr += 1;
                }
                else
                {
                    ((Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap).VerbindungsNr = 0;
                }
            }
            else if (Operators.CompareString(varLabel, GlobalFile.Language.GetString("*frmChannels_Kanal1Rate"), false) == 0)
            {
                // Rates run 0 to 13 and then restart: 12 becomes 13, and 13 becomes 0.
                if (Operators.ConditionalCompareObjectLess(pgrChannelProperties.SelectedGridItem.Value, 13, false))
                {
                    ((Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap).Kanal1Rate += 1;
                }
                else
                {
                    ((Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap).Kanal1Rate = 0;
                }
            }
            else if (Operators.CompareString(varLabel, GlobalFile.Language.GetString("*frmChannels_Kanal2Rate"), false) == 0)
            {
                if (Operators.ConditionalCompareObjectLess(pgrChannelProperties.SelectedGridItem.Value, 13, false))
                {
                    ((Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap).Kanal2Rate += 1;
                }
                else
                {
                    ((Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap).Kanal2Rate = 0;
                }
            }
            else if (Operators.CompareString(varLabel, GlobalFile.Language.GetString("*frmChannels_SPSTyp"), false) == 0)
            {
                // PLC type toggles between 0 and 1.
                if (Operators.ConditionalCompareObjectEqual(pgrChannelProperties.SelectedGridItem.Value, 0, false))
                {
                    ((Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap).SPSTyp = 1;
                }
                else if (Operators.ConditionalCompareObjectEqual(pgrChannelProperties.SelectedGridItem.Value, 1, false))
                {
                    ((Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap).SPSTyp = 0;
                }
            }
            else if (Operators.CompareString(varLabel, GlobalFile.Language.GetString("*frmChannels_AdrArt"), false) == 0)
            {
                // Addressing type cycles 0, 1, 2, 0.
                if (Operators.ConditionalCompareObjectEqual(pgrChannelProperties.SelectedGridItem.Value, 0, false))
                {
                    ((Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap).AdressierungsArt = 1;
                }
                else if (Operators.ConditionalCompareObjectEqual(pgrChannelProperties.SelectedGridItem.Value, 1, false))
                {
                    ((Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap).AdressierungsArt = 2;
                }
                else if (Operators.ConditionalCompareObjectEqual(pgrChannelProperties.SelectedGridItem.Value, 2, false))
                {
                    ((Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap).AdressierungsArt = 0;
                }
            }
            else if (Operators.CompareString(varLabel, GlobalFile.Language.GetString("*frmChannels_AuffrischIntervall"), false) == 0)
            {
                // The refresh interval counts up to 999 and then restarts at 0.
                if (Operators.ConditionalCompareObjectLess(pgrChannelProperties.SelectedGridItem.Value, 999, false))
                {
                    ((Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap).AuffrischIntervall += 1;
                }
                else
                {
                    ((Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap).AuffrischIntervall = 0;
                }
            }
            else if (Operators.CompareString(varLabel, GlobalFile.Language.GetString("*frmChannels_S7-Typ"), false) == 0)
            {
                // S7 type toggles between 0 and 1.
                if (Operators.ConditionalCompareObjectEqual(pgrChannelProperties.SelectedGridItem.Value, 0, false))
                {
                    ((Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap).S7Typ = 1;
                }
                else if (Operators.ConditionalCompareObjectEqual(pgrChannelProperties.SelectedGridItem.Value, 1, false))
                {
                    ((Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap).S7Typ = 0;
                }
            }
            else if (Operators.CompareString(varLabel, GlobalFile.Language.GetString("*frmChannels_transmitProt"), false) == 0)
            {
                if (Operators.ConditionalCompareObjectEqual(pgrChannelProperties.SelectedGridItem.Value, 0, false))
                {
                    ((Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap).ÜbertragungsProtokoll = 1;
                }
                else if (Operators.ConditionalCompareObjectEqual(pgrChannelProperties.SelectedGridItem.Value, 1, false))
                {
                    ((Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap).ÜbertragungsProtokoll = 0;
                }
            }
            else if (Operators.CompareString(varLabel, GlobalFile.Language.GetString("*frmChannels_ProtokollFormat"), false) == 0)
            {
                if (Operators.ConditionalCompareObjectEqual(pgrChannelProperties.SelectedGridItem.Value, 0, false))
                {
                    ((Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap).ProtokollFormat = 1;
                }
                else if (Operators.ConditionalCompareObjectEqual(pgrChannelProperties.SelectedGridItem.Value, 1, false))
                {
                    ((Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap).ProtokollFormat = 0;
                }
            }
            else if (Operators.CompareString(varLabel, GlobalFile.Language.GetString("*frmChannels_Datenformat"), false) == 0)
            {
                // Data format swaps 7 and 8, and the grid is repainted so that the new value
                // shows.
                if (Operators.ConditionalCompareObjectEqual(pgrChannelProperties.SelectedGridItem.Value, 7, false))
                {
                    ((Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap).Datenformat = 8;
                }
                else if (Operators.ConditionalCompareObjectEqual(pgrChannelProperties.SelectedGridItem.Value, 8, false))
                {
                    ((Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap).Datenformat = 7;
                }

                pgrChannelProperties.Refresh();
            }
            else if (Operators.CompareString(varLabel, GlobalFile.Language.GetString("*frmChannels_StopBit"), false) == 0)
            {
                // Stop bits swap 1 and 2.
                if (Operators.ConditionalCompareObjectEqual(pgrChannelProperties.SelectedGridItem.Value, 1, false))
                {
                    ((Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap).StopBit = 2;
                }
                else if (Operators.ConditionalCompareObjectEqual(pgrChannelProperties.SelectedGridItem.Value, 2, false))
                {
                    ((Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap).StopBit = 1;
                }

                pgrChannelProperties.Refresh();
            }
            else if (Operators.CompareString(varLabel, GlobalFile.Language.GetString("*frmChannels_Signal"), false) == 0)
            {
                // Signal cycles 0, 1, 2, 3, 0.
                if (Operators.ConditionalCompareObjectEqual(pgrChannelProperties.SelectedGridItem.Value, 0, false))
                {
                    ((Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap).Signal = 1;
                }
                else if (Operators.ConditionalCompareObjectEqual(pgrChannelProperties.SelectedGridItem.Value, 1, false))
                {
                    ((Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap).Signal = 2;
                }
                else if (Operators.ConditionalCompareObjectEqual(pgrChannelProperties.SelectedGridItem.Value, 2, false))
                {
                    ((Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap).Signal = 3;
                }
                else if (Operators.ConditionalCompareObjectEqual(pgrChannelProperties.SelectedGridItem.Value, 3, false))
                {
                    ((Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap).Signal = 0;
                }

                pgrChannelProperties.Refresh();
            }
            else if (Operators.CompareString(varLabel, GlobalFile.Language.GetString("*frmChannels_Handshake"), false) == 0)
            {
                // Handshake steps from 0 to 4; a value of 4 matches no branch and stays.
                if (Operators.ConditionalCompareObjectEqual(pgrChannelProperties.SelectedGridItem.Value, 0, false))
                {
                    ((Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap).Handshake = 1;
                }
                else if (Operators.ConditionalCompareObjectEqual(pgrChannelProperties.SelectedGridItem.Value, 1, false))
                {
                    ((Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap).Handshake = 2;
                }
                else if (Operators.ConditionalCompareObjectEqual(pgrChannelProperties.SelectedGridItem.Value, 2, false))
                {
                    ((Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap).Handshake = 3;
                }
                else if (Operators.ConditionalCompareObjectEqual(pgrChannelProperties.SelectedGridItem.Value, 3, false))
                {
                    ((Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap).Handshake = 4;
                }

                pgrChannelProperties.Refresh();
            }
        }

        private void dgvVKK_DataError(object sender, DataGridViewDataErrorEventArgs e)
        {
            // Handling this event keeps the grid from showing its own error dialog, and Cancel
            // rejects the value that failed.
            e.Cancel = true;
        }

        /// <summary>
        /// The grid reuses its combo editing control, so each handler is removed before it is added
        /// to stay subscribed once.
        /// </summary>
        private void dgvVKK_EditingControlShowing(object sender, DataGridViewEditingControlShowingEventArgs e)
        {
            if (e.Control != null && e.Control is DataGridViewComboBoxEditingControl)
            {
                // The drop-down is taller when the extended channel list is in use.
                if (GlobalFile.GetChannelCount() > 18)
                {
                    ((DataGridViewComboBoxEditingControl)e.Control).DropDownHeight = 800;
                }
                else
                {
                    ((DataGridViewComboBoxEditingControl)e.Control).DropDownHeight = 500;
                }

                ((DataGridViewComboBoxEditingControl)e.Control).SelectedIndexChanged -= channelChanged;
                ((DataGridViewComboBoxEditingControl)e.Control).SelectedIndexChanged += channelChanged;

                ((DataGridViewComboBoxEditingControl)e.Control).MouseWheel -= ComboBox_MouseWheel;
                ((DataGridViewComboBoxEditingControl)e.Control).MouseWheel += ComboBox_MouseWheel;

                ((DataGridViewComboBoxEditingControl)e.Control).KeyDown -= ComboBox_KeyDown;
                ((DataGridViewComboBoxEditingControl)e.Control).KeyDown += ComboBox_KeyDown;
            }
        }

        /// <summary>
        /// Returns the help topic for the type name shown in the current channel's row. If that
        /// name belongs to a different type than ch_type holds, the type is stored and ChannelIsNew
        /// is set, as channelChanged does. An unknown name gives 0, and so does an error after its
        /// message box.
        /// </summary>
        private int getKanalHelpTopic()
        {
            int tmp = 0;
            try
            {
                // Row currentChannel + 1 is the current channel's row.
                string vkName = dgvVKK[1, currentChannel + 1].Value.ToString();
                int loopTo = Information.UBound(GlobalFile.ChannelNames, 1) - 1;
                for (int i = 0; i <= loopTo; i++)
                {
                    if (Operators.CompareString(GlobalFile.ChannelNames[i].Name.Trim(), vkName, false) == 0)
                    {
                        if (ch_type.Kanal[currentChannel, 0] != i)
                        {
                            ChannelIsNew = true;
                            ch_type.Kanal[currentChannel, 0] = (short)i;
                        }
                        tmp = GlobalFile.ChannelNames[i].HelpTopic;
                        break;
                    }
                }
            }
            catch (Exception ex)
            {
                Interaction.MsgBox("Error GetKanalHelpTopic" + "\r\n" + ex.ToString(), MsgBoxStyle.OkOnly);
            }

            return tmp;
        }

        /// <summary>
        /// Runs when a type is picked in a combo cell. The pick is committed first, so the cell's
        /// Value holds the new name. The name is then matched against ChannelNames; a changed type
        /// is stored with ChannelIsNew set so that setProperties loads defaults, and the project is
        /// marked changed. A name without a match changes nothing.
        /// </summary>
        private void channelChanged(object sender, EventArgs e)
        {
            dgvVKK.NotifyCurrentCellDirty(true);
            dgvVKK.CommitEdit(DataGridViewDataErrorContexts.Commit);
            string vkName = dgvVKK[1, currentChannel + 1].Value.ToString();
            // Searches the same range as initializeGrid, stopping one short of UBound.
            int loopTo = Information.UBound(GlobalFile.ChannelNames, 1) - 1;
            for (int i = 0; i <= loopTo; i++)
            {
                if (Operators.CompareString(GlobalFile.ChannelNames[i].Name.Trim(), vkName, false) == 0)
                {
                    if (ch_type.Kanal[currentChannel, 0] != i)
                    {
                        ChannelIsNew = true;
                        ch_type.Kanal[currentChannel, 0] = (short)i;
                    }

                    setProperties(vkName);
                    GlobalFile.SetChangeFlag(true);
                    break;
                }
            }
        }

        /// <summary>
        /// Copies one edited property from the Channel into ch_type, chosen by the translated label
        /// of the changed item. Kanal[channel, 0] holds the type, and slots 1 to 8 hold numbers or
        /// bit flags whose meaning depends on the type. Strings go to RemoteName, RemotePort,
        /// Username or Password. A label without a branch still marks the project changed but
        /// stores nothing.
        /// </summary>
        private void pgrChannelProperties_PropertyValueChanged(object s, PropertyValueChangedEventArgs e)
        {
            Channel c = (Channel)((ChannelPropertyDescriptorWrapper)pgrChannelProperties.SelectedObject).Unwrap;
            GlobalFile.SetChangeFlag(true);
            string prp = e.ChangedItem.Label;

            if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_Channel_Alias_Name"), false) == 0)
            {
                ch_type.Channel_Alias_Name[currentChannel] = c.Channel_Alias_Name;
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_Fehlertoleranz"), false) == 0)
            {
                ch_type.Kanal[currentChannel, 4] = (short)c.Fehlertoleranz;
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_Schnittstelle"), false) == 0)
            {
                ch_type.Kanal[currentChannel, 1] = (short)c.SchnittstellenNr;
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_Speed"), false) == 0)
            {
                // The baud rate is stored in tens: 9600 becomes 960, and 115200 becomes 11520.
                ch_type.Kanal[currentChannel, 5] = (short)Math.Round(c.Baudrate / 10d);
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_Datenformat"), false) == 0)
            {
                // Slot 6 packs the serial settings: bit 0 is set for 7 data bits, bit 1 for 2 stop
                // bits, and bits 2 and 3 hold the parity.
                if (c.Datenformat == 8)
                {
                    ch_type.Kanal[currentChannel, 6] = GlobalFile.ClearBit16(ref ch_type.Kanal[currentChannel, 6], 0);
                }
                else if (c.Datenformat == 7)
                {
                    ch_type.Kanal[currentChannel, 6] = GlobalFile.SetBit16(ref ch_type.Kanal[currentChannel, 6], 0);
                }
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_StopBit"), false) == 0)
            {
                if (c.StopBit == 1)
                {
                    ch_type.Kanal[currentChannel, 6] = GlobalFile.ClearBit16(ref ch_type.Kanal[currentChannel, 6], 1);
                }
                else if (c.StopBit == 2)
                {
                    ch_type.Kanal[currentChannel, 6] = GlobalFile.SetBit16(ref ch_type.Kanal[currentChannel, 6], 1);
                }
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_Parity"), false) == 0)
            {
                // Parity 0 clears bit 2 and sets bit 3; 1 sets bit 2 and clears bit 3; 2 sets
                // both. Any other value leaves the bits as they are.
                if (c.Parität == 0)
                {
                    ch_type.Kanal[currentChannel, 6] = GlobalFile.ClearBit16(ref ch_type.Kanal[currentChannel, 6], 2);
                    ch_type.Kanal[currentChannel, 6] = GlobalFile.SetBit16(ref ch_type.Kanal[currentChannel, 6], 3);
                }
                else if (c.Parität == 1)
                {
                    ch_type.Kanal[currentChannel, 6] = GlobalFile.SetBit16(ref ch_type.Kanal[currentChannel, 6], 2);
                    ch_type.Kanal[currentChannel, 6] = GlobalFile.ClearBit16(ref ch_type.Kanal[currentChannel, 6], 3);
                }
                else if (c.Parität == 2)
                {
                    ch_type.Kanal[currentChannel, 6] = GlobalFile.SetBit16(ref ch_type.Kanal[currentChannel, 6], 2);
                    ch_type.Kanal[currentChannel, 6] = GlobalFile.SetBit16(ref ch_type.Kanal[currentChannel, 6], 3);
                }
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_Checksum"), false) == 0)
            {
                if (c.Checksumme)
                {
                    ch_type.Kanal[currentChannel, 7] = GlobalFile.SetBit16(ref ch_type.Kanal[currentChannel, 7], 0);
                }
                else if (!c.Checksumme)
                {
                    ch_type.Kanal[currentChannel, 7] = GlobalFile.ClearBit16(ref ch_type.Kanal[currentChannel, 7], 0);
                }
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_ProtokollFormat"), false) == 0)
            {
                // For type 1 the format lives in bit 1 of slot 7: 1 sets it, 2 clears it, and
                // other values change nothing. For every other type it is bit 0, cleared only for
                // 0.
                switch (c.dranetraNr)
                {
                    case 1:
                        {
                            if (c.ProtokollFormat == 1)
                            {
                                ch_type.Kanal[currentChannel, 7] = GlobalFile.SetBit16(ref ch_type.Kanal[currentChannel, 7], 1);
                            }
                            else if (c.ProtokollFormat == 2)
                            {
                                ch_type.Kanal[currentChannel, 7] = GlobalFile.ClearBit16(ref ch_type.Kanal[currentChannel, 7], 1);
                            }

                            break;
                        }

                    default:
                        {
                            if (c.ProtokollFormat == 0)
                            {
                                ch_type.Kanal[currentChannel, 7] = GlobalFile.ClearBit16(ref ch_type.Kanal[currentChannel, 7], 0);
                            }
                            else
                            {
                                ch_type.Kanal[currentChannel, 7] = GlobalFile.SetBit16(ref ch_type.Kanal[currentChannel, 7], 0);
                            }

                            break;
                        }
                }
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_MPIAdr"), false) == 0)
            {
                ch_type.Kanal[currentChannel, 7] = (short)c.MPIAdresse;
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_LastMPIAdr"), false) == 0)
            {
                // The type name in the current cell picks the slot: one specific card name stores
                // the address in slot 6, and every other type stores it in slot 3.
                string vkName = dgvVKK.CurrentCell.Value.ToString();
                if (Operators.CompareString(vkName, "S7 MPI-Card (Woehrle)", false) == 0)
                {
                    ch_type.Kanal[currentChannel, 6] = (short)c.LastMPIAdresse;
                }
                else
                {
                    ch_type.Kanal[currentChannel, 3] = (short)c.LastMPIAdresse;
                }
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_PPIAdr"), false) == 0)
            {
                ch_type.Kanal[currentChannel, 7] = (short)c.PPIAdresse;
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_timeout"), false) == 0)
            {
                // One specific device name keeps its timeout in slot 6; every other type keeps it
                // in slot 2.
                string vkName = dgvVKK.CurrentCell.Value.ToString();
                if (Operators.CompareString(vkName, "ESD CANBUS NovoTron", false) == 0)
                {
                    ch_type.Kanal[currentChannel, 6] = (short)c.TimeOut;
                }
                else
                {
                    ch_type.Kanal[currentChannel, 2] = (short)c.TimeOut;
                }
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_RemoteName"), false) == 0)
            {
                ch_type.RemoteName[currentChannel] = c.RemoteName;
                // Channel index 8 is the TCP/IP entry in row 9. A non-empty remote name marks it
                // as type 998, which SetChannelNumber recognises, and an empty name resets it to
                // 0.
                if (currentChannel == 8)
                {
                    if (Operators.CompareString(c.RemoteName, string.Empty, false) != 0)
                    {
                        ch_type.Kanal[currentChannel, 0] = 998;
                    }
                    else
                    {
                        ch_type.Kanal[currentChannel, 0] = 0;
                    }
                }
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_LokalIPAdresse"), false) == 0)
            {
                // The local IP address shares RemotePort with several other labels; which label
                // applies depends on the type.
                ch_type.RemotePort[currentChannel] = c.LokalIPAdresse;
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_ServerName"), false) == 0)
            {
                ch_type.RemoteName[currentChannel] = c.ServerName;
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_TSAP"), false) == 0)
            {
                ch_type.RemotePort[currentChannel] = c.TSAP;
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_LoginData"), false) == 0)
            {
                ch_type.RemotePort[currentChannel] = c.LoginData;
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_ReadWritePort"), false) == 0)
            {
                ch_type.RemotePort[currentChannel] = c.ReadWritePort;
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_transmitProt"), false) == 0)
            {
                if (c.ÜbertragungsProtokoll == 0)
                {
                    ch_type.Kanal[currentChannel, 7] = GlobalFile.ClearBit16(ref ch_type.Kanal[currentChannel, 7], 0);
                }
                else
                {
                    ch_type.Kanal[currentChannel, 7] = GlobalFile.SetBit16(ref ch_type.Kanal[currentChannel, 7], 0);
                }
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_KNXAdressierung"), false) == 0)
            {
                // This label reuses the transmit protocol value. Protocol 0 clears bit 0 and
                // presets a fixed remote name; any other value sets bit 0 and empties the name.
                // setProperties then rebuilds the grid so that the new name shows.
                if (c.ÜbertragungsProtokoll == 0)
                {
                    ch_type.Kanal[currentChannel, 7] = GlobalFile.ClearBit16(ref ch_type.Kanal[currentChannel, 7], 0);
                    c.RemoteName = "224.0.23.12";
                    ch_type.RemoteName[currentChannel] = c.RemoteName;
                }
                else
                {
                    ch_type.Kanal[currentChannel, 7] = GlobalFile.SetBit16(ref ch_type.Kanal[currentChannel, 7], 0);
                    c.RemoteName = string.Empty;
                    ch_type.RemoteName[currentChannel] = c.RemoteName;
                }

                setProperties(dgvVKK.CurrentRow.Cells[1].Value.ToString());
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_transmitProtSAIA"), false) == 0)
            {
                if (c.ÜbertragungsProtokoll == 0)
                {
                    ch_type.Kanal[currentChannel, 7] = GlobalFile.ClearBit16(ref ch_type.Kanal[currentChannel, 7], 0);
                }
                else
                {
                    ch_type.Kanal[currentChannel, 7] = GlobalFile.SetBit16(ref ch_type.Kanal[currentChannel, 7], 0);
                }

                // For the listed types the protocol also sets slot 5: 0 for protocol 1, otherwise
                // 960, or 120 for type 46. The grid is rebuilt afterwards. Other types only get
                // the bit.
                switch (ch_type.Kanal[currentChannel, 0])
                {
                    case 13:
                    case 46:
                    case 76:
                    case 85:
                    case 96:
                    case 109:
                    case 112:
                        {
                            if (c.ÜbertragungsProtokoll == 1)
                            {
                                ch_type.Kanal[currentChannel, 5] = 0;
                            }
                            else
                            {
                                ch_type.Kanal[currentChannel, 5] = 960;
                                if (ch_type.Kanal[currentChannel, 0] == 46)
                                {
                                    ch_type.Kanal[currentChannel, 5] = 120;
                                }
                            }

                            setProperties(dgvVKK.CurrentRow.Cells[1].Value.ToString());
                            break;
                        }
                }
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_verbNr"), false) == 0)
            {
                // Slot 1 also holds the interface number and the port address, depending on the
                // type.
                ch_type.Kanal[currentChannel, 1] = (short)c.VerbindungsNr;
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_DeviceName"), false) == 0)
            {
                ch_type.RemoteName[currentChannel] = c.DeviceName;
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_S7-Typ"), false) == 0)
            {
                ch_type.Kanal[currentChannel, 7] = (short)c.S7Typ;
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_MPIAdrCard"), false) == 0)
            {
                ch_type.Kanal[currentChannel, 7] = (short)c.MPIAdresseCard;
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_SpeicherAdr"), false) == 0)
            {
                ch_type.Kanal[currentChannel, 2] = c.SpeicherAdresse;
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_IRQAdr"), false) == 0)
            {
                ch_type.Kanal[currentChannel, 3] = (short)c.IRQAdresse;
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_Port"), false) == 0)
            {
                ch_type.RemotePort[currentChannel] = c.Port;
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_PortAdr"), false) == 0)
            {
                ch_type.Kanal[currentChannel, 1] = c.PortAdresse;
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_LokRemotePort"), false) == 0)
            {
                ch_type.RemotePort[currentChannel] = c.LokalRemotePort;
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_AdrArt"), false) == 0)
            {
                ch_type.Kanal[currentChannel, 7] = (short)c.AdressierungsArt;
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_PhProjektPfad"), false) == 0)
            {
                ch_type.RemoteName[currentChannel] = c.PhoenixProjektPfad;
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_AuffrischIntervall"), false) == 0)
            {
                // Slot 5 is shared with the baud rate and the first rate; the type decides which
                // one applies.
                ch_type.Kanal[currentChannel, 5] = (short)c.AuffrischIntervall;
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_FXTyp"), false) == 0)
            {
                // FX type 1 sets bit 1 of slot 7, and 0 clears it.
                if (c.FXTyp == 0)
                {
                    ch_type.Kanal[currentChannel, 7] = GlobalFile.ClearBit16(ref ch_type.Kanal[currentChannel, 7], 1);
                }
                else if (c.FXTyp == 1)
                {
                    ch_type.Kanal[currentChannel, 7] = GlobalFile.SetBit16(ref ch_type.Kanal[currentChannel, 7], 1);
                }
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_MTCPTyp"), false) == 0)
            {
                // Under the MTCP label any FXTyp other than 0 sets bit 1, so the value 2 from the
                // double-click cycle sets it.
                switch (c.FXTyp)
                {
                    case 0:
                        {
                            ch_type.Kanal[currentChannel, 7] = GlobalFile.ClearBit16(ref ch_type.Kanal[currentChannel, 7], 1);
                            break;
                        }

                    default:
                        {
                            ch_type.Kanal[currentChannel, 7] = GlobalFile.SetBit16(ref ch_type.Kanal[currentChannel, 7], 1);
                            break;
                        }
                }
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_StatNr"), false) == 0)
            {
                ch_type.Kanal[currentChannel, 3] = (short)c.StationsNr;
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_Kanal1Rate"), false) == 0)
            {
                ch_type.Kanal[currentChannel, 5] = (short)c.Kanal1Rate;
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_Kanal2Rate"), false) == 0)
            {
                ch_type.Kanal[currentChannel, 8] = (short)c.Kanal2Rate;
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_Wiederanlauf"), false) == 0)
            {
                ch_type.Kanal[currentChannel, 7] = (short)c.Wiederanlauf;
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_DDETopic"), false) == 0)
            {
                ch_type.RemotePort[currentChannel] = c.Port;
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_DDEServer"), false) == 0)
            {
                ch_type.RemoteName[currentChannel] = c.RemoteName;
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_SPSTyp"), false) == 0)
            {
                ch_type.Kanal[currentChannel, 7] = (short)c.SPSTyp;
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_ClientID"), false) == 0)
            {
                ch_type.RemotePort[currentChannel] = c.ClientID;
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_SAP_ID"), false) == 0)
            {
                ch_type.RemotePort[currentChannel] = c.SAPID;
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_SP"), false) == 0)
            {
                ch_type.RemotePort[currentChannel] = c.SpecialParameter;
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_Username"), false) == 0)
            {
                ch_type.Username[currentChannel] = c.UserName;
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_ApiConsumer"), false) == 0)
            {
                ch_type.Username[currentChannel] = c.ApiConsumer;
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_Password"), false) == 0)
            {
                // The password is kept here as plain text and is encoded only in btnOK_Click.
                ch_type.Password[currentChannel] = c.PasswordKlartext;
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_Token"), false) == 0)
            {
                ch_type.Password[currentChannel] = c.Token;
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_ReportName"), false) == 0)
            {
                ch_type.RemoteName[currentChannel] = c.ReportName;
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_Community"), false) == 0)
            {
                ch_type.RemotePort[currentChannel] = c.Community;
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_Signal"), false) == 0)
            {
                // Signal is a two-bit value in bits 0 and 1 of slot 7: 0 clears both, 1 sets bit
                // 0, 2 sets bit 1, and 3 sets both. Any other value clears the whole slot.
                switch (c.Signal)
                {
                    case 0:
                        {
                            ch_type.Kanal[currentChannel, 7] = GlobalFile.ClearBit16(ref ch_type.Kanal[currentChannel, 7], 0);
                            ch_type.Kanal[currentChannel, 7] = GlobalFile.ClearBit16(ref ch_type.Kanal[currentChannel, 7], 1);
                            break;
                        }
                    case 1:
                        {
                            ch_type.Kanal[currentChannel, 7] = GlobalFile.SetBit16(ref ch_type.Kanal[currentChannel, 7], 0);
                            ch_type.Kanal[currentChannel, 7] = GlobalFile.ClearBit16(ref ch_type.Kanal[currentChannel, 7], 1);
                            break;
                        }
                    case 2:
                        {
                            ch_type.Kanal[currentChannel, 7] = GlobalFile.ClearBit16(ref ch_type.Kanal[currentChannel, 7], 0);
                            ch_type.Kanal[currentChannel, 7] = GlobalFile.SetBit16(ref ch_type.Kanal[currentChannel, 7], 1);
                            break;
                        }
                    case 3:
                        {
                            ch_type.Kanal[currentChannel, 7] = GlobalFile.SetBit16(ref ch_type.Kanal[currentChannel, 7], 0);
                            ch_type.Kanal[currentChannel, 7] = GlobalFile.SetBit16(ref ch_type.Kanal[currentChannel, 7], 1);
                            break;
                        }

                    default:
                        {
                            ch_type.Kanal[currentChannel, 7] = 0;
                            break;
                        }
                }
            }
            else if (Operators.CompareString(prp, GlobalFile.Language.GetString("*frmChannels_Handshake"), false) == 0)
            {
                // Handshake uses bits 2 and 3 in the same way. Values outside 0 to 3, such as 4
                // from the double-click cycle, leave the bits unchanged.
                switch (c.Handshake)
                {
                    case 0:
                        {
                            ch_type.Kanal[currentChannel, 7] = GlobalFile.ClearBit16(ref ch_type.Kanal[currentChannel, 7], 2);
                            ch_type.Kanal[currentChannel, 7] = GlobalFile.ClearBit16(ref ch_type.Kanal[currentChannel, 7], 3);
                            break;
                        }
                    case 1:
                        {
                            ch_type.Kanal[currentChannel, 7] = GlobalFile.SetBit16(ref ch_type.Kanal[currentChannel, 7], 2);
                            ch_type.Kanal[currentChannel, 7] = GlobalFile.ClearBit16(ref ch_type.Kanal[currentChannel, 7], 3);
                            break;
                        }
                    case 2:
                        {
                            ch_type.Kanal[currentChannel, 7] = GlobalFile.ClearBit16(ref ch_type.Kanal[currentChannel, 7], 2);
                            ch_type.Kanal[currentChannel, 7] = GlobalFile.SetBit16(ref ch_type.Kanal[currentChannel, 7], 3);
                            break;
                        }
                    case 3:
                        {
                            ch_type.Kanal[currentChannel, 7] = GlobalFile.SetBit16(ref ch_type.Kanal[currentChannel, 7], 2);
                            ch_type.Kanal[currentChannel, 7] = GlobalFile.SetBit16(ref ch_type.Kanal[currentChannel, 7], 3);
                            break;
                        }
                }
            }
        }

        /// <summary>
        /// Moves the keyboard focus into the property grid's edit box and selects its text, but
        /// only while a property row is selected. Property rows are recognised by the internal
        /// entry type name that ToString returns, so category rows do nothing. Errors are ignored.
        /// </summary>
        private void EditOnEnterOrF2()
        {
            try
            {
                if (pgrChannelProperties.SelectedGridItem != null)
                {
                    if (pgrChannelProperties.SelectedGridItem.ToString().StartsWith("System.Windows.Forms.PropertyGridInternal.PropertyDescriptorGridEntry"))
                    {
                        foreach (Control ctrl in pgrChannelProperties.Controls)
                        {
                            foreach (Control ctrl1 in ctrl.Controls)
                            {
                                if (ctrl1 is TextBox)
                                {
                                    ctrl1.Focus();
                                    ((TextBox)ctrl1).SelectAll();
                                    return;
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception)
            {
            }
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // Writes ch_type back to the project for every channel the device has, then closes the
            // window.
            int loopTo = GlobalFile.GetChannelCount() - 1;
            for (int i = 0; i <= loopTo; i++)
            {
                int loopTo1 = 19;
                for (int j = 0; j <= loopTo1; j++)
                {
                    GlobalFile.glbProject.Kanal[i, j] = ch_type.Kanal[i, j];
                }

                GlobalFile.glbProject.RemoteName[i] = ch_type.RemoteName[i];
                GlobalFile.glbProject.RemotePort[i] = ch_type.RemotePort[i];
                GlobalFile.glbProject.RemoteZusatz[i] = ch_type.RemoteZusatz[i];
                // User name and encoded password are appended to RemotePort, each after character
                // 255, only when either one is non-empty; frmKanäle_Load splits them again.
                if (ch_type.Username[i].Length > 0 || ch_type.Password[i].Length > 0)
                {
                    GlobalFile.glbProject.RemotePort[i] = GlobalFile.glbProject.RemotePort[i] + Strings.Chr(255) + ch_type.Username[i] + Strings.Chr(255) + GlobalFile.XOREncryptDecrypt(ch_type.Password[i]);
                }

                GlobalFile.glbProject.Channel_Alias_Names[i] = ch_type.Channel_Alias_Name[i];
            }

            Close();

            // After closing, the project tree, if it is open, is told to refresh its names.
            if (GlobalFile.frm_ProjectTreeview0 != null)
            {
                GlobalFile.frm_ProjectTreeview0.ChangeName_in_Structure("", "");
                GlobalFile.frm_ProjectTreeview0.VonAussenAktualisieren();
            }
        }

        /// <summary>
        /// The handlers are attached in code. The flags start restricted to five channels until
        /// frmKanäle_Load reads the version.
        /// </summary>
        public frmKanäle()
        {
            FormClosing += frmKanäle_FormClosing;
            this.HelpRequested += frmKanäle_HelpRequested;
            this.KeyDown += frmKanäle_KeyDown;
            this.KeyUp += frmKanäle_KeyUp;
            Load += frmKanäle_Load;

            only5Channels = true;
            only2Channels = false;
            InitializeComponent();
        }

        /// <summary>
        /// While the list is closed, the wheel event is marked handled, so scrolling over a combo
        /// cell does not change the type. WinForms passes wheel events as HandledMouseEventArgs.
        /// </summary>
        private void ComboBox_MouseWheel(object sender, MouseEventArgs e)
        {
            if (!((ComboBox)sender).DroppedDown)
            {
                var handledArgs = (HandledMouseEventArgs)e;
                handledArgs.Handled = true;
            }
        }
        /// <summary>
        /// Enter opens the list. Up and Down are swallowed while the list is closed, so they do not
        /// change the type.
        /// </summary>
        private void ComboBox_KeyDown(object sender, KeyEventArgs e)
        {
            var key = e.KeyCode;
            if (key == Keys.Return)
            {
                if (!((ComboBox)sender).DroppedDown)
                    ((ComboBox)sender).DroppedDown = true;
            }
            else if (key == Keys.Up || key == Keys.Down)
            {
                if (!((ComboBox)sender).DroppedDown)
                    e.Handled = true;
            }
        }
        private void dgvVKK_MouseWheel(object sender, MouseEventArgs e)
        {
            var handledArgs = (HandledMouseEventArgs)e;
        }

        /// <summary>
        /// A right-click opens the context menu at the mouse position, with the copy entry labelled
        /// by row number, type name and alias. The row taken is the first selected row, not
        /// necessarily the clicked one. Rows 0 and 9 to 19 get no menu.
        /// </summary>
        private void dgvVKK_CellMouseClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            if (e.Button == MouseButtons.Right)
            {

                if (dgvVKK.SelectedRows != null && dgvVKK.SelectedRows.Count > 0)
                {
                    int SelectedRowIndex = dgvVKK.SelectedRows[0].Index;
                    switch (SelectedRowIndex)
                    {
                        case 0:
                        case 9:
                        case 10:
                        case 11:
                        case 12:
                        case 13:
                        case 14:
                        case 15:
                        case 16:
                        case 17:
                        case 18:
                        case 19:
                            {
                                return;
                            }
                        case 1:
                        case 2:
                        case 3:
                        case 4:
                        case 5:
                        case 6:
                        case 7:
                        case 8:
                            {
                                break;
                            }
                    }

                    ModApi.PointApi po = default(ModApi.PointApi);
                    // The cursor position comes from the system call in screen coordinates, which
                    // is what ContextMenuStrip.Show expects.
                    int t = ModApi.GetCursorPos(ref po);
                    Point s = new Point();
                    s.X = po.x;
                    s.Y = po.y;


                    string tex = "";

                    tex = GlobalFile.Language.GetString("*Channel_Copy") + " [" + SelectedRowIndex.ToString() + "] ";
                    // Row r maps to channel r - 1, so row 3 reads ch_type index 2.
                    int Kanal = ch_type.Kanal[SelectedRowIndex-1, 0];
                    if (Kanal > 0 && GlobalFile.ChannelNames[Kanal].Name != null && GlobalFile.ChannelNames[Kanal].Name.Trim().Length > 0)
                    {
                        tex = tex + GlobalFile.ChannelNames[Kanal].Name.Trim() + " ";
                    }

                    if (ch_type.Channel_Alias_Name[SelectedRowIndex-1] != null && ch_type.Channel_Alias_Name[SelectedRowIndex-1].Length > 0)
                    {
                        tex = tex + ch_type.Channel_Alias_Name[SelectedRowIndex-1];
                    }

                    // Despite its name, this menu item carries the copy text and runs the copy
                    // handler below.
                    ChannelClearToolStripMenuItem.Text = tex;

                    ContextMenuStrip1.Show(s);
                }
            }
        }

        /// <summary>
        /// Copies the selected channel's settings to a range of channels that the user types in.
        /// The source is the selected row's channel, or index 0 when no row is selected.
        /// </summary>
        private void ChannelClearToolStripMenuItem_Click(object sender, EventArgs e)
        {
            try
            {
                string tStr = "";

                int CuKa = 0;
                int Zeila = -1;
                if (dgvVKK.SelectedRows != null && dgvVKK.SelectedRows.Count > 0)
                {
                    CuKa = dgvVKK.SelectedRows[0].Index - 1;
                }
                // The suggested target is the first channel with type 0, shown 1-based. Indexes 8
                // to 18 are never suggested, and no suggestion is made if every channel is in use.
                for (int i = 0; i < GlobalFile.GetChannelCount(); i++)
                {
                    if (i >= 8 && i <= 18)
                    {
                        continue;
                    }

                    if (ch_type.Kanal[i, 0] == 0)
                    {
                        Zeila = i + 1;
                        tStr = Zeila.ToString();
                        break;
                    }
                }

                // Input is a 1-based number or a range "a-b"; a cancelled or empty box returns ""
                // and nothing happens.
                tStr = Interaction.InputBox(GlobalFile.Language.GetString("*Channel_Copy_Description"), GlobalFile.Language.GetString("*Channel_Copy"), tStr);
                if (tStr.Length >= 1)
                {
                    int iStart;
                    int iEnde;

                    try
                    {

                        if (Strings.InStr(1, tStr, "-", CompareMethod.Binary) > 0)
                        {
                            var xAr = Strings.Split(tStr, "-");
                            // Exactly one dash is required; anything else returns without changes.
                            // Text that is not a number throws in ToInteger and is reported.
                            if (xAr.Length == 2)
                            {
                                iStart = Conversions.ToInteger(xAr[0].Trim());
                                iEnde = Conversions.ToInteger(xAr[1].Trim());
                            }
                            else
                            {
                                return;
                            }
                        }
                        else
                        {
                            iStart = Conversions.ToInteger(tStr.Trim());
                            iEnde = iStart;
                        }
                    }
                    catch (Exception ex)
                    {
                        GlobalFile.WriteToErrorLog(ex.ToString());
                        Interaction.MsgBox(ex.Message, MsgBoxStyle.Exclamation);
                        return;
                    }

                    // Übergabe in 0-Based
                    if (iStart > 0)
                    {
                        // Only positive values are decreased, so 0 stays 0. For example, "3-5"
                        // becomes indexes 2 to 4.
                        iStart = iStart - 1;
                    }
                    if (iEnde > 0)
                    {
                        iEnde = iEnde - 1;
                    }

                    // Ende Übergabe 0-Based

                    if (iStart < 0)
                    {
                        // Both ends are clamped into the channel range.
                        iStart = 0;
                    }
                    if (iStart > GlobalFile.GetChannelCount() - 1)
                    {
                        iStart = GlobalFile.GetChannelCount() - 1;
                    }
                    if (iEnde > GlobalFile.GetChannelCount() - 1)
                    {
                        iEnde = GlobalFile.GetChannelCount() - 1;
                    }

                    if (iStart > iEnde)
                    {
                        // A reversed range shrinks to its start, so "5-3" copies to index 4 only.
                        iEnde = iStart;
                    }

                    for (int i = iStart; i <= iEnde; i++)
                    {
                        // Indexes 8 to 18 hold fixed entries and are never overwritten.
                        switch (i)
                        {
                            case 8:
                            case 9:
                            case 10:
                            case 11:
                            case 12:
                            case 13:
                            case 14:
                            case 15:
                            case 16:
                            case 17:
                            case 18:
                                {
                                    continue;
                                }
                        }
                        // All 20 slots and every string are copied, user name and password
                        // included. Copying onto the source itself changes nothing.
                        for (int j = 0; j <= 19; j++)
                        {
                            ch_type.Kanal[i, j] = ch_type.Kanal[CuKa, j];
                        }

                        ch_type.RemoteName[i] = ch_type.RemoteName[CuKa];
                        ch_type.RemotePort[i] = ch_type.RemotePort[CuKa];
                        ch_type.RemoteZusatz[i] = ch_type.RemoteZusatz[CuKa];
                        ch_type.Username[i] = ch_type.Username[CuKa];
                        ch_type.Password[i] = ch_type.Password[CuKa];
                        ch_type.Channel_Alias_Name[i] = ch_type.Channel_Alias_Name[CuKa];


                    }
                    // Reloading shows the new types; a type missing from a target row's list is
                    // reset to 0 there.
                    loadChannels();

                }
            }

            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Exclamation);
            }
        }
        /// <summary>
        /// Resets every slot and string of a range of channels to 0 or empty. The suggested value
        /// is the selected row number, which is already the 1-based channel number. Input follows
        /// the same rules as for copying.
        /// </summary>
        private void ChannelClearToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            try
            {
                string tStr = "";

                if (dgvVKK.SelectedRows != null && dgvVKK.SelectedRows.Count > 0)
                {
                    int Zeila = dgvVKK.SelectedRows[0].Index;
                    tStr = Zeila.ToString();
                }

                tStr = Interaction.InputBox(GlobalFile.Language.GetString("*Channel_Copy_Description"), GlobalFile.Language.GetString("*Channel_Clear"), tStr);
                if (tStr.Length >= 1)
                {
                    int iStart;
                    int iEnde;
                    try
                    {

                        if (Strings.InStr(1, tStr, "-", CompareMethod.Binary) > 0)
                        {
                            var xAr = Strings.Split(tStr, "-");
                            if (xAr.Length == 2)
                            {
                                iStart = Conversions.ToInteger(xAr[0].Trim());
                                iEnde = Conversions.ToInteger(xAr[1].Trim());
                            }
                            else
                            {
                                return;
                            }
                        }
                        else
                        {
                            iStart = Conversions.ToInteger(tStr.Trim());
                            iEnde = iStart;
                        }
                    }
                    catch (Exception ex)
                    {
                        GlobalFile.WriteToErrorLog(ex.ToString());
                        Interaction.MsgBox(ex.Message, MsgBoxStyle.Exclamation);
                        return;
                    }

                    // Übergabe in 0-Based
                    if (iStart > 0)
                    {
                        // As when copying, 0 stays 0, and "2-4" becomes indexes 1 to 3.
                        iStart = iStart - 1;
                    }
                    if (iEnde > 0)
                    {
                        iEnde = iEnde - 1;
                    }

                    // Ende Übergabe 0-Based



                    if (iStart < 0)
                    {
                        iStart = 0;
                    }
                    if (iStart > GlobalFile.GetChannelCount() - 1)
                    {
                        iStart = GlobalFile.GetChannelCount() - 1;
                    }
                    if (iEnde > GlobalFile.GetChannelCount() - 1)
                    {
                        iEnde = GlobalFile.GetChannelCount() - 1;
                    }

                    if (iStart > iEnde)
                    {
                        iEnde = iStart;
                    }


                    // Unlike copying, indexes 8 to 18 are not skipped, so a range that spans them
                    // clears them too.
                    for (int i = iStart; i <= iEnde; i++)
                    {
                        for (int j = 0; j <= 19; j++)
                        {
                            ch_type.Kanal[i, j] = 0;
                        }

                        ch_type.RemoteName[i] = "";
                        ch_type.RemotePort[i] = "";
                        ch_type.RemoteZusatz[i] = "";
                        ch_type.Username[i] = "";
                        ch_type.Password[i] = "";
                        ch_type.Channel_Alias_Name[i] = "";
                    }
                    // Reloading writes the empty-type entry into the cleared rows.
                    loadChannels();

                }
            }

            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Exclamation);
            }
        }
    }

}
