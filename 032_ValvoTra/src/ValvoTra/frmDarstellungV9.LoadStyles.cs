using System;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
namespace ValvoTra
{
    public partial class frmDarstellungV9 : System.Windows.Forms.Form
    {
        private void LoadStyles()
        {
            if (_fields != null)
            {
                if (_fields.Count > 0)
                {
                    if (_fields[0] is Feld_Schalter_V9)
                    {
                        Feld_Schalter_V9 f = (Feld_Schalter_V9)_fields[0];

                        // *************************************************************
                        // Normal
                        // *************************************************************
                        for (int i = 0, loopTo = f[0].StateCount - 1; i <= loopTo; i++)
                        {
                            dgvColorsNormal[i, 0].Style.BackColor = f[0].get_PrimaryBackColor(i);
                            dgvColorsNormal[i, 1].Style.BackColor = f[0].get_SecondaryBackColor(i);
                            dgvColorsNormal[i, 2].Style.BackColor = f[0].get_ForeColor(i);
                            dgvColorsNormal[i, 0].Style.SelectionBackColor = f[0].get_PrimaryBackColor(i);
                            dgvColorsNormal[i, 1].Style.SelectionBackColor = f[0].get_SecondaryBackColor(i);
                            dgvColorsNormal[i, 2].Style.SelectionBackColor = f[0].get_ForeColor(i);
                        }

                        for (int i = 0, loopTo1 = f[0].StateCount - 1; i <= loopTo1; i++)
                            SetImage(f[0].get_Symbol(i).X, f[0].get_Symbol(i).Y, dgvSymbolsNormal[i, 0]);
                        switch (f[0].ImageLayout)
                        {
                            case Darstellung.FieldImageLayout.None:
                                {
                                    cmbImageLayoutNormal.SelectedIndex = Array.IndexOf(_imageLayouts, GlobalFile.Language.GetString("*FieldImageLayout_None"));
                                    break;
                                }
                            case Darstellung.FieldImageLayout.Stretch:
                                {
                                    cmbImageLayoutNormal.SelectedIndex = Array.IndexOf(_imageLayouts, GlobalFile.Language.GetString("*FieldImageLayout_Stretch"));
                                    break;
                                }
                            case Darstellung.FieldImageLayout.Center:
                                {
                                    cmbImageLayoutNormal.SelectedIndex = Array.IndexOf(_imageLayouts, GlobalFile.Language.GetString("*FieldImageLayout_Center"));
                                    break;
                                }
                        }

                        switch (f[0].TextImageRelation)
                        {
                            case Darstellung.TextImageRelation.ImageBeforeText:
                                {
                                    cmbTextImageRelationNormal.SelectedIndex = Array.IndexOf(_textImageRelations, GlobalFile.Language.GetString("*TextImageRelation_ImageBeforeText"));
                                    break;
                                }
                            case Darstellung.TextImageRelation.ImageAfterText:
                                {
                                    cmbTextImageRelationNormal.SelectedIndex = Array.IndexOf(_textImageRelations, GlobalFile.Language.GetString("*TextImageRelation_ImageBehindText"));
                                    break;
                                }
                            case Darstellung.TextImageRelation.Overlay:
                                {
                                    cmbTextImageRelationNormal.SelectedIndex = Array.IndexOf(_textImageRelations, GlobalFile.Language.GetString("*TextImageRelation_Overlay"));
                                    break;
                                }
                            case Darstellung.TextImageRelation.UserDefined:
                                {
                                    cmbTextImageRelationNormal.SelectedIndex = Array.IndexOf(_textImageRelations, GlobalFile.Language.GetString("*TextImageRelation_User"));
                                    break;
                                }
                        }

                        switch (f[0].Gradient)
                        {
                            case Darstellung.FieldGradient.None:
                                {
                                    cmbGradientNormal.SelectedIndex = Array.IndexOf(_gradients, GlobalFile.Language.GetString("*FieldGradient_None"));
                                    break;
                                }
                            case Darstellung.FieldGradient.Horizontal:
                                {
                                    cmbGradientNormal.SelectedIndex = Array.IndexOf(_gradients, GlobalFile.Language.GetString("*FieldGradient_Horizontal"));
                                    break;
                                }
                            case Darstellung.FieldGradient.Vertical:
                                {
                                    cmbGradientNormal.SelectedIndex = Array.IndexOf(_gradients, GlobalFile.Language.GetString("*FieldGradient_Vertical"));
                                    break;
                                }
                        }

                        chkTransparentNormal.Checked = f[0].Transparent;

                        switch (f[0].Angle)
                        {
                            case 0:
                                {
                                    cmbWinkelNormal.SelectedIndex = Array.IndexOf(_angles, GlobalFile.Language.GetString("*Winkel0Grad"));
                                    break;
                                }
                            case 1:
                                {
                                    cmbWinkelNormal.SelectedIndex = Array.IndexOf(_angles, GlobalFile.Language.GetString("*Winkel90Grad"));
                                    break;
                                }
                            case 2:
                                {
                                    cmbWinkelNormal.SelectedIndex = Array.IndexOf(_angles, GlobalFile.Language.GetString("*Winkel180Grad"));
                                    break;
                                }
                            case 3:
                                {
                                    cmbWinkelNormal.SelectedIndex = Array.IndexOf(_angles, GlobalFile.Language.GetString("*Winkel270Grad"));
                                    break;
                                }
                        }

                        switch (f[0].Alignment)
                        {
                            case Darstellung.TextImageAlignment.Left:
                                {
                                    cmbAusrichtungNormal.SelectedIndex = Array.IndexOf(_alignments, GlobalFile.Language.GetString("*LinksBündig"));
                                    break;
                                }
                            case Darstellung.TextImageAlignment.Center:
                                {
                                    cmbAusrichtungNormal.SelectedIndex = Array.IndexOf(_alignments, GlobalFile.Language.GetString("*Mittig"));
                                    break;
                                }
                            case Darstellung.TextImageAlignment.Right:
                                {
                                    cmbAusrichtungNormal.SelectedIndex = Array.IndexOf(_alignments, GlobalFile.Language.GetString("*RechtsBündig"));
                                    break;
                                }
                        }

                        for (int i = 0, loopTo2 = f[0].StateCount - 1; i <= loopTo2; i++)
                            dgvShapeNormal[i, 0].Value = _fieldShapes[(int)f[0][i]];

                        if (f[0].TextLocation.X >= nudTextXNormal.Minimum && f[0].TextLocation.X <= nudTextXNormal.Maximum)
                        {
                            nudTextXNormal.Value = f[0].TextLocation.X;
                        }
                        else if (f[0].TextLocation.X < nudTextXNormal.Minimum)
                        {
                            nudTextXNormal.Value = nudTextXNormal.Minimum;
                        }
                        else if (f[0].TextLocation.X > nudTextXNormal.Maximum)
                        {
                            nudTextXNormal.Value = nudTextXNormal.Maximum;
                        }

                        if (f[0].TextLocation.Y >= nudTextYNormal.Minimum && f[0].TextLocation.Y <= nudTextYNormal.Maximum)
                        {
                            nudTextYNormal.Value = f[0].TextLocation.Y;
                        }
                        else if (f[0].TextLocation.Y < nudTextYNormal.Minimum)
                        {
                            nudTextYNormal.Value = nudTextYNormal.Minimum;
                        }
                        else if (f[0].TextLocation.Y > nudTextYNormal.Maximum)
                        {
                            nudTextYNormal.Value = nudTextYNormal.Maximum;
                        }

                        if (f[0].SymbolLocation.X >= nudSymbolXNormal.Minimum && f[0].SymbolLocation.X <= nudSymbolXNormal.Maximum)
                        {
                            nudSymbolXNormal.Value = f[0].SymbolLocation.X;
                        }
                        else if (f[0].SymbolLocation.X < nudSymbolXNormal.Minimum)
                        {
                            nudSymbolXNormal.Value = nudSymbolXNormal.Minimum;
                        }
                        else if (f[0].SymbolLocation.X > nudSymbolXNormal.Maximum)
                        {
                            nudSymbolXNormal.Value = nudSymbolXNormal.Maximum;
                        }

                        if (f[0].SymbolLocation.Y >= nudSymbolYNormal.Minimum && f[0].SymbolLocation.Y <= nudSymbolYNormal.Maximum)
                        {
                            nudSymbolYNormal.Value = f[0].SymbolLocation.Y;
                        }
                        else if (f[0].SymbolLocation.Y < nudSymbolYNormal.Minimum)
                        {
                            nudSymbolYNormal.Value = nudSymbolYNormal.Minimum;
                        }
                        else if (f[0].SymbolLocation.Y > nudSymbolYNormal.Maximum)
                        {
                            nudSymbolYNormal.Value = nudSymbolYNormal.Maximum;
                        }

                        if (f[0].SymbolLocation.Width >= nudSymbolWNormal.Minimum && f[0].SymbolLocation.Width <= nudSymbolWNormal.Maximum)
                        {
                            nudSymbolWNormal.Value = f[0].SymbolLocation.Width;
                        }
                        else if (f[0].SymbolLocation.Width < nudSymbolWNormal.Minimum)
                        {
                            nudSymbolWNormal.Value = nudSymbolWNormal.Minimum;
                        }
                        else if (f[0].SymbolLocation.Width > nudSymbolWNormal.Maximum)
                        {
                            nudSymbolWNormal.Value = nudSymbolWNormal.Maximum;
                        }

                        if (f[0].SymbolLocation.Height >= nudSymbolHNormal.Minimum && f[0].SymbolLocation.Height <= nudSymbolHNormal.Maximum)
                        {
                            nudSymbolHNormal.Value = f[0].SymbolLocation.Height;
                        }
                        else if (f[0].SymbolLocation.Height < nudSymbolHNormal.Minimum)
                        {
                            nudSymbolHNormal.Value = nudSymbolHNormal.Minimum;
                        }
                        else if (f[0].SymbolLocation.Height > nudSymbolHNormal.Maximum)
                        {
                            nudSymbolHNormal.Value = nudSymbolHNormal.Maximum;
                        }

                        for (int i = 0, loopTo3 = f[0].StateCount - 1; i <= loopTo3; i++)
                        {
                            if (f[0].get_Blink(i))
                            {
                                dgvBlinkNormal[i, 0].Value = _BlinkYesImage;
                            }
                            else
                            {
                                dgvBlinkNormal[i, 0].Value = _BlinkNoImage;
                            }
                        }

                        for (int i = 0, loopTo4 = f[0].StateCount - 1; i <= loopTo4; i++)
                        {
                            dgvTextsFontsNormal[i, 0].Tag = f[0].get_Text(i);
                            if (f[0].get_Text(i) > 0)
                            {
                                for (int j = 0, loopTo5 = GlobalFile.glbProject.LanguageCount - 1; j <= loopTo5; j++)
                                {
                                    var t = new TextKey(f[0].get_Text(i), j + 1);
                                    if (GlobalFile.glbProject.FieldTextList.Contains(t))
                                    {
                                        dgvTextsFontsNormal[i, j].Value = GlobalFile.glbProject.FieldTextList[t];
                                    }
                                    else
                                    {
                                        dgvTextsFontsNormal[i, j].Value = Conversions.ToString(Strings.Chr(187)) + f[0].get_Text(i) + Conversions.ToString(Strings.Chr(171));
                                    }
                                }
                            }
                        }

                        for (int i = 0, loopTo6 = GlobalFile.glbProject.LanguageCount - 1; i <= loopTo6; i++)
                        {
                            dgvTextsFontsNormal[dgvTextsFontsNormal.ColumnCount - 1, i].Tag = new Font(f[0].get_Font(i), f[0].get_Font(i).Style);
                            dgvTextsFontsNormal[dgvTextsFontsNormal.ColumnCount - 1, i].Value = f[0].get_Font(i).Name + ", " + f[0].get_Font(i).Size;
                            var f1 = new Font(f[0].get_Font(i).Name, 10f, f[0].get_Font(i).Style, f[0].get_Font(i).Unit, f[0].get_Font(i).GdiCharSet);
                            for (int j = 0, loopTo7 = f[0].StateCount - 1; j <= loopTo7; j++)
                                dgvTextsFontsNormal[j, i].Style.Font = f1;
                            f1 = null;
                        }

                        // *************************************************************
                        // MouseOver
                        // *************************************************************
                        for (int i = 0, loopTo8 = f[1].StateCount - 1; i <= loopTo8; i++)
                        {
                            dgvColorsMouseOver[i, 0].Style.BackColor = f[1].get_PrimaryBackColor(i);
                            dgvColorsMouseOver[i, 1].Style.BackColor = f[1].get_SecondaryBackColor(i);
                            dgvColorsMouseOver[i, 2].Style.BackColor = f[1].get_ForeColor(i);
                            dgvColorsMouseOver[i, 0].Style.SelectionBackColor = f[1].get_PrimaryBackColor(i);
                            dgvColorsMouseOver[i, 1].Style.SelectionBackColor = f[1].get_SecondaryBackColor(i);
                            dgvColorsMouseOver[i, 2].Style.SelectionBackColor = f[1].get_ForeColor(i);
                        }

                        for (int i = 0, loopTo9 = f[1].StateCount - 1; i <= loopTo9; i++)
                            SetImage(f[1].get_Symbol(i).X, f[1].get_Symbol(i).Y, dgvSymbolsMouseOver[i, 0]);
                        switch (f[1].ImageLayout)
                        {
                            case Darstellung.FieldImageLayout.None:
                                {
                                    cmbImageLayoutMouseOver.SelectedIndex = Array.IndexOf(_imageLayouts, GlobalFile.Language.GetString("*FieldImageLayout_None"));
                                    break;
                                }
                            case Darstellung.FieldImageLayout.Stretch:
                                {
                                    cmbImageLayoutMouseOver.SelectedIndex = Array.IndexOf(_imageLayouts, GlobalFile.Language.GetString("*FieldImageLayout_Stretch"));
                                    break;
                                }
                            case Darstellung.FieldImageLayout.Center:
                                {
                                    cmbImageLayoutMouseOver.SelectedIndex = Array.IndexOf(_imageLayouts, GlobalFile.Language.GetString("*FieldImageLayout_Center"));
                                    break;
                                }
                        }

                        switch (f[1].TextImageRelation)
                        {
                            case Darstellung.TextImageRelation.ImageBeforeText:
                                {
                                    cmbTextImageRelationMouseOver.SelectedIndex = Array.IndexOf(_textImageRelations, GlobalFile.Language.GetString("*TextImageRelation_ImageBeforeText"));
                                    break;
                                }
                            case Darstellung.TextImageRelation.ImageAfterText:
                                {
                                    cmbTextImageRelationMouseOver.SelectedIndex = Array.IndexOf(_textImageRelations, GlobalFile.Language.GetString("*TextImageRelation_ImageBehindText"));
                                    break;
                                }
                            case Darstellung.TextImageRelation.Overlay:
                                {
                                    cmbTextImageRelationMouseOver.SelectedIndex = Array.IndexOf(_textImageRelations, GlobalFile.Language.GetString("*TextImageRelation_Overlay"));
                                    break;
                                }
                            case Darstellung.TextImageRelation.UserDefined:
                                {
                                    cmbTextImageRelationMouseOver.SelectedIndex = Array.IndexOf(_textImageRelations, GlobalFile.Language.GetString("*TextImageRelation_User"));
                                    break;
                                }
                        }

                        switch (f[1].Gradient)
                        {
                            case Darstellung.FieldGradient.None:
                                {
                                    cmbGradientMouseOver.SelectedIndex = Array.IndexOf(_gradients, GlobalFile.Language.GetString("*FieldGradient_None"));
                                    break;
                                }
                            case Darstellung.FieldGradient.Horizontal:
                                {
                                    cmbGradientMouseOver.SelectedIndex = Array.IndexOf(_gradients, GlobalFile.Language.GetString("*FieldGradient_Horizontal"));
                                    break;
                                }
                            case Darstellung.FieldGradient.Vertical:
                                {
                                    cmbGradientMouseOver.SelectedIndex = Array.IndexOf(_gradients, GlobalFile.Language.GetString("*FieldGradient_Vertical"));
                                    break;
                                }
                        }

                        chkTransparentMouseOver.Checked = f[1].Transparent;

                        switch (f[1].Angle)
                        {
                            case 0:
                                {
                                    cmbWinkelMouseOver.SelectedIndex = Array.IndexOf(_angles, GlobalFile.Language.GetString("*Winkel0Grad"));
                                    break;
                                }
                            case 1:
                                {
                                    cmbWinkelMouseOver.SelectedIndex = Array.IndexOf(_angles, GlobalFile.Language.GetString("*Winkel90Grad"));
                                    break;
                                }
                            case 2:
                                {
                                    cmbWinkelMouseOver.SelectedIndex = Array.IndexOf(_angles, GlobalFile.Language.GetString("*Winkel180Grad"));
                                    break;
                                }
                            case 3:
                                {
                                    cmbWinkelMouseOver.SelectedIndex = Array.IndexOf(_angles, GlobalFile.Language.GetString("*Winkel270Grad"));
                                    break;
                                }
                        }

                        switch (f[1].Alignment)
                        {
                            case Darstellung.TextImageAlignment.Left:
                                {
                                    cmbAusrichtungMouseOver.SelectedIndex = Array.IndexOf(_alignments, GlobalFile.Language.GetString("*LinksBündig"));
                                    break;
                                }
                            case Darstellung.TextImageAlignment.Center:
                                {
                                    cmbAusrichtungMouseOver.SelectedIndex = Array.IndexOf(_alignments, GlobalFile.Language.GetString("*Mittig"));
                                    break;
                                }
                            case Darstellung.TextImageAlignment.Right:
                                {
                                    cmbAusrichtungMouseOver.SelectedIndex = Array.IndexOf(_alignments, GlobalFile.Language.GetString("*RechtsBündig"));
                                    break;
                                }
                        }

                        if (f[1].TextLocation.X >= nudTextXMouseOver.Minimum && f[1].TextLocation.X <= nudTextXMouseOver.Maximum)
                        {
                            nudTextXMouseOver.Value = f[1].TextLocation.X;
                        }
                        else if (f[1].TextLocation.X < nudTextXMouseOver.Minimum)
                        {
                            nudTextXMouseOver.Value = nudTextXMouseOver.Minimum;
                        }
                        else if (f[1].TextLocation.X > nudTextXMouseOver.Maximum)
                        {
                            nudTextXMouseOver.Value = nudTextXMouseOver.Maximum;
                        }

                        if (f[1].TextLocation.Y >= nudTextYMouseOver.Minimum && f[1].TextLocation.Y <= nudTextYMouseOver.Maximum)
                        {
                            nudTextYMouseOver.Value = f[1].TextLocation.Y;
                        }
                        else if (f[1].TextLocation.Y < nudTextYMouseOver.Minimum)
                        {
                            nudTextYMouseOver.Value = nudTextYMouseOver.Minimum;
                        }
                        else if (f[1].TextLocation.Y > nudTextYMouseOver.Maximum)
                        {
                            nudTextYMouseOver.Value = nudTextYMouseOver.Maximum;
                        }

                        if (f[1].SymbolLocation.X >= nudSymbolXMouseOver.Minimum && f[1].SymbolLocation.X <= nudSymbolXMouseOver.Maximum)
                        {
                            nudSymbolXMouseOver.Value = f[1].SymbolLocation.X;
                        }
                        else if (f[1].SymbolLocation.X < nudSymbolXMouseOver.Minimum)
                        {
                            nudSymbolXMouseOver.Value = nudSymbolXMouseOver.Minimum;
                        }
                        else if (f[1].SymbolLocation.X > nudSymbolXMouseOver.Maximum)
                        {
                            nudSymbolXMouseOver.Value = nudSymbolXMouseOver.Maximum;
                        }

                        if (f[1].SymbolLocation.Y >= nudSymbolYMouseOver.Minimum && f[1].SymbolLocation.Y <= nudSymbolYMouseOver.Maximum)
                        {
                            nudSymbolYMouseOver.Value = f[1].SymbolLocation.Y;
                        }
                        else if (f[1].SymbolLocation.Y < nudSymbolYMouseOver.Minimum)
                        {
                            nudSymbolYMouseOver.Value = nudSymbolYMouseOver.Minimum;
                        }
                        else if (f[1].SymbolLocation.Y > nudSymbolYMouseOver.Maximum)
                        {
                            nudSymbolYMouseOver.Value = nudSymbolYMouseOver.Maximum;
                        }

                        if (f[1].SymbolLocation.Width >= nudSymbolWMouseOver.Minimum && f[1].SymbolLocation.Width <= nudSymbolWMouseOver.Maximum)
                        {
                            nudSymbolWMouseOver.Value = f[1].SymbolLocation.Width;
                        }
                        else if (f[1].SymbolLocation.Width < nudSymbolWMouseOver.Minimum)
                        {
                            nudSymbolWMouseOver.Value = nudSymbolWMouseOver.Minimum;
                        }
                        else if (f[1].SymbolLocation.Width > nudSymbolWMouseOver.Maximum)
                        {
                            nudSymbolWMouseOver.Value = nudSymbolWMouseOver.Maximum;
                        }

                        if (f[1].SymbolLocation.Height >= nudSymbolHMouseOver.Minimum && f[1].SymbolLocation.Height <= nudSymbolHMouseOver.Maximum)
                        {
                            nudSymbolHMouseOver.Value = f[1].SymbolLocation.Height;
                        }
                        else if (f[1].SymbolLocation.Height < nudSymbolHMouseOver.Minimum)
                        {
                            nudSymbolHMouseOver.Value = nudSymbolHMouseOver.Minimum;
                        }
                        else if (f[1].SymbolLocation.Height > nudSymbolHMouseOver.Maximum)
                        {
                            nudSymbolHMouseOver.Value = nudSymbolHMouseOver.Maximum;
                        }

                        for (int i = 0, loopTo10 = f[1].StateCount - 1; i <= loopTo10; i++)
                        {
                            if (f[1].get_Blink(i))
                            {
                                dgvBlinkMouseOver[i, 0].Value = _BlinkYesImage;
                            }
                            else
                            {
                                dgvBlinkMouseOver[i, 0].Value = _BlinkNoImage;
                            }
                        }

                        for (int i = 0, loopTo11 = f[1].StateCount - 1; i <= loopTo11; i++)
                        {
                            dgvTextsFontsMouseOver[i, 0].Tag = f[1].get_Text(i);
                            if (f[1].get_Text(i) > 0)
                            {
                                for (int j = 0, loopTo12 = GlobalFile.glbProject.LanguageCount - 1; j <= loopTo12; j++)
                                {
                                    var t = new TextKey(f[1].get_Text(i), j + 1);
                                    if (GlobalFile.glbProject.FieldTextList.Contains(t))
                                    {
                                        dgvTextsFontsMouseOver[i, j].Value = GlobalFile.glbProject.FieldTextList[t];
                                    }
                                    else
                                    {
                                        dgvTextsFontsMouseOver[i, j].Value = Conversions.ToString(Strings.Chr(187)) + f[1].get_Text(i) + Conversions.ToString(Strings.Chr(171));
                                    }
                                }
                            }
                        }

                        for (int i = 0, loopTo13 = GlobalFile.glbProject.LanguageCount - 1; i <= loopTo13; i++)
                        {
                            dgvTextsFontsMouseOver[dgvTextsFontsMouseOver.ColumnCount - 1, i].Tag = new Font(f[1].get_Font(i), f[1].get_Font(i).Style);
                            dgvTextsFontsMouseOver[dgvTextsFontsMouseOver.ColumnCount - 1, i].Value = f[1].get_Font(i).Name + ", " + f[1].get_Font(i).Size;
                            var f1 = new Font(f[1].get_Font(i).Name, 10f, f[1].get_Font(i).Style, f[1].get_Font(i).Unit, f[1].get_Font(i).GdiCharSet);
                            for (int j = 0, loopTo14 = f[1].StateCount - 1; j <= loopTo14; j++)
                                dgvTextsFontsMouseOver[j, i].Style.Font = f1;
                            f1 = null;
                        }

                        // *************************************************************
                        // MouseDown
                        // *************************************************************
                        for (int i = 0, loopTo15 = f[2].StateCount - 1; i <= loopTo15; i++)
                        {
                            dgvColorsMouseDown[i, 0].Style.BackColor = f[2].get_PrimaryBackColor(i);
                            dgvColorsMouseDown[i, 1].Style.BackColor = f[2].get_SecondaryBackColor(i);
                            dgvColorsMouseDown[i, 2].Style.BackColor = f[2].get_ForeColor(i);
                            dgvColorsMouseDown[i, 0].Style.SelectionBackColor = f[2].get_PrimaryBackColor(i);
                            dgvColorsMouseDown[i, 1].Style.SelectionBackColor = f[2].get_SecondaryBackColor(i);
                            dgvColorsMouseDown[i, 2].Style.SelectionBackColor = f[2].get_ForeColor(i);
                        }

                        for (int i = 0, loopTo16 = f[2].StateCount - 1; i <= loopTo16; i++)
                            SetImage(f[2].get_Symbol(i).X, f[2].get_Symbol(i).Y, dgvSymbolsMouseDown[i, 0]);
                        switch (f[2].ImageLayout)
                        {
                            case Darstellung.FieldImageLayout.None:
                                {
                                    cmbImageLayoutMouseDown.SelectedIndex = Array.IndexOf(_imageLayouts, GlobalFile.Language.GetString("*FieldImageLayout_None"));
                                    break;
                                }
                            case Darstellung.FieldImageLayout.Stretch:
                                {
                                    cmbImageLayoutMouseDown.SelectedIndex = Array.IndexOf(_imageLayouts, GlobalFile.Language.GetString("*FieldImageLayout_Stretch"));
                                    break;
                                }
                            case Darstellung.FieldImageLayout.Center:
                                {
                                    cmbImageLayoutMouseDown.SelectedIndex = Array.IndexOf(_imageLayouts, GlobalFile.Language.GetString("*FieldImageLayout_Center"));
                                    break;
                                }
                        }

                        switch (f[2].TextImageRelation)
                        {
                            case Darstellung.TextImageRelation.ImageBeforeText:
                                {
                                    cmbTextImageRelationMouseDown.SelectedIndex = Array.IndexOf(_textImageRelations, GlobalFile.Language.GetString("*TextImageRelation_ImageBeforeText"));
                                    break;
                                }
                            case Darstellung.TextImageRelation.ImageAfterText:
                                {
                                    cmbTextImageRelationMouseDown.SelectedIndex = Array.IndexOf(_textImageRelations, GlobalFile.Language.GetString("*TextImageRelation_ImageBehindText"));
                                    break;
                                }
                            case Darstellung.TextImageRelation.Overlay:
                                {
                                    cmbTextImageRelationMouseDown.SelectedIndex = Array.IndexOf(_textImageRelations, GlobalFile.Language.GetString("*TextImageRelation_Overlay"));
                                    break;
                                }
                            case Darstellung.TextImageRelation.UserDefined:
                                {
                                    cmbTextImageRelationMouseDown.SelectedIndex = Array.IndexOf(_textImageRelations, GlobalFile.Language.GetString("*TextImageRelation_User"));
                                    break;
                                }
                        }

                        switch (f[2].Gradient)
                        {
                            case Darstellung.FieldGradient.None:
                                {
                                    cmbGradientMouseDown.SelectedIndex = Array.IndexOf(_gradients, GlobalFile.Language.GetString("*FieldGradient_None"));
                                    break;
                                }
                            case Darstellung.FieldGradient.Horizontal:
                                {
                                    cmbGradientMouseDown.SelectedIndex = Array.IndexOf(_gradients, GlobalFile.Language.GetString("*FieldGradient_Horizontal"));
                                    break;
                                }
                            case Darstellung.FieldGradient.Vertical:
                                {
                                    cmbGradientMouseDown.SelectedIndex = Array.IndexOf(_gradients, GlobalFile.Language.GetString("*FieldGradient_Vertical"));
                                    break;
                                }
                        }

                        chkTransparentMouseDown.Checked = f[2].Transparent;

                        switch (f[2].Angle)
                        {
                            case 0:
                                {
                                    cmbWinkelMouseDown.SelectedIndex = Array.IndexOf(_angles, GlobalFile.Language.GetString("*Winkel0Grad"));
                                    break;
                                }
                            case 1:
                                {
                                    cmbWinkelMouseDown.SelectedIndex = Array.IndexOf(_angles, GlobalFile.Language.GetString("*Winkel90Grad"));
                                    break;
                                }
                            case 2:
                                {
                                    cmbWinkelMouseDown.SelectedIndex = Array.IndexOf(_angles, GlobalFile.Language.GetString("*Winkel180Grad"));
                                    break;
                                }
                            case 3:
                                {
                                    cmbWinkelMouseDown.SelectedIndex = Array.IndexOf(_angles, GlobalFile.Language.GetString("*Winkel270Grad"));
                                    break;
                                }
                        }

                        switch (f[2].Alignment)
                        {
                            case Darstellung.TextImageAlignment.Left:
                                {
                                    cmbAusrichtungMouseDown.SelectedIndex = Array.IndexOf(_alignments, GlobalFile.Language.GetString("*LinksBündig"));
                                    break;
                                }
                            case Darstellung.TextImageAlignment.Center:
                                {
                                    cmbAusrichtungMouseDown.SelectedIndex = Array.IndexOf(_alignments, GlobalFile.Language.GetString("*Mittig"));
                                    break;
                                }
                            case Darstellung.TextImageAlignment.Right:
                                {
                                    cmbAusrichtungMouseDown.SelectedIndex = Array.IndexOf(_alignments, GlobalFile.Language.GetString("*RechtsBündig"));
                                    break;
                                }
                        }

                        if (f[2].TextLocation.X >= nudTextXMouseDown.Minimum && f[2].TextLocation.X <= nudTextXMouseDown.Maximum)
                        {
                            nudTextXMouseDown.Value = f[2].TextLocation.X;
                        }
                        else if (f[2].TextLocation.X < nudTextXMouseDown.Minimum)
                        {
                            nudTextXMouseDown.Value = nudTextXMouseDown.Minimum;
                        }
                        else if (f[2].TextLocation.X > nudTextXMouseDown.Maximum)
                        {
                            nudTextXMouseDown.Value = nudTextXMouseDown.Maximum;
                        }

                        if (f[2].TextLocation.Y >= nudTextYMouseDown.Minimum && f[2].TextLocation.Y <= nudTextYMouseDown.Maximum)
                        {
                            nudTextYMouseDown.Value = f[2].TextLocation.Y;
                        }
                        else if (f[2].TextLocation.Y < nudTextYMouseDown.Minimum)
                        {
                            nudTextYMouseDown.Value = nudTextYMouseDown.Minimum;
                        }
                        else if (f[2].TextLocation.Y > nudTextYMouseDown.Maximum)
                        {
                            nudTextYMouseDown.Value = nudTextYMouseDown.Maximum;
                        }

                        if (f[2].SymbolLocation.X >= nudSymbolXMouseDown.Minimum && f[2].SymbolLocation.X <= nudSymbolXMouseDown.Maximum)
                        {
                            nudSymbolXMouseDown.Value = f[2].SymbolLocation.X;
                        }
                        else if (f[2].SymbolLocation.X < nudSymbolXMouseDown.Minimum)
                        {
                            nudSymbolXMouseDown.Value = nudSymbolXMouseDown.Minimum;
                        }
                        else if (f[2].SymbolLocation.X > nudSymbolXMouseDown.Maximum)
                        {
                            nudSymbolXMouseDown.Value = nudSymbolXMouseDown.Maximum;
                        }

                        if (f[2].SymbolLocation.Y >= nudSymbolYMouseDown.Minimum && f[2].SymbolLocation.Y <= nudSymbolYMouseDown.Maximum)
                        {
                            nudSymbolYMouseDown.Value = f[2].SymbolLocation.Y;
                        }
                        else if (f[2].SymbolLocation.Y < nudSymbolYMouseDown.Minimum)
                        {
                            nudSymbolYMouseDown.Value = nudSymbolYMouseDown.Minimum;
                        }
                        else if (f[2].SymbolLocation.Y > nudSymbolYMouseDown.Maximum)
                        {
                            nudSymbolYMouseDown.Value = nudSymbolYMouseDown.Maximum;
                        }

                        if (f[2].SymbolLocation.Width >= nudSymbolWMouseDown.Minimum && f[2].SymbolLocation.Width <= nudSymbolWMouseDown.Maximum)
                        {
                            nudSymbolWMouseDown.Value = f[2].SymbolLocation.Width;
                        }
                        else if (f[2].SymbolLocation.Width < nudSymbolWMouseDown.Minimum)
                        {
                            nudSymbolWMouseDown.Value = nudSymbolWMouseDown.Minimum;
                        }
                        else if (f[2].SymbolLocation.Width > nudSymbolWMouseDown.Maximum)
                        {
                            nudSymbolWMouseDown.Value = nudSymbolWMouseDown.Maximum;
                        }

                        if (f[2].SymbolLocation.Height >= nudSymbolHMouseDown.Minimum && f[2].SymbolLocation.Height <= nudSymbolHMouseDown.Maximum)
                        {
                            nudSymbolHMouseDown.Value = f[2].SymbolLocation.Height;
                        }
                        else if (f[2].SymbolLocation.Height < nudSymbolHMouseDown.Minimum)
                        {
                            nudSymbolHMouseDown.Value = nudSymbolHMouseDown.Minimum;
                        }
                        else if (f[2].SymbolLocation.Height > nudSymbolHMouseDown.Maximum)
                        {
                            nudSymbolHMouseDown.Value = nudSymbolHMouseDown.Maximum;
                        }

                        for (int i = 0, loopTo17 = f[2].StateCount - 1; i <= loopTo17; i++)
                        {
                            if (f[2].get_Blink(i))
                            {
                                dgvBlinkMouseDown[i, 0].Value = _BlinkYesImage;
                            }
                            else
                            {
                                dgvBlinkMouseDown[i, 0].Value = _BlinkNoImage;
                            }
                        }

                        for (int i = 0, loopTo18 = f[2].StateCount - 1; i <= loopTo18; i++)
                        {
                            dgvTextsFontsMouseDown[i, 0].Tag = f[2].get_Text(i);
                            if (f[2].get_Text(i) > 0)
                            {
                                for (int j = 0, loopTo19 = GlobalFile.glbProject.LanguageCount - 1; j <= loopTo19; j++)
                                {
                                    var t = new TextKey(f[2].get_Text(i), j + 1);
                                    if (GlobalFile.glbProject.FieldTextList.Contains(t))
                                    {
                                        dgvTextsFontsMouseDown[i, j].Value = GlobalFile.glbProject.FieldTextList[t];
                                    }
                                    else
                                    {
                                        dgvTextsFontsMouseDown[i, j].Value = Conversions.ToString(Strings.Chr(187)) + f[2].get_Text(i) + Conversions.ToString(Strings.Chr(171));
                                    }
                                }
                            }
                        }

                        for (int i = 0, loopTo20 = GlobalFile.glbProject.LanguageCount - 1; i <= loopTo20; i++)
                        {
                            dgvTextsFontsMouseDown[dgvTextsFontsMouseDown.ColumnCount - 1, i].Tag = new Font(f[2].get_Font(i), f[2].get_Font(i).Style);
                            dgvTextsFontsMouseDown[dgvTextsFontsMouseDown.ColumnCount - 1, i].Value = f[2].get_Font(i).Name + ", " + f[2].get_Font(i).Size;
                            var f1 = new Font(f[2].get_Font(i).Name, 10f, f[2].get_Font(i).Style, f[2].get_Font(i).Unit, f[2].get_Font(i).GdiCharSet);
                            for (int j = 0, loopTo21 = f[2].StateCount - 1; j <= loopTo21; j++)
                                dgvTextsFontsMouseDown[j, i].Style.Font = f1;
                            f1 = null;
                        }
                    }
                }
            }
        }
    }
}
