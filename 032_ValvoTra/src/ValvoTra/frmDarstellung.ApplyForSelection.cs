using Microsoft.VisualBasic.CompilerServices;
using System.Runtime.CompilerServices;
namespace ValvoTra
{
    public partial class frmDarstellung : System.Windows.Forms.Form
    {
        private void ApplyForSelectionToolStripMenuItem_Click(object sender, System.EventArgs e)
        {
            try
            {
                if (setAllCell != null && setAllCell.RowIndex >= 0)
                {
                    int Start = setAllCell.ColumnIndex;
                    int Ende = setAllCell.ColumnIndex;
                    if (setAllCell.Tag != null && Versioned.IsNumeric(RuntimeHelpers.GetObjectValue(setAllCell.Tag)))
                    {
                        if (setAllCell.ColumnIndex > Conversions.ToInteger(setAllCell.Tag))
                        {
                            Start = Conversions.ToInteger(setAllCell.Tag);
                        }
                        if (setAllCell.ColumnIndex < Conversions.ToInteger(setAllCell.Tag))
                        {
                            Ende = Conversions.ToInteger(setAllCell.Tag);
                        }
                    }

                    if (m_Field is Feld_Dezimal)
                    {
                        if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 2 && setAllCell.RowIndex >= 0 && setAllCell.RowIndex <= 1)
                        {
                            dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.SelectionBackColor = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;
                            System.Drawing.Color wertCol = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;

                            if (Ende > 2)
                                Ende = 2;
                            for (int i = Start; i <= Ende; i += 1)
                            {
                                dgvDarstellung[i, setAllCell.RowIndex].Style.BackColor = wertCol;
                                dgvDarstellung[i, setAllCell.RowIndex].Style.SelectionBackColor = wertCol;
                                if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                {
                                    ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                                }
                            }
                        }
                        else if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 2 && setAllCell.RowIndex == 2)
                        {
                            if (Operators.CompareString(dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*Yes"), false) == 0)
                            {
                                if (Ende > 2)
                                    Ende = 2;
                                for (int i = Start; i <= Ende; i += 1)
                                {
                                    dgvDarstellung[i, setAllCell.RowIndex].Value = GlobalFile.Language.GetString("*Yes");
                                    if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                    {
                                        ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                                    }
                                }
                            }
                            else if (Operators.CompareString(dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*No"), false) == 0)
                            {
                                if (Ende > 2)
                                    Ende = 2;
                                for (int i = Start; i <= Ende; i += 1)
                                {
                                    dgvDarstellung[i, setAllCell.RowIndex].Value = GlobalFile.Language.GetString("*No");
                                    if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                    {
                                        ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                                    }
                                }
                            }
                        }
                    }
                    else if (m_Field is Feld_TimeLine)
                    {
                        if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 7 && setAllCell.RowIndex >= 0 && setAllCell.RowIndex <= 1)
                        {
                            dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.SelectionBackColor = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;
                            System.Drawing.Color wertCol = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;

                            if (Ende > 7)
                                Ende = 7;
                            for (int i = Start; i <= Ende; i += 1)
                            {
                                dgvDarstellung[i, setAllCell.RowIndex].Style.BackColor = wertCol;
                                dgvDarstellung[i, setAllCell.RowIndex].Style.SelectionBackColor = wertCol;
                                if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                {
                                    ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                                }
                            }
                        }
                        else if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 7 && setAllCell.RowIndex >= 3)
                        {
                            // Zeilen der gleichen Spalte werden vereinheitlicht: Textkonvertierung auch
                            int TempZW = TextWahl[setAllCell.ColumnIndex];
                            if (Ende > 7)
                                Ende = 7;
                            for (int i = Start; i <= Ende; i += 1)
                            {
                                TextWahl[i] = TempZW;
                                for (int j = 0, loopTo = GlobalFile.glbProject.LanguageCount - 1; j <= loopTo; j += 1)
                                {
                                    dgvDarstellung[i, j + 3].Value = dgvDarstellung[setAllCell.ColumnIndex, j + 3].Value;
                                    if (!ChangedCells.Contains(dgvDarstellung[i, j + 3]))
                                    {
                                        ChangedCells.Add(dgvDarstellung[i, j + 3]);
                                    }
                                }
                            }
                        }
                    }
                    else if (m_Field is Feld_Schalter || m_Field is Feld_BitSchalter || m_Field is Feld_MenüSchalter || m_Field is Feld_Taster)
                    {
                        if (Anzeige == 0)
                        {
                            if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 7 && setAllCell.RowIndex >= 0 && setAllCell.RowIndex <= 1)
                            {
                                dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.SelectionBackColor = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;
                                System.Drawing.Color wertCol = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;

                                if (Ende > 7)
                                    Ende = 7;
                                for (int i = Start; i <= Ende; i += 1)
                                {
                                    dgvDarstellung[i, setAllCell.RowIndex].Style.BackColor = wertCol;
                                    dgvDarstellung[i, setAllCell.RowIndex].Style.SelectionBackColor = wertCol;
                                    if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                    {
                                        ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                                    }
                                }
                            }
                            else if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 7 && setAllCell.RowIndex >= 3)
                            {
                                // Zeilen der gleichen Spalte werden vereinheitlicht: Textkonvertierung auch
                                int TempZW = TextWahl[setAllCell.ColumnIndex];
                                if (Ende > 7)
                                    Ende = 7;
                                for (int i = Start; i <= Ende; i += 1)
                                {
                                    TextWahl[i] = TempZW;
                                    for (int j = 0, loopTo1 = GlobalFile.glbProject.LanguageCount - 1; j <= loopTo1; j += 1)
                                    {
                                        dgvDarstellung[i, j + 3].Value = dgvDarstellung[setAllCell.ColumnIndex, j + 3].Value;
                                        if (!ChangedCells.Contains(dgvDarstellung[i, j + 3]))
                                        {
                                            ChangedCells.Add(dgvDarstellung[i, j + 3]);
                                        }
                                    }
                                }
                            }
                            else if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 7 && setAllCell.RowIndex == 2)
                            {
                                if (Operators.CompareString(dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*Yes"), false) == 0)
                                {
                                    if (Ende > 7)
                                        Ende = 7;
                                    for (int i = Start; i <= Ende; i += 1)
                                    {
                                        dgvDarstellung[i, setAllCell.RowIndex].Value = GlobalFile.Language.GetString("*Yes");
                                        if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                        {
                                            ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                                        }
                                    }
                                }
                                else if (Operators.CompareString(dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*No"), false) == 0)
                                {
                                    if (Ende > 7)
                                        Ende = 7;
                                    for (int i = Start; i <= Ende; i += 1)
                                    {
                                        dgvDarstellung[i, setAllCell.RowIndex].Value = GlobalFile.Language.GetString("*No");
                                        if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                        {
                                            ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                                        }
                                    }
                                }
                            }
                        }
                        else if (Anzeige == 1)
                        {
                            if (setAllCell.RowIndex == 0)
                            {
                                if (Ende > 7)
                                    Ende = 7;
                                for (int i = Start; i <= Ende; i += 1)
                                {
                                    SymbolWahl[i] = SymbolWahl[setAllCell.ColumnIndex];
                                    SymbolName[i] = SymbolName[setAllCell.ColumnIndex];
                                    dgvDarstellung[i, setAllCell.RowIndex].Value = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value;
                                    if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                    {
                                        ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                                    }
                                }
                            }
                            else if (Operators.CompareString(dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*Yes"), false) == 0)
                            {
                                if (Ende > 7)
                                    Ende = 7;
                                for (int i = Start; i <= Ende; i += 1)
                                {
                                    dgvDarstellung[i, setAllCell.RowIndex].Value = GlobalFile.Language.GetString("*Yes");
                                    if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                    {
                                        ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                                    }
                                }
                            }
                            else if (Operators.CompareString(dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*No"), false) == 0)
                            {
                                if (Ende > 7)
                                    Ende = 7;
                                for (int i = Start; i <= Ende; i += 1)
                                {
                                    dgvDarstellung[i, setAllCell.RowIndex].Value = GlobalFile.Language.GetString("*No");
                                    if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                    {
                                        ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                                    }
                                }
                            }
                        }
                    }
                    else if (m_Field is Feld_MeldeText)
                    {
                        if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 2 && setAllCell.RowIndex >= 0 && setAllCell.RowIndex <= 1)
                        {
                            dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.SelectionBackColor = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;
                            System.Drawing.Color wertCol = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;

                            if (Ende > 2)
                                Ende = 2;
                            for (int i = Start; i <= Ende; i += 1)
                            {
                                dgvDarstellung[i, setAllCell.RowIndex].Style.BackColor = wertCol;
                                dgvDarstellung[i, setAllCell.RowIndex].Style.SelectionBackColor = wertCol;
                                if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                {
                                    ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                                }
                            }
                        }
                        else if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 2 && setAllCell.RowIndex == 2)
                        {
                            if (Operators.CompareString(dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*Yes"), false) == 0)
                            {
                                if (Ende > 2)
                                    Ende = 2;
                                for (int i = Start; i <= Ende; i += 1)
                                {
                                    dgvDarstellung[i, setAllCell.RowIndex].Value = GlobalFile.Language.GetString("*Yes");
                                    if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                    {
                                        ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                                    }
                                }
                            }
                            else if (Operators.CompareString(dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*No"), false) == 0)
                            {
                                if (Ende > 2)
                                    Ende = 2;
                                for (int i = Start; i <= Ende; i += 1)
                                {
                                    dgvDarstellung[i, setAllCell.RowIndex].Value = GlobalFile.Language.GetString("*No");
                                    if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                    {
                                        ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                                    }
                                }
                            }
                        }
                    }
                    else if (m_Field is Feld_AnalogBalken)
                    {
                        if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 2 && setAllCell.RowIndex >= 0 && setAllCell.RowIndex <= 1)
                        {
                            dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.SelectionBackColor = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;
                            System.Drawing.Color wertCol = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;

                            if (Ende > 2)
                                Ende = 2;
                            for (int i = Start; i <= Ende; i += 1)
                            {
                                dgvDarstellung[i, setAllCell.RowIndex].Style.BackColor = wertCol;
                                dgvDarstellung[i, setAllCell.RowIndex].Style.SelectionBackColor = wertCol;
                                if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                {
                                    ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                                }
                            }
                        }
                        else if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 2 && setAllCell.RowIndex == 2)
                        {
                            if (Operators.CompareString(dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*Yes"), false) == 0)
                            {
                                if (Ende > 2)
                                    Ende = 2;
                                for (int i = Start; i <= Ende; i += 1)
                                {
                                    dgvDarstellung[i, setAllCell.RowIndex].Value = GlobalFile.Language.GetString("*Yes");
                                    if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                    {
                                        ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                                    }
                                }
                            }
                            else if (Operators.CompareString(dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*No"), false) == 0)
                            {
                                if (Ende > 2)
                                    Ende = 2;
                                for (int i = Start; i <= Ende; i += 1)
                                {
                                    dgvDarstellung[i, setAllCell.RowIndex].Value = GlobalFile.Language.GetString("*No");
                                    if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                    {
                                        ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                                    }
                                }
                            }
                        }
                    }
                    else if (m_Field is Feld_Menü || m_Field is Feld_ApplikationEnde || m_Field is Feld_Aufruf || m_Field is Feld_RezeptSpeichern || m_Field is Feld_RezeptLaden || m_Field is Feld_RezeptLöschen || m_Field is Feld_DBReport || m_Field is Feld_TextReport || m_Field is Feld_MeldeStatistik || m_Field is Feld_Tastentransfer || m_Field is DBDataProvider)
                    {
                        if (Anzeige == 0)
                        {
                            if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 1 && setAllCell.RowIndex >= 0 && setAllCell.RowIndex <= 1)
                            {
                                dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.SelectionBackColor = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;
                                System.Drawing.Color wertCol = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;

                                if (Ende > 1)
                                    Ende = 1;
                                for (int i = Start; i <= Ende; i += 1)
                                {
                                    dgvDarstellung[i, setAllCell.RowIndex].Style.BackColor = wertCol;
                                    dgvDarstellung[i, setAllCell.RowIndex].Style.SelectionBackColor = wertCol;
                                    if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                    {
                                        ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                                    }
                                }
                            }
                            else if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 1 && setAllCell.RowIndex >= 3)
                            {
                                // Zeilen der gleichen Spalte werden vereinheitlicht: Textkonvertierung auch
                                int TempZW = TextWahl[setAllCell.ColumnIndex];
                                if (Ende > 1)
                                    Ende = 1;
                                for (int i = Start; i <= Ende; i += 1)
                                {
                                    TextWahl[i] = TempZW;
                                    for (int j = 0, loopTo2 = GlobalFile.glbProject.LanguageCount - 1; j <= loopTo2; j += 1)
                                    {
                                        dgvDarstellung[i, j + 3].Value = dgvDarstellung[setAllCell.ColumnIndex, j + 3].Value;
                                        if (!ChangedCells.Contains(dgvDarstellung[i, j + 3]))
                                        {
                                            ChangedCells.Add(dgvDarstellung[i, j + 3]);
                                        }
                                    }
                                }
                            }
                            else if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 1 && setAllCell.RowIndex == 2)
                            {
                                if (Operators.CompareString(dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*Yes"), false) == 0)
                                {
                                    if (Ende > 1)
                                        Ende = 1;
                                    for (int i = Start; i <= Ende; i += 1)
                                    {
                                        dgvDarstellung[i, setAllCell.RowIndex].Value = GlobalFile.Language.GetString("*Yes");
                                        if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                        {
                                            ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                                        }
                                    }
                                }
                                else if (Operators.CompareString(dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*No"), false) == 0)
                                {
                                    if (Ende > 1)
                                        Ende = 1;
                                    for (int i = Start; i <= Ende; i += 1)
                                    {
                                        dgvDarstellung[i, setAllCell.RowIndex].Value = GlobalFile.Language.GetString("*No");
                                        if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                        {
                                            ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                                        }
                                    }
                                }
                            }
                        }
                        else if (Anzeige == 1)
                        {
                            if (Ende > 1)
                                Ende = 1;
                            for (int i = Start; i <= Ende; i += 1)
                            {
                                SymbolWahl[i] = SymbolWahl[setAllCell.ColumnIndex];
                                SymbolName[i] = SymbolName[setAllCell.ColumnIndex];
                                dgvDarstellung[i, setAllCell.RowIndex].Value = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value;
                                if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                {
                                    ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                                }
                            }
                        }
                    }
                    else if (m_Field is Feld_Tabelle)
                    {
                        if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 3 && setAllCell.RowIndex >= 0 && setAllCell.RowIndex <= 1)
                        {
                            dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.SelectionBackColor = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;
                            System.Drawing.Color wertCol = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;

                            if (Ende > 3)
                                Ende = 3;
                            for (int i = Start; i <= Ende; i += 1)
                            {
                                dgvDarstellung[i, setAllCell.RowIndex].Style.BackColor = wertCol;
                                dgvDarstellung[i, setAllCell.RowIndex].Style.SelectionBackColor = wertCol;
                                if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                {
                                    ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                                }
                            }
                        }
                    }
                    else if (m_Field is Feld_SymbolAnimation)
                    {
                    }
                    else if (m_Field is Systemfeld)
                    {
                        if (Anzeige == 0)
                        {
                            if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 2 && setAllCell.RowIndex >= 0 && setAllCell.RowIndex <= 1)
                            {
                                dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.SelectionBackColor = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;
                                System.Drawing.Color wertCol = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;

                                if (Ende > 2)
                                    Ende = 2;
                                for (int i = Start; i <= Ende; i += 1)
                                {
                                    dgvDarstellung[i, setAllCell.RowIndex].Style.BackColor = wertCol;
                                    dgvDarstellung[i, setAllCell.RowIndex].Style.SelectionBackColor = wertCol;
                                    if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                    {
                                        ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                                    }
                                }
                            }
                            else if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 2 && setAllCell.RowIndex >= 2)
                            {
                                // Zeilen der gleichen Spalte werden vereinheitlicht: Textkonvertierung auch
                                int TempZW = TextWahl[setAllCell.ColumnIndex];
                                if (Ende > 2)
                                    Ende = 2;
                                for (int i = Start; i <= Ende; i += 1)
                                {
                                    TextWahl[i] = TempZW;
                                    for (int j = 0, loopTo3 = GlobalFile.glbProject.LanguageCount - 1; j <= loopTo3; j += 1)
                                    {
                                        if (j + 3 < dgvDarstellung.RowCount)
                                        {
                                            dgvDarstellung[i, j + 3].Value = dgvDarstellung[setAllCell.ColumnIndex, j + 3].Value;
                                            if (!ChangedCells.Contains(dgvDarstellung[i, j + 3]))
                                            {
                                                ChangedCells.Add(dgvDarstellung[i, j + 3]);
                                            }
                                        }
                                    }
                                }
                            }
                        }
                        else if (Anzeige == 1)
                        {
                            if (Ende > 2)
                                Ende = 2;
                            for (int i = Start; i <= Ende; i += 1)
                            {
                                SymbolWahl[i] = SymbolWahl[setAllCell.ColumnIndex];
                                SymbolName[i] = SymbolName[setAllCell.ColumnIndex];
                                dgvDarstellung[i, setAllCell.RowIndex].Value = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value;
                                if (!ChangedCells.Contains(dgvDarstellung[i, setAllCell.RowIndex]))
                                {
                                    ChangedCells.Add(dgvDarstellung[i, setAllCell.RowIndex]);
                                }
                            }
                        }
                    }

                    dgvDarstellung.ClearSelection();
                    setAllCell = null;
                }
            }
            catch (System.Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
        }

        private void dgvDarstellung_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            if (e.Button == System.Windows.Forms.MouseButtons.Right)
            {
                System.Windows.Forms.DataGridView.HitTestInfo hit = dgvDarstellung.HitTest(e.X, e.Y);
                if (hit.RowIndex >= 0 & hit.ColumnIndex >= 0)
                {
                    setAllCell = dgvDarstellung[hit.ColumnIndex, hit.RowIndex];
                }
            }
            else
            {
                dgvDarstellung.ClearSelection();
            }
        }

        private void conSet4All_Opening(object sender, System.ComponentModel.CancelEventArgs e)
        {
            if(setAllCell != null)
            {
                if(((setAllCell.RowIndex<0) |(setAllCell.ColumnIndex<0)))
                {
                    e.Cancel = true;
                }
            }
            else
            {
                e.Cancel = true;
            }
        }
    }
}
