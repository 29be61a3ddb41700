/*
 * Edits a whitelist of network clients and their access rights per service, held in memory in
 * ldicClients and keyed by the trimmed alias name. Each client has seven 256-character strings of
 * 'N', 'R' and 'W', one per service, and each string is shown as a 16 by 16 grid where the cell
 * colour encodes the letter. ReadClients decrypts the whitelist file, parses it as XML and fills
 * the dictionary and the client table. ShowClient paints the grids from a client, and SaveActData
 * reads the colours back into its strings. strOldName names the client on screen and links these
 * steps, so the save must run before another client is shown; btnOK_Click stores the shown client,
 * calls SaveClients, copies the server check boxes into the project and closes the form.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using System.Xml;

namespace ValvoTra
{
    public partial class frmWhitelistEditor : System.Windows.Forms.Form
    {
        /// <summary>
        /// Loads the client stored under Name into the text boxes and the seven grids, and records
        /// its alias in strOldName so that a later SaveActData writes the edits back to it. A name
        /// that is not in the dictionary gives a blank form and clears strOldName, so nothing is
        /// saved for it.
        /// </summary>
        private void ShowClient(string Name)
        {
            claClient lclsClient;

            // Any exception, such as a permission string shorter than 256 characters, is swallowed
            // below and stops painting at the cell reached. Cells painted before that point keep
            // their new colours.
            try
            {
                // The lookup is exact, so Name must already be trimmed to match the keys that
                // ReadClients and SaveActData store.
                if (ldicClients.ContainsKey(Name))
                {
                    lclsClient = ldicClients[Name];
                    // strOldName is the key SaveActData uses to find this client and store the
                    // edits, so it must be set before any editing happens.
                    strOldName = lclsClient.AliasName;
                    txtName.Text = lclsClient.AliasName;
                    txtIp.Text = lclsClient.Address;
                    chkWhiteClientAktiv.Checked = lclsClient.Active;

                    // Position i of each permission string maps to row i / 16 and column i % 16,
                    // so the 256 positions fill a 16 by 16 grid. For example, i = 37 gives row 2,
                    // column 5.
                    for (int i = 0; i <= 255; i++)
                    {
                        int lintRow = i / 16;
                        int lintColomn = i % 16;

                        // Each cell is set back to the form's font in regular style before it is
                        // coloured.
                        this.dgvWeb.Rows[lintRow].Cells[lintColomn].Style.Font = new Font(this.Font.Name,this.Font.Size, FontStyle.Regular);

                        // The letters 'N', 'R' and 'W' map to the three colour fields, and
                        // SaveActData maps the colours back to letters. Both sides must use these
                        // same Color fields, because the read-back compares them with ==.
                        // Background and selection background are set alike, so a selected cell
                        // still shows its right.
                        if (lclsClient.WebServer.Substring(i, 1) == "N")
                        {
                            this.dgvWeb.Rows[lintRow].Cells[lintColomn].Style.BackColor = this.ColorNoRights;
                            this.dgvWeb.Rows[lintRow].Cells[lintColomn].Style.SelectionBackColor = this.ColorNoRights;
                        }
                        else if (lclsClient.WebServer.Substring(i, 1) == "R")
                        {
                            this.dgvWeb.Rows[lintRow].Cells[lintColomn].Style.BackColor = this.ColorReadOnly;
                            this.dgvWeb.Rows[lintRow].Cells[lintColomn].Style.SelectionBackColor = this.ColorReadOnly;
                        }
                        else if (lclsClient.WebServer.Substring(i, 1) == "W")
                        {
                            this.dgvWeb.Rows[lintRow].Cells[lintColomn].Style.BackColor = this.ColorReadWrite;
                            this.dgvWeb.Rows[lintRow].Cells[lintColomn].Style.SelectionBackColor = this.ColorReadWrite;
                        }

                        // The CALROZO grid follows the same letter-to-colour rule, reading from
                        // CalrozoServer at the same position i.
                        this.dgvCALROZO.Rows[lintRow].Cells[lintColomn].Style.Font = new Font(this.Font.Name, this.Font.Size, FontStyle.Regular);
                        // In this grid, as in most of them, a letter other than N, R or W leaves
                        // the cell's previous colour in place, which may come from the client
                        // shown before.
                        if (lclsClient.CalrozoServer.Substring(i, 1) == "N")
                        {
                            this.dgvCALROZO.Rows[lintRow].Cells[lintColomn].Style.BackColor = this.ColorNoRights;
                            this.dgvCALROZO.Rows[lintRow].Cells[lintColomn].Style.SelectionBackColor = this.ColorNoRights;
                        }
                        else if (lclsClient.CalrozoServer.Substring(i, 1) == "R")
                        {
                            this.dgvCALROZO.Rows[lintRow].Cells[lintColomn].Style.BackColor = this.ColorReadOnly;
                            this.dgvCALROZO.Rows[lintRow].Cells[lintColomn].Style.SelectionBackColor = this.ColorReadOnly;
                        }
                        else if (lclsClient.CalrozoServer.Substring(i, 1) == "W")
                        {
                            this.dgvCALROZO.Rows[lintRow].Cells[lintColomn].Style.BackColor = this.ColorReadWrite;
                            this.dgvCALROZO.Rows[lintRow].Cells[lintColomn].Style.SelectionBackColor = this.ColorReadWrite;
                        }

                        // The ISO grid is painted from IsoServer by the same rule.
                        this.dgvISO.Rows[lintRow].Cells[lintColomn].Style.Font = new Font(this.Font.Name, this.Font.Size, FontStyle.Regular);
                        if (lclsClient.IsoServer.Substring(i, 1) == "N")
                        {
                            this.dgvISO.Rows[lintRow].Cells[lintColomn].Style.BackColor = this.ColorNoRights;
                            this.dgvISO.Rows[lintRow].Cells[lintColomn].Style.SelectionBackColor = this.ColorNoRights;
                        }
                        else if (lclsClient.IsoServer.Substring(i, 1) == "R")
                        {
                            this.dgvISO.Rows[lintRow].Cells[lintColomn].Style.BackColor = this.ColorReadOnly;
                            this.dgvISO.Rows[lintRow].Cells[lintColomn].Style.SelectionBackColor = this.ColorReadOnly;
                        }
                        else if (lclsClient.IsoServer.Substring(i, 1) == "W")
                        {
                            this.dgvISO.Rows[lintRow].Cells[lintColomn].Style.BackColor = this.ColorReadWrite;
                            this.dgvISO.Rows[lintRow].Cells[lintColomn].Style.SelectionBackColor = this.ColorReadWrite;
                        }

                        // The Modbus TCP grid is painted from ModBusTcpServer by the same rule.
                        this.DGVModbusTCP.Rows[lintRow].Cells[lintColomn].Style.Font = new Font(this.Font.Name, this.Font.Size, FontStyle.Regular);
                        if (lclsClient.ModBusTcpServer.Substring(i, 1) == "N")
                        {
                            this.DGVModbusTCP.Rows[lintRow].Cells[lintColomn].Style.BackColor = this.ColorNoRights;
                            this.DGVModbusTCP.Rows[lintRow].Cells[lintColomn].Style.SelectionBackColor = this.ColorNoRights;
                        }
                        else if (lclsClient.ModBusTcpServer.Substring(i, 1) == "R")
                        {
                            this.DGVModbusTCP.Rows[lintRow].Cells[lintColomn].Style.BackColor = this.ColorReadOnly;
                            this.DGVModbusTCP.Rows[lintRow].Cells[lintColomn].Style.SelectionBackColor = this.ColorReadOnly;
                        }
                        else if (lclsClient.ModBusTcpServer.Substring(i, 1) == "W")
                        {
                            this.DGVModbusTCP.Rows[lintRow].Cells[lintColomn].Style.BackColor = this.ColorReadWrite;
                            this.DGVModbusTCP.Rows[lintRow].Cells[lintColomn].Style.SelectionBackColor = this.ColorReadWrite;
                        }

                        // The SNMP grid is painted from SnmpServer by the same rule.
                        this.dgvSNMP.Rows[lintRow].Cells[lintColomn].Style.Font = new Font(this.Font.Name, this.Font.Size, FontStyle.Regular);
                        if (lclsClient.SnmpServer.Substring(i, 1) == "N")
                        {
                            this.dgvSNMP.Rows[lintRow].Cells[lintColomn].Style.BackColor = this.ColorNoRights;
                            this.dgvSNMP.Rows[lintRow].Cells[lintColomn].Style.SelectionBackColor = this.ColorNoRights;
                        }
                        else if (lclsClient.SnmpServer.Substring(i, 1) == "R")
                        {
                            this.dgvSNMP.Rows[lintRow].Cells[lintColomn].Style.BackColor = this.ColorReadOnly;
                            this.dgvSNMP.Rows[lintRow].Cells[lintColomn].Style.SelectionBackColor = this.ColorReadOnly;
                        }
                        else if (lclsClient.SnmpServer.Substring(i, 1) == "W")
                        {
                            this.dgvSNMP.Rows[lintRow].Cells[lintColomn].Style.BackColor = this.ColorReadWrite;
                            this.dgvSNMP.Rows[lintRow].Cells[lintColomn].Style.SelectionBackColor = this.ColorReadWrite;
                        }

                        // The BACnet grid is painted from BACNETServer and has one extra fallback
                        // branch.
                        this.dgvBacnet.Rows[lintRow].Cells[lintColomn].Style.Font = new Font(this.Font.Name, this.Font.Size, FontStyle.Regular);
                        if (lclsClient.BACNETServer.Substring(i, 1) == "N")
                        {
                            this.dgvBacnet.Rows[lintRow].Cells[lintColomn].Style.BackColor = this.ColorNoRights;
                            this.dgvBacnet.Rows[lintRow].Cells[lintColomn].Style.SelectionBackColor = this.ColorNoRights;
                        }
                        else if (lclsClient.BACNETServer.Substring(i, 1) == "R")
                        {
                            this.dgvBacnet.Rows[lintRow].Cells[lintColomn].Style.BackColor = this.ColorReadOnly;
                            this.dgvBacnet.Rows[lintRow].Cells[lintColomn].Style.SelectionBackColor = this.ColorReadOnly;
                        }
                        else if (lclsClient.BACNETServer.Substring(i, 1) == "W")
                        {
                            this.dgvBacnet.Rows[lintRow].Cells[lintColomn].Style.BackColor = this.ColorReadWrite;
                            this.dgvBacnet.Rows[lintRow].Cells[lintColomn].Style.SelectionBackColor = this.ColorReadWrite;
                        }
                        else
                        {
                            // Unlike the other grids, the BACnet grid falls back to the no-rights
                            // colour for any other letter. An unknown letter in BACNETServer
                            // therefore shows as no rights, and a later save writes it back as
                            // 'N'.
                            this.dgvBacnet.Rows[lintRow].Cells[lintColomn].Style.BackColor = this.ColorNoRights;
                            this.dgvBacnet.Rows[lintRow].Cells[lintColomn].Style.SelectionBackColor = this.ColorNoRights;
                        }

                        // The CALLARO grid is painted from CALLAROServer with the three letters
                        // only and no fallback.
                        this.dgvCALLARO.Rows[lintRow].Cells[lintColomn].Style.Font = new Font(this.Font.Name, this.Font.Size, FontStyle.Regular);
                        if (lclsClient.CALLAROServer.Substring(i, 1) == "N")
                        {
                            this.dgvCALLARO.Rows[lintRow].Cells[lintColomn].Style.BackColor = this.ColorNoRights;
                            this.dgvCALLARO.Rows[lintRow].Cells[lintColomn].Style.SelectionBackColor = this.ColorNoRights;
                        }
                        else if (lclsClient.CALLAROServer.Substring(i, 1) == "R")
                        {
                            this.dgvCALLARO.Rows[lintRow].Cells[lintColomn].Style.BackColor = this.ColorReadOnly;
                            this.dgvCALLARO.Rows[lintRow].Cells[lintColomn].Style.SelectionBackColor = this.ColorReadOnly;
                        }
                        else if (lclsClient.CALLAROServer.Substring(i, 1) == "W")
                        {
                            this.dgvCALLARO.Rows[lintRow].Cells[lintColomn].Style.BackColor = this.ColorReadWrite;
                            this.dgvCALLARO.Rows[lintRow].Cells[lintColomn].Style.SelectionBackColor = this.ColorReadWrite;
                        }
                    }
                }
                else
                {
                    // An unknown name appears in the name box with an empty address and an
                    // unchecked active box.
                    txtName.Text = Name;
                    txtIp.Text = "";
                    chkWhiteClientAktiv.Checked = false;

                    // Every cell is set to the no-rights background. Only BackColor is set here;
                    // the selection colour and font stay as they were.
                    for (int i = 0; i <= 255; i++)
                    {
                        int lintRow = i / 16;
                        int lintColomn = i % 16;
                        dgvWeb.Rows[lintRow].Cells[lintColomn].Style.BackColor = ColorNoRights;
                        dgvCALROZO.Rows[lintRow].Cells[lintColomn].Style.BackColor = ColorNoRights;
                        dgvISO.Rows[lintRow].Cells[lintColomn].Style.BackColor = ColorNoRights;
                        this.DGVModbusTCP.Rows[lintRow].Cells[lintColomn].Style.BackColor = this.ColorNoRights;
                        dgvSNMP.Rows[lintRow].Cells[lintColomn].Style.BackColor = this.ColorNoRights;
                        dgvBacnet.Rows[lintRow].Cells[lintColomn].Style.BackColor = ColorNoRights;
                        dgvCALLARO.Rows[lintRow].Cells[lintColomn].Style.BackColor = ColorNoRights;
                    }
                    // With strOldName cleared, SaveActData ignores this form state until a stored
                    // client is shown again.
                    strOldName = "";
                }

            }
            catch (Exception ex)
            {
            }
        }

        /// <summary>
        /// Calls UpdateClients after a mouse button is released over a cell of the client list.
        /// </summary>
        private void dgvClients_CellMouseUp(object sender, DataGridViewCellMouseEventArgs e)
        {
            this.UpdateClients();
        }

        /// <summary>
        /// Stores the edits for the client still on screen before anything else runs. ShowClient
        /// overwrites the text boxes and grid colours that SaveActData reads, so the order matters.
        /// </summary>
        private void dgvClients_SelectionChanged(object sender, EventArgs e)
        {
            this.SaveActData();

            if (strOldName.Trim().Length > 0)
            {
                // Shows whichever client strOldName names at this point, then calls the form's
                // resize handler with null sender and arguments.
                this.ShowClient(strOldName);
                this.frmWhitelistEditor_Resize(null, null);
            }
        }

        /// <summary>
        /// Writes the form's name, address, active flag and grid colours into the client named by
        /// strOldName. A new claClient is created when none is stored under that name, and the
        /// client always ends up in the dictionary under its current alias.
        /// </summary>
        private void SaveActData()
        {
            // While NoSave is true, nothing from the form is written back to the dictionary.
            if (NoSave)
            { return; }

            // A blank strOldName means no stored client is on screen, so there is nothing to save.
            if (strOldName.Trim().Length > 0)
            {
                claClient clsLocal;

                // The dictionary is keyed by the trimmed alias name, and both the loader and this
                // method trim before storing.
                // A new name that another client already holds is not taken; the old name is kept.
                if (this.txtName.Text.Trim() != strOldName.Trim() && this.ldicClients.ContainsKey(this.txtName.Text.Trim()))
                { this.txtName.Text = strOldName.Trim(); }

                // Removing the old entry first lets the final Add succeed both when the name is
                // unchanged and when it is renamed.
                if (this.ldicClients.ContainsKey(strOldName.Trim()))
                {
                    clsLocal = ldicClients[strOldName.Trim()];
                    ldicClients.Remove(strOldName.Trim());

                    // Keeps the client list in step with a rename. The first row whose first cell
                    // equals the old name gets the new name; the loop runs from 1 to RowCount and
                    // indexes with i - 1.
                    for (int i = 1; i <= this.dgvClients.RowCount; i++)
                    {
                        {
                            if (this.dgvClients.Rows[i - 1].Cells[0].Value.ToString() == strOldName.Trim())
                            {
                                this.dgvClients.Rows[i - 1].Cells[0].Value = this.txtName.Text.Trim();
                                break;
                            }
                        }
                    }
                }
                else
                {
                    // No client is stored under strOldName, so a new one is filled. Its permission
                    // strings are edited by position below, so each must already hold at least 256
                    // characters for Substring(i + 1) to work at i = 255.
                    clsLocal = new claClient();
                }

                // This trimmed alias becomes the key for the final Add. The name check above
                // ensures that it either equals the removed key or is not yet in use.
                clsLocal.AliasName = txtName.Text.Trim();
                clsLocal.Address = this.txtIp.Text.Trim();
                clsLocal.Active = this.chkWhiteClientAktiv.Checked;

                // The loop rebuilds each of the 256 positions from the cell colour as prefix, new
                // letter, then the rest of the string. For example, i = 17 is row 1, column 1, and
                // a read-only cell there keeps the first 17 characters, puts in 'R', then appends
                // everything from position 18.
                for (int i = 0; i <= 255; i++)
                {
                    int lintRow = i / 16;
                    int lintColomn = i % 16;

                    // A cell whose colour matches none of the three fields leaves the letter
                    // already in the string unchanged.
                    if (this.dgvWeb.Rows[lintRow].Cells[lintColomn].Style.BackColor == this.ColorNoRights)
                    {
                        // For i = 0 the prefix Substring(0, 0) is empty, so this branch and the
                        // general one give the same string.
                        if (i == 0)
                        {
                            clsLocal.WebServer = "N" + clsLocal.WebServer.Substring(i + 1);
                        }
                        else
                        {
                            clsLocal.WebServer = clsLocal.WebServer.Substring(0, i) + "N" + clsLocal.WebServer.Substring(i + 1);
                        }
                    }
                    else if (this.dgvWeb.Rows[lintRow].Cells[lintColomn].Style.BackColor == this.ColorReadOnly)
                    {
                        if (i == 0)
                        {
                            clsLocal.WebServer = "R" + clsLocal.WebServer.Substring(i + 1);
                        }
                        else
                        {
                            clsLocal.WebServer = clsLocal.WebServer.Substring(0, i) + "R" + clsLocal.WebServer.Substring(i + 1);
                        }
                    }
                    else if (this.dgvWeb.Rows[lintRow].Cells[lintColomn].Style.BackColor == this.ColorReadWrite)
                    {
                        if (i == 0)
                        {
                            clsLocal.WebServer = "W" + clsLocal.WebServer.Substring(i + 1);
                        }
                        else
                        {
                            clsLocal.WebServer = clsLocal.WebServer.Substring(0, i) + "W" + clsLocal.WebServer.Substring(i + 1);
                        }
                    }



                    // The CALROZO grid is read back into CalrozoServer with the same
                    // colour-to-letter rule.
                    if (this.dgvCALROZO.Rows[lintRow].Cells[lintColomn].Style.BackColor == this.ColorNoRights)
                    {
                        if (i == 0)
                        {
                            clsLocal.CalrozoServer = "N" + clsLocal.CalrozoServer.Substring(i + 1);
                        }
                        else
                        {
                            clsLocal.CalrozoServer = clsLocal.CalrozoServer.Substring(0, i) + "N" + clsLocal.CalrozoServer.Substring(i + 1);
                        }
                    }
                    else if (this.dgvCALROZO.Rows[lintRow].Cells[lintColomn].Style.BackColor == this.ColorReadOnly)
                    {
                        if (i == 0)
                        {
                            clsLocal.CalrozoServer = "R" + clsLocal.CalrozoServer.Substring(i + 1);
                        }
                        else
                        {
                            clsLocal.CalrozoServer = clsLocal.CalrozoServer.Substring(0, i) + "R" + clsLocal.CalrozoServer.Substring(i + 1);
                        }
                    }
                    else if (this.dgvCALROZO.Rows[lintRow].Cells[lintColomn].Style.BackColor == this.ColorReadWrite)
                    {
                        if (i == 0)
                        {
                            clsLocal.CalrozoServer = "W" + clsLocal.CalrozoServer.Substring(i + 1);
                        }
                        else
                        {
                            clsLocal.CalrozoServer = clsLocal.CalrozoServer.Substring(0, i) + "W" + clsLocal.CalrozoServer.Substring(i + 1);
                        }
                    }

                    // The ISO grid is read back into IsoServer in the same pass over i.
                    if (this.dgvISO.Rows[lintRow].Cells[lintColomn].Style.BackColor == this.ColorNoRights)
                    {
                        if (i == 0)
                        {
                            clsLocal.IsoServer = "N" + clsLocal.IsoServer.Substring(i + 1);
                        }
                        else
                        {
                            clsLocal.IsoServer = clsLocal.IsoServer.Substring(0, i) + "N" + clsLocal.IsoServer.Substring(i + 1);
                        }
                    }
                    else if (this.dgvISO.Rows[lintRow].Cells[lintColomn].Style.BackColor == this.ColorReadOnly)
                    {
                        if (i == 0)
                        {
                            clsLocal.IsoServer = "R" + clsLocal.IsoServer.Substring(i + 1);
                        }
                        else
                        {
                            clsLocal.IsoServer = clsLocal.IsoServer.Substring(0, i) + "R" + clsLocal.IsoServer.Substring(i + 1);
                        }
                    }
                    else if (this.dgvISO.Rows[lintRow].Cells[lintColomn].Style.BackColor == this.ColorReadWrite)
                    {
                        if (i == 0)
                        {
                            clsLocal.IsoServer = "W" + clsLocal.IsoServer.Substring(i + 1);
                        }
                        else
                        {
                            clsLocal.IsoServer = clsLocal.IsoServer.Substring(0, i) + "W" + clsLocal.IsoServer.Substring(i + 1);
                        }
                    }

                    // The Modbus TCP grid is read back into ModBusTcpServer.
                    if (this.DGVModbusTCP.Rows[lintRow].Cells[lintColomn].Style.BackColor == this.ColorNoRights)
                    {
                        if (i == 0)
                        {
                            clsLocal.ModBusTcpServer = "N" + clsLocal.ModBusTcpServer.Substring(i + 1);
                        }
                        else
                        {
                            clsLocal.ModBusTcpServer = clsLocal.ModBusTcpServer.Substring(0, i) + "N" + clsLocal.ModBusTcpServer.Substring(i + 1);
                        }
                    }
                    else if (this.DGVModbusTCP.Rows[lintRow].Cells[lintColomn].Style.BackColor == this.ColorReadOnly)
                    {
                        if (i == 0)
                        {
                            clsLocal.ModBusTcpServer = "R" + clsLocal.ModBusTcpServer.Substring(i + 1);
                        }
                        else
                        {
                            clsLocal.ModBusTcpServer = clsLocal.ModBusTcpServer.Substring(0, i) + "R" + clsLocal.ModBusTcpServer.Substring(i + 1);
                        }
                    }
                    else if (this.DGVModbusTCP.Rows[lintRow].Cells[lintColomn].Style.BackColor == this.ColorReadWrite)
                    {

                        if (i == 0)
                        {
                            clsLocal.ModBusTcpServer = "W" + clsLocal.ModBusTcpServer.Substring(i + 1);
                        }
                        else
                        {
                            clsLocal.ModBusTcpServer = clsLocal.ModBusTcpServer.Substring(0, i) + "W" + clsLocal.ModBusTcpServer.Substring(i + 1);
                        }
                    }

                    // The SNMP grid is read back into SnmpServer.
                    if (this.dgvSNMP.Rows[lintRow].Cells[lintColomn].Style.BackColor == this.ColorNoRights)
                    {
                        if (i == 0)
                        {
                            clsLocal.SnmpServer = "N" + clsLocal.SnmpServer.Substring(i + 1);
                        }
                        else
                        {
                            clsLocal.SnmpServer = clsLocal.SnmpServer.Substring(0, i) + "N" + clsLocal.SnmpServer.Substring(i + 1);
                        }
                    }
                    else if (this.dgvSNMP.Rows[lintRow].Cells[lintColomn].Style.BackColor == this.ColorReadOnly)
                    {
                        if (i == 0)
                        {
                            clsLocal.SnmpServer = "R" + clsLocal.SnmpServer.Substring(i + 1);
                        }
                        else
                        {
                            clsLocal.SnmpServer = clsLocal.SnmpServer.Substring(0, i) + "R" + clsLocal.SnmpServer.Substring(i + 1);
                        }
                    }
                    else if (this.dgvSNMP.Rows[lintRow].Cells[lintColomn].Style.BackColor == this.ColorReadWrite)
                    {
                        if (i == 0)
                        {
                            clsLocal.SnmpServer = "W" + clsLocal.SnmpServer.Substring(i + 1);
                        }
                        else
                        {
                            clsLocal.SnmpServer = clsLocal.SnmpServer.Substring(0, i) + "W" + clsLocal.SnmpServer.Substring(i + 1);
                        }
                    }

                    // The BACnet grid is read back into BACNETServer. Because ShowClient paints
                    // unknown BACnet letters as no rights, showing and then saving a client turns
                    // those letters into 'N'.
                    if (this.dgvBacnet.Rows[lintRow].Cells[lintColomn].Style.BackColor == this.ColorNoRights)
                    {
                        if (i == 0)
                        {
                            clsLocal.BACNETServer = "N" + clsLocal.BACNETServer.Substring(i + 1);
                        }
                        else
                        {
                            clsLocal.BACNETServer = clsLocal.BACNETServer.Substring(0, i) + "N" + clsLocal.BACNETServer.Substring(i + 1);
                        }
                    }
                    else if (this.dgvBacnet.Rows[lintRow].Cells[lintColomn].Style.BackColor == this.ColorReadOnly)
                    {
                        if (i == 0)
                        {
                            clsLocal.BACNETServer = "R" + clsLocal.BACNETServer.Substring(i + 1);
                        }
                        else
                        {
                            clsLocal.BACNETServer = clsLocal.BACNETServer.Substring(0, i) + "R" + clsLocal.BACNETServer.Substring(i + 1);
                        }
                    }
                    else if (this.dgvBacnet.Rows[lintRow].Cells[lintColomn].Style.BackColor == this.ColorReadWrite)
                    {
                        if (i == 0)
                        {
                            clsLocal.BACNETServer = "W" + clsLocal.BACNETServer.Substring(i + 1);
                        }
                        else
                        {
                            clsLocal.BACNETServer = clsLocal.BACNETServer.Substring(0, i) + "W" + clsLocal.BACNETServer.Substring(i + 1);
                        }
                    }

                    // The CALLARO grid is read back last. All seven strings are updated at
                    // position i before i moves on.
                    if (this.dgvCALLARO.Rows[lintRow].Cells[lintColomn].Style.BackColor == this.ColorNoRights)
                    {
                        if (i == 0)
                        {
                            clsLocal.CALLAROServer = "N" + clsLocal.CALLAROServer.Substring(i + 1);
                        }
                        else
                        {
                            clsLocal.CALLAROServer = clsLocal.CALLAROServer.Substring(0, i) + "N" + clsLocal.CALLAROServer.Substring(i + 1);
                        }
                    }
                    else if (this.dgvCALLARO.Rows[lintRow].Cells[lintColomn].Style.BackColor == this.ColorReadOnly)
                    {
                        if (i == 0)
                        {
                            clsLocal.CALLAROServer = "R" + clsLocal.CALLAROServer.Substring(i + 1);
                        }
                        else
                        {
                            clsLocal.CALLAROServer = clsLocal.CALLAROServer.Substring(0, i) + "R" + clsLocal.CALLAROServer.Substring(i + 1);
                        }
                    }
                    else if (this.dgvCALLARO.Rows[lintRow].Cells[lintColomn].Style.BackColor == this.ColorReadWrite)
                    {
                        if (i == 0)
                        {
                            clsLocal.CALLAROServer = "W" + clsLocal.CALLAROServer.Substring(i + 1);
                        }
                        else
                        {
                            clsLocal.CALLAROServer = clsLocal.CALLAROServer.Substring(0, i) + "W" + clsLocal.CALLAROServer.Substring(i + 1);
                        }
                    }
                }
                // The entry under the old name has already been removed, so a rename moves the
                // client to its new key.
                ldicClients.Add(clsLocal.AliasName, clsLocal);
            }
        }

        /// <summary>
        /// Blanks the name, address and active box, and sets every cell of all seven grids,
        /// selection colour included, to no rights. strOldName is left as it is, so a later
        /// SaveActData writes this blank state to the client it names.
        /// </summary>
        private void ClearAllFields()
        {
            this.txtName.Text = "";
            this.txtIp.Text = "";
            this.chkWhiteClientAktiv.Checked = false;
            // The loop uses the same 16 by 16 mapping of 256 positions as ShowClient.
            for (int i = 0; i <= 255; i++)
            {
                int lintRow = i / 16;
                int lintColomn = i % 16;


                this.dgvWeb.Rows[lintRow].Cells[lintColomn].Style.BackColor = this.ColorNoRights;
                this.dgvWeb.Rows[lintRow].Cells[lintColomn].Style.SelectionBackColor = this.ColorNoRights;

                this.dgvCALROZO.Rows[lintRow].Cells[lintColomn].Style.BackColor = this.ColorNoRights;
                this.dgvCALROZO.Rows[lintRow].Cells[lintColomn].Style.SelectionBackColor = this.ColorNoRights;

                this.dgvISO.Rows[lintRow].Cells[lintColomn].Style.BackColor = this.ColorNoRights;
                this.dgvISO.Rows[lintRow].Cells[lintColomn].Style.SelectionBackColor = this.ColorNoRights;

                this.DGVModbusTCP.Rows[lintRow].Cells[lintColomn].Style.BackColor = this.ColorNoRights;
                this.DGVModbusTCP.Rows[lintRow].Cells[lintColomn].Style.SelectionBackColor = this.ColorNoRights;

                this.dgvSNMP.Rows[lintRow].Cells[lintColomn].Style.BackColor = this.ColorNoRights;
                this.dgvSNMP.Rows[lintRow].Cells[lintColomn].Style.SelectionBackColor = this.ColorNoRights;

                this.dgvBacnet.Rows[lintRow].Cells[lintColomn].Style.BackColor = this.ColorNoRights;
                this.dgvBacnet.Rows[lintRow].Cells[lintColomn].Style.SelectionBackColor = this.ColorNoRights;

                this.dgvCALLARO.Rows[lintRow].Cells[lintColomn].Style.BackColor = this.ColorNoRights;
                this.dgvCALLARO.Rows[lintRow].Cells[lintColomn].Style.SelectionBackColor = this.ColorNoRights;
            }
        }

        /// <summary>
        /// Stores the shown client, writes the whitelist with SaveClients, copies the check boxes
        /// into the global project, marks it changed and closes the form.
        /// </summary>
        private void btnOK_Click(object sender, EventArgs e)
        {
            // A checked BACnet server turns on the VDF global-memory box before the values are
            // copied below. As a result, this method never stores BACNETServer 255 together with
            // VDF_GlobalMemory 0.
            if (this.chkBACNETServer.Checked && !this.chkVDFGlobalmemory.Checked)
            { this.chkVDFGlobalmemory.Checked = true; }


            // SaveActData runs before SaveClients so that the client on screen is in the
            // dictionary when the list is written.
            this.SaveActData();
            this.SaveClients();

            // Settings Client
            if (this.chkTCPIP.Checked)
                GlobalFile.glbProject.TCPIP_Server = 1;
            else
                GlobalFile.glbProject.TCPIP_Server = 0;

            // TCPIP_Server and useHTML are stored as 1 or 0, while every other flag set here uses
            // 255 or 0.
            if (this.chkHTML.Checked)
                GlobalFile.glbProject.useHTML = 1;
            else
                GlobalFile.glbProject.useHTML = 0;
            // This reads the box after the BACnet rule above may have checked it.
            if (this.chkVDFGlobalmemory.Checked)
                GlobalFile.glbProject.VDF_GlobalMemory = 255;
            else
                GlobalFile.glbProject.VDF_GlobalMemory = 0;

            // Settings Server
            if (this.chkModbusServer.Checked)
                GlobalFile.glbProject.Modbusserver = 255;
            else
                GlobalFile.glbProject.Modbusserver = 0;

            if (this.ChkISOServer.Checked)
                GlobalFile.glbProject.IsoServer = 255;
            else
                GlobalFile.glbProject.IsoServer = 0;

            if (this.chkSNMPServer.Checked)
                GlobalFile.glbProject.SNMPServer = 255;
            else
                GlobalFile.glbProject.SNMPServer = 0;

            if (this.chkSNMPServerTrap.Checked)
                GlobalFile.glbProject.SNMPTrapServer = 255;
            else
                GlobalFile.glbProject.SNMPTrapServer = 0;

            if (this.chkSC.Checked)
                GlobalFile.glbProject.SCServer = 255;
            else
                GlobalFile.glbProject.SCServer = 0;
            if (this.chkBACNETServer.Checked)
                GlobalFile.glbProject.BACNETServer = 255;
            else
                GlobalFile.glbProject.BACNETServer = 0;

            // The change flag is raised only after all project fields are set, and then the form
            // closes.
            GlobalFile.SetChangeFlag(true);
            this.Close();
        }

        /// <summary>
        /// Enables the option groups that apply to the project's CALROZO version. CALROZOVersion 4 maps to
        /// case 0, so version 6 gives case 2 (Combi), where every group is disabled. Versions
        /// outside 4 to 7 match no case and leave the groups as they were.
        /// </summary>
        private void SetCALROZOSettings()
        {
            // Only these seven group boxes are changed here; every other control keeps its state.
            switch (((int)GlobalFile.glbProject.CALROZOVersion - 4))
            {
                case 0: //V4
                    this.GrB_HTML.Enabled = true;
                    this.Grb_TCP.Enabled = true;
                    // Version 4 enables the same groups as versions 5 and 7, except the SM and
                    // SNMP trap groups.
                    this.GrB_SM.Enabled = false;
                    this.GrB_ISO.Enabled = true;
                    this.GrB_SNMP.Enabled = true;
                    this.Grb_Modbus.Enabled = true;
                    this.GrB_SNMPTrap.Enabled = false;
                    break;
                case 1: //V5
                // Versions 5 and 7 share one branch and enable all seven groups.
                case 3: //V7
                    this.GrB_HTML.Enabled = true;
                    this.Grb_TCP.Enabled = true;
                    this.GrB_SNMP.Enabled = true;
                    this.GrB_SM.Enabled = true;
                    this.GrB_ISO.Enabled = true;
                    this.Grb_Modbus.Enabled = true;
                    this.GrB_SNMPTrap.Enabled = true;
                    break;
                case 2: //Combi
                    this.GrB_HTML.Enabled = false;
                    this.Grb_TCP.Enabled = false;
                    this.GrB_SNMP.Enabled = false;
                    this.GrB_SM.Enabled = false;
                    this.GrB_ISO.Enabled = false;
                    this.Grb_Modbus.Enabled = false;
                    this.GrB_SNMPTrap.Enabled = false;
                    break;
            }
        }

        /// <summary>
        ///  Reads in the Whitelist file...
        /// </summary>
        public void ReadClients()
        {
            string clientsListing;
            
            // If the file is missing, the server tab control is disabled and the method returns
            // before the dictionary is cleared, so any clients already held stay.
            if (!File.Exists(lstrPath + lstrFilename))
            {
                this.tcServer.Enabled = false;
                return;
            }

            // Only the first line of the file is read. The whole list is expected on that one
            // line, which GlobalFile.DecryptString_DES turns into XML text.
            StreamReader sr = new StreamReader(lstrPath + lstrFilename);
            clientsListing = "";
            string txt = sr.ReadLine();

            clientsListing = GlobalFile.DecryptString_DES(txt);
            sr.Close();
            // ASCII encoding turns every character above 127 into '?', so non-ASCII text in the
            // list reaches the parser as question marks.
            byte[] byteArray = System.Text.ASCIIEncoding.ASCII.GetBytes(clientsListing.ToCharArray());
            // Empty decrypted text also returns before the dictionary is cleared.
            if (byteArray.Length == 0)
            {
                return;
            }
            MemoryStream ms = new MemoryStream(byteArray);

            XmlDocument settingsDoc = new XmlDocument();
            // With XmlResolver set to null, Load resolves no external DTDs or entities.
            settingsDoc.XmlResolver = null;

            // From this point the dictionary is rebuilt from the file alone, but rows are only
            // appended to ldtClients.
            this.ldicClients.Clear();

            StreamReader reader = new StreamReader(ms);

            // There is no catch, so a parse or data error goes to the caller after the reader is
            // closed. Clients added before the error stay in the dictionary and the table.
            try
            {
                // Load reads the whole decrypted document from the memory-backed reader.
                settingsDoc.Load(reader);

                // Read in Projectdata
                #region Read in Projectdata
                string projectName = "";
                string lstrLogDenied = "";

                XmlNodeList lstrList = settingsDoc.GetElementsByTagName("PROJECT");
                if (lstrList.Count > 0)
                {
                    // Every PROJECT element is visited, and a later one overwrites the values of
                    // an earlier one. NAME and LOGDENIED are read in separate try blocks, so a
                    // missing one does not stop the other from being read.
                    foreach (XmlElement projNode in lstrList)
                    {
                        try
                        {
                            projectName = projNode["NAME"].InnerText.ToString().Trim();
                        }
                        catch (Exception ex)
                        {
                        }

                        try
                        {
                            lstrLogDenied = projNode["LOGDENIED"].InnerText.ToString().Trim();
                        }
                        catch (Exception ex)
                        {
                        }
                    }
                }
                lstrList = null;
                #endregion

                // LOGDENIED changes the check box only when it is present: "true" in any letter
                // case checks it, and any other text unchecks it. An absent or empty value leaves
                // the box as it was.
                if (lstrLogDenied != null && lstrLogDenied.Length > 0)
                {
                    if (lstrLogDenied.ToUpper() == "TRUE")
                        this.Chk_LogDenied.Checked = true;
                    else
                        this.Chk_LogDenied.Checked = false;
                }
                // Read in AvailableStations…
                #region Read in AvailableStations...
                lstrList = settingsDoc.GetElementsByTagName("Client");

                if (lstrList.Count > 0)
                {
                    // These two strings are reassigned for every client, so no value carries over
                    // from one client to the next.
                    string lstrBacnet = "";
                    string lstrCALLARO = "";

                    foreach (XmlElement clientNode in lstrList)
                    {
                        // These eight child elements are required. If one is missing, the indexer
                        // returns null and InnerText throws, which ends the load.
                        string name = clientNode["Aliasname"].InnerText.ToString().Trim();
                        string address = clientNode["Address"].InnerText.ToString().Trim();
                        // Convert.ToBoolean accepts only "True" or "False", ignoring case, and
                        // throws FormatException for any other text.
                        Boolean active = Convert.ToBoolean(clientNode["Active"].InnerText.ToString().Trim());
                        string lstrWEB = clientNode["WebServer"].InnerText.ToString().Trim();
                        string lstrCALROZO = clientNode["CalrozoServer"].InnerText.ToString().Trim();
                        string lstrISO = clientNode["IsoServer"].InnerText.ToString().Trim();
                        string lstrModBus = clientNode["ModBusTcpServer"].InnerText.ToString().Trim();
                        string lstrSNMP = clientNode["SnmpServer"].InnerText.ToString().Trim();
                        // BACNETServer and CALLAROServer are optional in the file.
                        if (clientNode["BACNETServer"] != null)
                        {
                            lstrBacnet = clientNode["BACNETServer"].InnerText.ToString().Trim();
                        }
                        else
                        {
                            // A missing BACnet or CALLARO element becomes 256 'N' characters, one
                            // per grid cell, meaning no rights anywhere.
                            lstrBacnet = "".PadRight(256, 'N');
                        }
                        if (clientNode["CALLAROServer"] != null)
                        {
                            lstrCALLARO = clientNode["CALLAROServer"].InnerText.ToString().Trim();
                        }
                        else
                        {
                            lstrCALLARO = "".PadRight(256, 'N');
                        }
                        // The permission strings are stored as read and trimmed; their length is
                        // not checked here, although ShowClient and SaveActData index up to
                        // position 255.
                        claClient lclsClient = new claClient();
                        lclsClient.AliasName = name;
                        lclsClient.Address = address;
                        lclsClient.Active = active;
                        lclsClient.WebServer = lstrWEB;
                        lclsClient.CalrozoServer = lstrCALROZO;
                        lclsClient.IsoServer = lstrISO;
                        lclsClient.ModBusTcpServer = lstrModBus;
                        lclsClient.SnmpServer = lstrSNMP;
                        lclsClient.BACNETServer = lstrBacnet;
                        lclsClient.CALLAROServer = lstrCALLARO;

                        // Dictionary.Add throws on a duplicate alias, so a file with two clients
                        // of the same name stops loading at the second one.
                        this.ldicClients.Add(name, lclsClient);
                        // Each client also gets a row in ldtClients with its alias in the Client
                        // column, in file order.
                        DataRow ldrRow = ldtClients.NewRow();
                        ldrRow["Client"] = name;
                        ldtClients.Rows.Add(ldrRow);
                    }	// For	Each...
                }
                #endregion
            }
			finally
			{
				// Closing the reader also closes the MemoryStream beneath it.
				reader.Close();
			}


        }
    }
}
