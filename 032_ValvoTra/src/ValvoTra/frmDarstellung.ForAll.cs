#pragma warning disable 1591
#pragma warning restore 1591
namespace ValvoTra
{
    public partial class frmDarstellung : global::System.Windows.Forms.Form
    {
            private void ForAllToolStripMenuItem_Click(object sender, global::System.EventArgs e)
            {
                if (setAllCell != null && setAllCell.RowIndex >= 0)
                {
                    if (true == m_Field is Feld_Dezimal)
                    {
                        if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 2 && setAllCell.RowIndex >= 0 && setAllCell.RowIndex <= 1)
                        {
                            dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.SelectionBackColor = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;
                            global::System.Drawing.Color col = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;
                            var loopTo1 = (int)2L;
                            int column = 0;
                            for (column = 0; column <= loopTo1; column++)
                            {
                                dgvDarstellung[column, setAllCell.RowIndex].Style.BackColor = col;
                                dgvDarstellung[column, setAllCell.RowIndex].Style.SelectionBackColor = col;
                                if (!ChangedCells.Contains(dgvDarstellung[column, setAllCell.RowIndex]))
                                    ChangedCells.Add(dgvDarstellung[column, setAllCell.RowIndex]);
                            }
                        }
                        else if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 2 && setAllCell.RowIndex == 2)
                        {
                            if (global::Microsoft.VisualBasic.CompilerServices.Operators.CompareString(dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*Yes"), false) == 0)
                            {
                                var loopTo2 = (int)2L;
                                int column = 0;
                                for (column = 0; column <= loopTo2; column++)
                                {
                                    dgvDarstellung[column, setAllCell.RowIndex].Value = GlobalFile.Language.GetString("*Yes");
                                    if (!ChangedCells.Contains(dgvDarstellung[column, setAllCell.RowIndex]))
                                        ChangedCells.Add(dgvDarstellung[column, setAllCell.RowIndex]);
                                }
                            }
                            else if (global::Microsoft.VisualBasic.CompilerServices.Operators.CompareString(dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*No"), false) == 0)
                            {
                                var loopTo3 = (int)2L;
                                int column = 0;
                                for (column = 0; column <= loopTo3; column++)
                                {
                                    dgvDarstellung[column, setAllCell.RowIndex].Value = GlobalFile.Language.GetString("*No");
                                    if (!ChangedCells.Contains(dgvDarstellung[column, setAllCell.RowIndex]))
                                        ChangedCells.Add(dgvDarstellung[column, setAllCell.RowIndex]);
                                }
                            }
                        }
                    }
                    else if (true == m_Field is Feld_TimeLine)
                    {
                        if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 7 && setAllCell.RowIndex >= 0 && setAllCell.RowIndex <= 1)
                        {
                            dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.SelectionBackColor = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;
                            global::System.Drawing.Color col = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;
                            var loopTo4 = (int)7L;
                            int column = 0;
                            for (column = 0; column <= loopTo4; column++)
                            {
                                dgvDarstellung[column, setAllCell.RowIndex].Style.BackColor = col;
                                dgvDarstellung[column, setAllCell.RowIndex].Style.SelectionBackColor = col;
                                if (!ChangedCells.Contains(dgvDarstellung[column, setAllCell.RowIndex]))
                                    ChangedCells.Add(dgvDarstellung[column, setAllCell.RowIndex]);
                            }
                        }
                        else if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 7 && setAllCell.RowIndex >= 3)
                        {
                            int txt = TextWahl[setAllCell.ColumnIndex];
                            var loopTo5 =  7;
                            int column = 0;
                            for (column = 0; column <= loopTo5; column++)
                            {
                                TextWahl[column] = txt;
                                var loopTo6 = (GlobalFile.glbProject.LanguageCount - 1);
                                int language = 0;
                                for (language = 0; language <= loopTo6; language++)
                                {
                                    dgvDarstellung[column, language + 3].Value = dgvDarstellung[setAllCell.ColumnIndex, language + 3].Value;
                                    if (!ChangedCells.Contains(dgvDarstellung[column, language + 3]))
                                        ChangedCells.Add(dgvDarstellung[column, language + 3]);
                                }
                            }
                        }
                    }
                    // ********** Schalter ********************************************************
                    else if (true == m_Field is Feld_Schalter | true == m_Field is Feld_BitSchalter | true == m_Field is Feld_MenüSchalter | true == m_Field is Feld_Taster)
                    {
                        if (Anzeige == 0)
                        {
                            if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 7 && setAllCell.RowIndex >= 0 && setAllCell.RowIndex <= 1)
                            {
                                dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.SelectionBackColor = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;
                                global::System.Drawing.Color col = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;
                                var loopTo7 = (int)7L;
                                int column = 0;
                                for (column = 0; column <= loopTo7; column++)
                                {
                                    dgvDarstellung[column, setAllCell.RowIndex].Style.BackColor = col;
                                    dgvDarstellung[column, setAllCell.RowIndex].Style.SelectionBackColor = col;
                                    if (!ChangedCells.Contains(dgvDarstellung[column, setAllCell.RowIndex]))
                                        ChangedCells.Add(dgvDarstellung[column, setAllCell.RowIndex]);
                                }
                            }
                            else if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 7 && setAllCell.RowIndex >= 3)
                            {
                                int txt = TextWahl[setAllCell.ColumnIndex];
                                var loopTo8 = (int)7L;
                                int column = 0;
                                for (column = 0; column <= loopTo8; column++)
                                {
                                    TextWahl[column] = txt;
                                    var loopTo9 = (GlobalFile.glbProject.LanguageCount - 1);
                                    int language = 0;
                                    for (language = 0; language <= loopTo9; language++)
                                    {
                                        dgvDarstellung[column, language + 3].Value = dgvDarstellung[setAllCell.ColumnIndex, language + 3].Value;
                                        if (!ChangedCells.Contains(dgvDarstellung[column, language + 3]))
                                            ChangedCells.Add(dgvDarstellung[column, language + 3]);
                                    }
                                }
                            }
                            else if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 7 && setAllCell.RowIndex == 2)
                            {
                                if (global::Microsoft.VisualBasic.CompilerServices.Operators.CompareString(dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*Yes"), false) == 0)
                                {
                                    var loopTo10 = (int)7L;
                                    int column = 0;
                                    for (column = 0; column <= loopTo10; column++)
                                    {
                                        dgvDarstellung[column, setAllCell.RowIndex].Value = GlobalFile.Language.GetString("*Yes");
                                        if (!ChangedCells.Contains(dgvDarstellung[column, setAllCell.RowIndex]))
                                            ChangedCells.Add(dgvDarstellung[column, setAllCell.RowIndex]);
                                    }
                                }
                                else if (global::Microsoft.VisualBasic.CompilerServices.Operators.CompareString(dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*No"), false) == 0)
                                {
                                    var loopTo11 = (int)7L;
                                    int column = 0;
                                    for (column = 0; column <= loopTo11; column++)
                                    {
                                        dgvDarstellung[column, setAllCell.RowIndex].Value = GlobalFile.Language.GetString("*No");
                                        if (!ChangedCells.Contains(dgvDarstellung[column, setAllCell.RowIndex]))
                                            ChangedCells.Add(dgvDarstellung[column, setAllCell.RowIndex]);
                                    }
                                }
                            }
                        }
                        else if (Anzeige == 1)
                        {
                            if (setAllCell.RowIndex == 0)
                            {
                                var loopTo12 = (int)7L;
                                int column = 0;
                                for (column = 0; column <= loopTo12; column++)
                                {
                                    SymbolWahl[column] = SymbolWahl[setAllCell.ColumnIndex];
                                    SymbolName[column] = SymbolName[setAllCell.ColumnIndex];
                                    dgvDarstellung[column, setAllCell.RowIndex].Value = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value;
                                    if (!ChangedCells.Contains(dgvDarstellung[column, setAllCell.RowIndex]))
                                        ChangedCells.Add(dgvDarstellung[column, setAllCell.RowIndex]);
                                }
                            }
                            else if (global::Microsoft.VisualBasic.CompilerServices.Operators.CompareString(dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*Yes"), false) == 0)
                            {
                                var loopTo13 = (int)7L;
                                int column = 0;
                                for (column = 0; column <= loopTo13; column++)
                                {
                                    dgvDarstellung[column, setAllCell.RowIndex].Value = GlobalFile.Language.GetString("*Yes");
                                    if (!ChangedCells.Contains(dgvDarstellung[column, setAllCell.RowIndex]))
                                        ChangedCells.Add(dgvDarstellung[column, setAllCell.RowIndex]);
                                }
                            }
                            else if (global::Microsoft.VisualBasic.CompilerServices.Operators.CompareString(dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*No"), false) == 0)
                            {
                                var loopTo14 = (int)7L;
                                int column = 0;
                                for (column = 0; column <= loopTo14; column++)
                                {
                                    dgvDarstellung[column, setAllCell.RowIndex].Value = GlobalFile.Language.GetString("*No");
                                    if (!ChangedCells.Contains(dgvDarstellung[column, setAllCell.RowIndex]))
                                        ChangedCells.Add(dgvDarstellung[column, setAllCell.RowIndex]);
                                }
                            }
                        }
                    }
                    // ********** Meldetext  *******************************************************
                    else if (true == m_Field is Feld_MeldeText)
                    {
                        if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 2 && setAllCell.RowIndex >= 0 && setAllCell.RowIndex <= 1)
                        {
                            dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.SelectionBackColor = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;
                            global::System.Drawing.Color col = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;
                            var loopTo15 = (int)2L;
                            int column = 0;
                            for (column = 0; column <= loopTo15; column++)
                            {
                                dgvDarstellung[column, setAllCell.RowIndex].Style.BackColor = col;
                                dgvDarstellung[column, setAllCell.RowIndex].Style.SelectionBackColor = col;
                                if (!ChangedCells.Contains(dgvDarstellung[column, setAllCell.RowIndex]))
                                    ChangedCells.Add(dgvDarstellung[column, setAllCell.RowIndex]);
                            }
                        }
                        else if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 2 && setAllCell.RowIndex == 2)
                        {
                            if (global::Microsoft.VisualBasic.CompilerServices.Operators.CompareString(dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*Yes"), false) == 0)
                            {
                                var loopTo16 = (int)2L;
                                int column = 0;
                                for (column = 0; column <= loopTo16; column++)
                                {
                                    dgvDarstellung[column, setAllCell.RowIndex].Value = GlobalFile.Language.GetString("*Yes");
                                    if (!ChangedCells.Contains(dgvDarstellung[column, setAllCell.RowIndex]))
                                        ChangedCells.Add(dgvDarstellung[column, setAllCell.RowIndex]);
                                }
                            }
                            else if (global::Microsoft.VisualBasic.CompilerServices.Operators.CompareString(dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*No"), false) == 0)
                            {
                                var loopTo17 = (int)2L;
                                int column = 0;
                                for (column = 0; column <= loopTo17; column++)
                                {
                                    dgvDarstellung[column, setAllCell.RowIndex].Value = GlobalFile.Language.GetString("*No");
                                    if (!ChangedCells.Contains(dgvDarstellung[column, setAllCell.RowIndex]))
                                        ChangedCells.Add(dgvDarstellung[column, setAllCell.RowIndex]);
                                }
                            }
                        }
                    }
                    // *********** AnalogBalken *****************************************************
                    else if (true == m_Field is Feld_AnalogBalken)
                    {
                        if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 2 && setAllCell.RowIndex >= 0 && setAllCell.RowIndex <= 1)
                        {
                            dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.SelectionBackColor = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;
                            global::System.Drawing.Color col = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;
                            var loopTo18 = (int)2L;
                            int column = 0;
                            for (column = 0; column <= loopTo18; column++)
                            {
                                dgvDarstellung[column, setAllCell.RowIndex].Style.BackColor = col;
                                dgvDarstellung[column, setAllCell.RowIndex].Style.SelectionBackColor = col;
                                if (!ChangedCells.Contains(dgvDarstellung[column, setAllCell.RowIndex]))
                                    ChangedCells.Add(dgvDarstellung[column, setAllCell.RowIndex]);
                            }
                        }
                        else if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 2 && setAllCell.RowIndex == 2)
                        {
                            if (global::Microsoft.VisualBasic.CompilerServices.Operators.CompareString(dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*Yes"), false) == 0)
                            {
                                var loopTo19 = (int)2L;
                                int column = 0;
                                for (column = 0; column <= loopTo19; column++)
                                {
                                    dgvDarstellung[column, setAllCell.RowIndex].Value = GlobalFile.Language.GetString("*Yes");
                                    if (!ChangedCells.Contains(dgvDarstellung[column, setAllCell.RowIndex]))
                                        ChangedCells.Add(dgvDarstellung[column, setAllCell.RowIndex]);
                                }
                            }
                            else if (global::Microsoft.VisualBasic.CompilerServices.Operators.CompareString(dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*No"), false) == 0)
                            {
                                var loopTo20 = (int)2L;
                                int column = 0;
                                for (column = 0; column <= loopTo20; column++)
                                {
                                    dgvDarstellung[column, setAllCell.RowIndex].Value = GlobalFile.Language.GetString("*No");
                                    if (!ChangedCells.Contains(dgvDarstellung[column, setAllCell.RowIndex]))
                                        ChangedCells.Add(dgvDarstellung[column, setAllCell.RowIndex]);
                                }
                            }
                        }
                    }
                    // ************ Textbox + KD-Feld  ********************************************************
                    else if (true == m_Field is Feld_Menü | true == m_Field is Feld_ApplikationEnde | true == m_Field is Feld_Aufruf | true == m_Field is Feld_RezeptSpeichern | true == m_Field is Feld_RezeptLaden | true == m_Field is Feld_RezeptLöschen | true == m_Field is Feld_DBReport | true == m_Field is Feld_TextReport | true == m_Field is Feld_MeldeStatistik | true == m_Field is Feld_Tastentransfer | true == m_Field is DBDataProvider)
                    {
                        if (Anzeige == 0)
                        {
                            if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 1 && setAllCell.RowIndex >= 0 && setAllCell.RowIndex <= 1)
                            {
                                dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.SelectionBackColor = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;
                                global::System.Drawing.Color col = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;
                                var loopTo21 = (int)1L;
                                int column = 0;
                                for (column = 0; column <= loopTo21; column++)
                                {
                                    dgvDarstellung[column, setAllCell.RowIndex].Style.BackColor = col;
                                    dgvDarstellung[column, setAllCell.RowIndex].Style.SelectionBackColor = col;
                                    if (!ChangedCells.Contains(dgvDarstellung[column, setAllCell.RowIndex]))
                                        ChangedCells.Add(dgvDarstellung[column, setAllCell.RowIndex]);
                                }
                            }
                            else if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 1 && setAllCell.RowIndex >= 3)
                            {
                                int txt = TextWahl[setAllCell.ColumnIndex];
                                var loopTo22 = (int)1L;
                                int column = 0;
                                for (column = 0; column <= loopTo22; column++)
                                {
                                    TextWahl[column] = txt;
                                    var loopTo23 = (GlobalFile.glbProject.LanguageCount - 1);
                                    int language = 0;
                                    for (language = 0; language <= loopTo23; language++)
                                    {
                                        dgvDarstellung[column, language + 3].Value = dgvDarstellung[setAllCell.ColumnIndex, language + 3].Value;
                                        if (!ChangedCells.Contains(dgvDarstellung[column, language + 3]))
                                            ChangedCells.Add(dgvDarstellung[column, language + 3]);
                                    }
                                }
                            }
                            else if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 1 && setAllCell.RowIndex == 2)
                            {
                                if (global::Microsoft.VisualBasic.CompilerServices.Operators.CompareString(dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*Yes"), false) == 0)
                                {
                                    var loopTo24 = (int)1L;
                                    int column = 0;
                                    for (column = 0; column <= loopTo24; column++)
                                    {
                                        dgvDarstellung[column, setAllCell.RowIndex].Value = GlobalFile.Language.GetString("*Yes");
                                        if (!ChangedCells.Contains(dgvDarstellung[column, setAllCell.RowIndex]))
                                            ChangedCells.Add(dgvDarstellung[column, setAllCell.RowIndex]);
                                    }
                                }
                                else if (global::Microsoft.VisualBasic.CompilerServices.Operators.CompareString(dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value.ToString(), GlobalFile.Language.GetString("*No"), false) == 0)
                                {
                                    var loopTo25 = (int)1L;
                                    int column = 0;
                                    for (column = 0; column <= loopTo25; column++)
                                    {
                                        dgvDarstellung[column, setAllCell.RowIndex].Value = GlobalFile.Language.GetString("*No");
                                        if (!ChangedCells.Contains(dgvDarstellung[column, setAllCell.RowIndex]))
                                            ChangedCells.Add(dgvDarstellung[column, setAllCell.RowIndex]);
                                    }
                                }
                            }
                        }
                        else if (Anzeige == 1)
                        {
                            var loopTo26 = (int)1L;
                            int column = 0;
                            for (column = 0; column <= loopTo26; column++)
                            {
                                SymbolWahl[column] = SymbolWahl[setAllCell.ColumnIndex];
                                SymbolName[column] = SymbolName[setAllCell.ColumnIndex];
                                dgvDarstellung[column, setAllCell.RowIndex].Value = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value;
                                if (!ChangedCells.Contains(dgvDarstellung[column, setAllCell.RowIndex]))
                                    ChangedCells.Add(dgvDarstellung[column, setAllCell.RowIndex]);
                            }
                        }
                    }
                    else if (true == m_Field is Feld_Tabelle)
                    {
                        if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 3 && setAllCell.RowIndex >= 0 && setAllCell.RowIndex <= 1)
                        {
                            dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.SelectionBackColor = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;
                            global::System.Drawing.Color col = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;
                            var loopTo27 = (int)3L;
                            int column = 0;
                            for (column = 0; column <= loopTo27; column++)
                            {
                                dgvDarstellung[column, setAllCell.RowIndex].Style.BackColor = col;
                                dgvDarstellung[column, setAllCell.RowIndex].Style.SelectionBackColor = col;
                                if (!ChangedCells.Contains(dgvDarstellung[column, setAllCell.RowIndex]))
                                    ChangedCells.Add(dgvDarstellung[column, setAllCell.RowIndex]);
                            }
                        }
                    }
                    // ********** SymbolAnimation ***********************************************************
                    else if (true == m_Field is Feld_SymbolAnimation)
                    {
                    }
                    // ******** Systemfeld *************************************************
                    else if (true == m_Field is Systemfeld)
                    {

                        if (Anzeige == 0)
                        {
                            if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 2 && setAllCell.RowIndex >= 0 && setAllCell.RowIndex <= 1)
                            {
                                dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.SelectionBackColor = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;
                                global::System.Drawing.Color col = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Style.BackColor;
                                var loopTo28 = (int)2L;
                                int column = 0;
                                for (column = 0; column <= loopTo28; column++)
                                {
                                    dgvDarstellung[column, setAllCell.RowIndex].Style.BackColor = col;
                                    dgvDarstellung[column, setAllCell.RowIndex].Style.SelectionBackColor = col;
                                    if (!ChangedCells.Contains(dgvDarstellung[column, setAllCell.RowIndex]))
                                        ChangedCells.Add(dgvDarstellung[column, setAllCell.RowIndex]);
                                }
                            }
                            else if (setAllCell.ColumnIndex >= 0 && setAllCell.ColumnIndex <= 2 && setAllCell.RowIndex >= 2)
                            {
                                int txt = TextWahl[setAllCell.ColumnIndex];
                                var loopTo29 = (int)2L;
                                int column = 0;
                                for (column = 0; column <= loopTo29; column++)
                                {
                                    TextWahl[column] = txt;
                                    var loopTo30 = (GlobalFile.glbProject.LanguageCount - 1);
                                    int language = 0;
                                    for (language = 0; language <= loopTo30; language++)
                                    {
                                        dgvDarstellung[column, language + 3].Value = dgvDarstellung[setAllCell.ColumnIndex, language + 3].Value;
                                        if (!ChangedCells.Contains(dgvDarstellung[column, language + 3]))
                                            ChangedCells.Add(dgvDarstellung[column, language + 3]);
                                    }
                                }
                            }
                        }
                        else if (Anzeige == 1)
                        {
                            var loopTo31 = (int)2L;
                            int column = 0;
                            for (column = 0; column <= loopTo31; column++)
                            {
                                SymbolWahl[column] = SymbolWahl[setAllCell.ColumnIndex];
                                SymbolName[column] = SymbolName[setAllCell.ColumnIndex];
                                dgvDarstellung[column, setAllCell.RowIndex].Value = dgvDarstellung[setAllCell.ColumnIndex, setAllCell.RowIndex].Value;
                                if (!ChangedCells.Contains(dgvDarstellung[column, setAllCell.RowIndex]))
                                    ChangedCells.Add(dgvDarstellung[column, setAllCell.RowIndex]);
                            }
                        }
                        else if (Anzeige == 2)
                        {
                        }
                    }
                    dgvDarstellung.ClearSelection();
                    setAllCell = null;
                }
            }
        }
}
