/*
 * Renders the project report one page per call of the PrintDocument's PrintPage event. Sixteen
 * chapters, numbered 0 to 15 and each switched on by a checkbox, are tried in order inside one
 * while loop. A chapter either finishes (done), is skipped, or sets HasMorePages and returns
 * early, so the same chapter resumes on the next call. The position inside a chapter survives
 * between calls only in form fields (DruckSchritt, DruckSchritt_SUB, StartFeld, the text offsets,
 * the Anzahl counters, fbPageIndex), and each chapter resets its own cursors when it finishes.
 * After the loop, a look-ahead pass asks for one more page if any later selected chapter is still
 * to come.
 */
#pragma warning disable IDE0006
#pragma warning disable CS0162

using System;
using System.IO;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Drawing.Printing;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using ValvoTra.CustomPropertyGrid;

namespace ValvoTra
{

    public partial class frmPrint : Form
    {
        /// <summary>
        /// Position in GlobalFile.GLB_FB_LIST of the function block that step 15 prints on its next
        /// call. It moves forward by one per page and is set back to 0 after the last block, so the
        /// next print job starts with the first block.
        /// </summary>
        private int fbPageIndex;

        /// <summary>
        /// Called by the PrintDocument once per page. Progress lives in form fields (DruckSchritt =
        /// current chapter, DruckSchritt_SUB and the per-chapter counters = position inside it), so
        /// each call resumes where the last one stopped. The local counters below restart at zero
        /// on every page.
        /// </summary>
        private void Document_PrintPage(object sender, PrintPageEventArgs e)
        {
            // Per-page counters. Being locals, they restart at zero on every call, which is what
            // lets each chapter count "rows on this page" against its per-page maximum while the
            // form fields carry the overall position.
            int fieldsOnPage = 0;
            int fieldTextsOnPage = 0;
            // Default structs used in place of null entries in VDFList, NameList and GLB_FB_LIST,
            // so that a null entry prints as a zeroed row instead of ending the loop with a cast
            // error.
            PV_Struct emptyPV = default(PV_Struct);
            bool vdfHeaderPrinted = false;
            int vdfOnPage = 0;
            int notificationsOnPage = 0;
            int infoTextsOnPage = 0;
            int htmlRow = 0;
            NamelistvdfStruct emptyName = default(NamelistvdfStruct);
            int namesOnPage = 0;
            int scriptRow = 0;
            structFB emptyFB = default(structFB);
            // One try block covers the whole page, including the look-ahead loop, so any error not
            // caught by a chapter ends this call with a message box.
            try
            {
                // Counted on every call, including pages that end up holding only the tail of a
                // chapter. It feeds the "n/total" footer, so MaximalSeiten must be worked out with
                // the same page breaks as here.
                CurrentPage += 1;
                // Defaults to the last page. Every branch that has more to print sets it back to
                // true just before returning.
                e.HasMorePages = false;

                // All fonts use GraphicsUnit.Pixel, so sizes do not depend on the printer's DPI
                // setting. TextFont (16) is used only for its Height in the variable-table header.
                Font TextFont = new Font(FontFamily.GenericSansSerif, 16f, FontStyle.Regular, GraphicsUnit.Pixel);
                // Font roles by size: ts (14) for chapter titles and list rows, tm (12) for body
                // values and the line pitch, tl (10) for labels, header and footer, th (8) for the
                // variable table and tf (7) only for its mode column.
                Font ts = new Font(FontFamily.GenericSansSerif, 14f, FontStyle.Regular, GraphicsUnit.Pixel);
                Font tm = new Font(FontFamily.GenericSansSerif, 12f, FontStyle.Regular, GraphicsUnit.Pixel);
                Font tl = new Font(FontFamily.GenericSansSerif, 10f, FontStyle.Regular, GraphicsUnit.Pixel);
                Font th = new Font(FontFamily.GenericSansSerif, 8f, FontStyle.Regular, GraphicsUnit.Pixel);
                Font tf = new Font(FontFamily.GenericSansSerif, 7f, FontStyle.Regular, GraphicsUnit.Pixel);
                float h = 0f;
                float v = 0f;

                // MarginBounds is in hundredths of an inch. For example an A4 sheet (827 wide)
                // with 100-unit margins gives left_margin 100, right 727 and w 627. Every x offset
                // in the chapters below is added to left_margin.
                float left_margin = e.MarginBounds.Left;
                float top_margin = e.MarginBounds.Top;
                float right = e.MarginBounds.Right;
                float bottom = e.MarginBounds.Bottom;
                float w = e.MarginBounds.Width;
                float pageHeight = e.MarginBounds.Height;
                // h is the number of tm lines that fit between the margins. For example a height
                // of 969 and a line height of 13.8 give about 70.2.
                h = e.MarginBounds.Height / tm.GetHeight(e.Graphics);

                var blackBrush = Brushes.Black;

                // Dotted 1 px pen for all horizontal rules: the header and footer lines, table
                // separators and the rule above the permission list.
                Pen DashedPen = new Pen(Color.Black);
                DashedPen.DashStyle = DashStyle.Dot;
                DashedPen.Width = 1f;

                // Created at 2 px, but step 6 narrows it to 1 px before its first separator. Pens
                // are created on every page, so each page starts again at 2 px.
                Pen SolidPen = new Pen(Color.Black);
                SolidPen.Width = 2f;

                // Page header, repeated on every page: project name on the left, a fixed tag on
                // the right, and a dotted rule 13 px below the top margin.
                e.Graphics.DrawString(GlobalFile.Language.GetString("*Project_Generell") + "  " + GlobalFile.glbProject.Projectname, tl, Brushes.Black, left_margin, top_margin, new StringFormat());

                // The 11 px strip height matches the 10 px header font, so the right-aligned text
                // sits on the same baseline as the project name.
                ModPrintHelper.rightText(e.Graphics, "CALLARO", tl, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)top_margin), (int)Math.Round((double)w), 11));

                e.Graphics.DrawLine(DashedPen, left_margin, top_margin + 13f, right, top_margin + 13f);

                // Read on every call, so the footer shows the date at the moment each page is
                // rendered, in the current culture's short date format.
                DateTime datum = DateTime.Now;
                string dat = datum.ToShortDateString();
                // The footer date sits 10 px above the bottom margin. The dotted rule at bottom -
                // 13 separates it from the body, so body content must stay above that line.
                e.Graphics.DrawString(dat, tl, Brushes.Black, left_margin, bottom - 10f, new StringFormat());
                // The page number is optional. The total comes from MaximalSeiten, which is filled
                // outside this method.
                if (chkSeitenNummerierung.Checked)
                {
                    // The rectangle has the full printable width and ends at the bottom margin, so
                    // rightText places "3/12"-style text at the lower right corner, level with the
                    // date on the left.
                    ModPrintHelper.rightText(e.Graphics, CurrentPage.ToString() + "/" + MaximalSeiten.ToString(), tl, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)(bottom - 11f)), (int)Math.Round((double)w), 11));
                }

                e.Graphics.DrawLine(DashedPen, left_margin, bottom - 13f, right, bottom - 13f);

                // A single space used as a separator in string concatenation throughout the
                // chapters.
                string skip = " ";
                // Base line pitch for the whole report: the 12 px font height, rounded. For
                // example a height of 13.8 gives 14. Most layouts place rows at top_margin + n *
                // ZeileAbstand * 1.2, so n = 2 lands 2.4 lines down.
                int ZeileAbstand = (int)Math.Round((double)tm.GetHeight(e.Graphics));

                bool done = false;
                // Runs chapters one after another on the same page until one of them marks the
                // page full (done) or returns early to ask for another page. An unchecked chapter
                // leaves done false, so the next chapter is tried on the same sheet without
                // wasting paper.
                while (!done)
                {
                    // The step numbers must match the case numbers of the look-ahead switch at the
                    // end of this method and the chapter order in the contents list (ischleife -
                    // 1).
                    switch (DruckSchritt)
                    {
                        // Step 0: the table of contents. It reads StartseiteKapitel, so those
                        // start pages must be known before the first page is rendered.
                        case 0:
                            {
                                // Without the contents checkbox this case draws nothing and leaves
                                // done false, so step 1 begins on the first sheet.
                                if (chkInhaltsverzeichnis.Checked)
                                {
                                    // Title row of the contents page. With ZeileAbstand = 14 it
                                    // sits 33.6 px below the top margin.
                                    v = (float)((double)top_margin + (double)(2 * ZeileAbstand) * 1.2d);
                                    // Centred across the full printable width in the title font.
                                    // The box height is ts.Height, so a taller rectangle is not
                                    // needed.
                                    ModPrintHelper.centerText(e.Graphics, GlobalFile.Language.GetString("*frmPrint_chkInhaltsverzeichnis"), ts, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ts.Height));
                                    // ischleife runs from 1 to MaxDruckSchritte and is shifted
                                    // down by one for the switch. StartseiteKapitel is indexed by
                                    // ischleife itself, so entry n holds the start page of print
                                    // step n.
                                    int ischleife = 1;
                                    // A do-while runs its body at least once, so entry 1 is always
                                    // evaluated even if MaxDruckSchritte were below 1.
                                    do
                                    {
                                        // Each entry adds 1.4 lines only when its chapter is
                                        // selected, so unselected chapters leave no gaps in the
                                        // list.
                                        switch (ischleife - 1)
                                        {
                                            // ischleife 1 maps here, which is print step 1
                                            // (project settings). Two rows are added: one for the
                                            // settings and one for the permissions page that
                                            // follows them.
                                            case 0:
                                                {
                                                    if (chkEigenschaften.Checked)
                                                    {
                                                        v = (float)((double)v + 1.4d * (double)ZeileAbstand);
                                                        ModPrintHelper.leftText(e.Graphics, GlobalFile.Language.GetString("*frmPrint_chkEigenschaften"), tm, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand));
                                                        // Title and page number share one rectangle:
                                                        // leftText places the title at the left edge and
                                                        // rightText the page number at the right edge of the
                                                        // same row.
                                                        ModPrintHelper.rightText(e.Graphics, StartseiteKapitel[ischleife].ToString(), tm, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand));
                                                        v = (float)((double)v + 1.4d * (double)ZeileAbstand);
                                                        ModPrintHelper.leftText(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_PasswortBerechtigungen"), tm, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand));
                                                        // The permissions part of the project settings
                                                        // always starts one page after the settings, because
                                                        // step 1 always prints exactly two pages.
                                                        ModPrintHelper.rightText(e.Graphics, (StartseiteKapitel[ischleife] + 1).ToString(), tm, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand));
                                                    }
                                                    break;
                                                }

                                            // Entries for steps 2 to 15 follow one pattern: a
                                            // 1.4-line advance, the chapter name on the left and
                                            // StartseiteKapitel[ischleife] on the right.
                                            case 1:
                                                {
                                                    if (chkBildverzeichnis.Checked)
                                                    {
                                                        v = (float)((double)v + 1.4d * (double)ZeileAbstand);
                                                        ModPrintHelper.leftText(e.Graphics, GlobalFile.Language.GetString("*frmPrint_chkBildverzeichnis"), tm, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand));
                                                        ModPrintHelper.rightText(e.Graphics, StartseiteKapitel[ischleife].ToString(), tm, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand));
                                                    }
                                                    break;
                                                }

                                            case 2:
                                                {
                                                    if (chkBild.Checked)
                                                    {
                                                        v = (float)((double)v + 1.4d * (double)ZeileAbstand);
                                                        ModPrintHelper.leftText(e.Graphics, GlobalFile.Language.GetString("*frmPrint_chkBild"), tm, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand));
                                                        ModPrintHelper.rightText(e.Graphics, StartseiteKapitel[ischleife].ToString(), tm, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand));
                                                    }
                                                    break;
                                                }

                                            case 3:
                                                {
                                                    if (chkFeldEigenschaften.Checked)
                                                    {
                                                        v = (float)((double)v + 1.4d * (double)ZeileAbstand);
                                                        ModPrintHelper.leftText(e.Graphics, GlobalFile.Language.GetString("*frmPrint_chkFeldEigenschaften"), tm, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand));
                                                        ModPrintHelper.rightText(e.Graphics, StartseiteKapitel[ischleife].ToString(), tm, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand));
                                                    }
                                                    break;
                                                }

                                            case 4:
                                                {
                                                    if (chkFeldTexte.Checked)
                                                    {
                                                        v = (float)((double)v + 1.4d * (double)ZeileAbstand);
                                                        ModPrintHelper.leftText(e.Graphics, GlobalFile.Language.GetString("*frmPrint_chkFeldTexte"), tm, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand));
                                                        ModPrintHelper.rightText(e.Graphics, StartseiteKapitel[ischleife].ToString(), tm, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand));
                                                    }
                                                    break;
                                                }

                                            case 5:
                                                {
                                                    if (chkKanäle.Checked)
                                                    {
                                                        v = (float)((double)v + 1.4d * (double)ZeileAbstand);
                                                        ModPrintHelper.leftText(e.Graphics, GlobalFile.Language.GetString("*frmPrint_chkKanäle"), tm, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand));
                                                        ModPrintHelper.rightText(e.Graphics, StartseiteKapitel[ischleife].ToString(), tm, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand));
                                                    }
                                                    break;
                                                }

                                            case 6:
                                                {
                                                    if (chkVDF.Checked)
                                                    {
                                                        v = (float)((double)v + 1.4d * (double)ZeileAbstand);
                                                        ModPrintHelper.leftText(e.Graphics, GlobalFile.Language.GetString("*frmPrint_chkVDF"), tm, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand));
                                                        ModPrintHelper.rightText(e.Graphics, StartseiteKapitel[ischleife].ToString(), tm, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand));
                                                    }
                                                    break;
                                                }

                                            case 7:
                                                {
                                                    if (chkRezeptur.Checked)
                                                    {
                                                        v = (float)((double)v + 1.4d * (double)ZeileAbstand);
                                                        ModPrintHelper.leftText(e.Graphics, GlobalFile.Language.GetString("*frmPrint_chkRezeptur"), tm, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand));
                                                        ModPrintHelper.rightText(e.Graphics, StartseiteKapitel[ischleife].ToString(), tm, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand));
                                                    }
                                                    break;
                                                }

                                            case 8:
                                                {
                                                    if (chkProtokollierung.Checked)
                                                    {
                                                        v = (float)((double)v + 1.4d * (double)ZeileAbstand);
                                                        ModPrintHelper.leftText(e.Graphics, GlobalFile.Language.GetString("*frmPrint_chkProtokollierung"), tm, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand));
                                                        ModPrintHelper.rightText(e.Graphics, StartseiteKapitel[ischleife].ToString(), tm, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand));
                                                    }
                                                    break;
                                                }

                                            case 9:
                                                {
                                                    if (chkMeldungen.Checked)
                                                    {
                                                        v = (float)((double)v + 1.4d * (double)ZeileAbstand);
                                                        ModPrintHelper.leftText(e.Graphics, GlobalFile.Language.GetString("*frmPrint_chkMeldungen"), tm, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand));
                                                        ModPrintHelper.rightText(e.Graphics, StartseiteKapitel[ischleife].ToString(), tm, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand));
                                                    }
                                                    break;
                                                }

                                            case 10:
                                                {
                                                    if (chkInfotexte.Checked)
                                                    {
                                                        v = (float)((double)v + 1.4d * (double)ZeileAbstand);
                                                        ModPrintHelper.leftText(e.Graphics, GlobalFile.Language.GetString("*frmPrint_chkInfotexte"), tm, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand));
                                                        ModPrintHelper.rightText(e.Graphics, StartseiteKapitel[ischleife].ToString(), tm, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand));
                                                    }
                                                    break;
                                                }

                                            case 11:
                                                {
                                                    if (chkHTML.Checked)
                                                    {
                                                        v = (float)((double)v + 1.4d * (double)ZeileAbstand);
                                                        ModPrintHelper.leftText(e.Graphics, GlobalFile.Language.GetString("*frmPrint_chkHTML"), tm, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand));
                                                        ModPrintHelper.rightText(e.Graphics, StartseiteKapitel[ischleife].ToString(), tm, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand));
                                                    }
                                                    break;
                                                }

                                            case 12:
                                                {
                                                    if (chkNamelist.Checked)
                                                    {
                                                        v = (float)((double)v + 1.4d * (double)ZeileAbstand);
                                                        ModPrintHelper.leftText(e.Graphics, GlobalFile.Language.GetString("*frmPrint_chkNamelist"), tm, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand));
                                                        ModPrintHelper.rightText(e.Graphics, StartseiteKapitel[ischleife].ToString(), tm, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand));
                                                    }
                                                    break;
                                                }

                                            case 13:
                                                {
                                                    if (chkScript.Checked)
                                                    {
                                                        v = (float)((double)v + 1.4d * (double)ZeileAbstand);
                                                        ModPrintHelper.leftText(e.Graphics, GlobalFile.Language.GetString("*frmPrint_chkScript"), tm, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand));
                                                        ModPrintHelper.rightText(e.Graphics, StartseiteKapitel[ischleife].ToString(), tm, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand));
                                                    }
                                                    break;
                                                }

                                            // Step 15 (function blocks) takes its title from the
                                            // "*FB" language key instead of a frmPrint_ key,
                                            // unlike the other entries.
                                            case 14:
                                                {
                                                    if (chkFB.Checked)
                                                    {
                                                        v = (float)((double)v + 1.4d * (double)ZeileAbstand);
                                                        ModPrintHelper.leftText(e.Graphics, GlobalFile.Language.GetString("*FB"), tm, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand));
                                                        ModPrintHelper.rightText(e.Graphics, StartseiteKapitel[ischleife].ToString(), tm, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand));
                                                    }
                                                    break;
                                                }
                                        }
                                        // Moves on to the next chapter entry. The loop ends after
                                        // ischleife equals MaxDruckSchritte.
                                        ischleife += 1;
                                    }
                                    while (ischleife <= MaxDruckSchritte);
                                    // The contents always get a page of their own. done is set
                                    // only when the contents are selected; otherwise the project
                                    // settings follow straight on this sheet.
                                    done = true;
                                }
                                break;
                            }

                        // Step 1: project settings. When it is selected it always costs two pages,
                        // which the contents page relies on when it prints the second entry one
                        // page after the first.
                        case 1:
                            {
                                // Project settings span two pages. Sub-step 0 prints the settings,
                                // sub-step 1 prints the password and permission table.
                                // DruckSchritt stays at 1 across the page break because the early
                                // return skips the increment at the bottom.
                                if (chkEigenschaften.Checked)
                                {
                                    // Selects which of the two settings pages to draw. The value
                                    // left by a finished chapter must be 0 here, or the first page
                                    // would be skipped.
                                    switch (DruckSchritt_SUB)
                                    {
                                        case 0:
                                            {
                                                // Fixed pixel bands below the top margin, one per
                                                // settings group. The languages band starts 750 px
                                                // down, so these offsets assume a tall enough
                                                // printable area. Rows inside a band alternate in
                                                // steps of 1.5 lines (1, 2.5, 4, 5.5 ...).
                                                int infoTop = (int)Math.Round((double)(top_margin + 20f));
                                                int settingsTop = (int)Math.Round((double)(top_margin + 140f));
                                                int optionsTop = (int)Math.Round((double)(top_margin + 240f));
                                                int timeTop = (int)Math.Round((double)(top_margin + 540f));
                                                int logTop = (int)Math.Round((double)(top_margin + 580f));
                                                int statusTop = (int)Math.Round((double)(top_margin + 630f));
                                                int controlTop = (int)Math.Round((double)(top_margin + 670f));
                                                int languageTop = (int)Math.Round((double)(top_margin + 750f));

                                                // With ZeileAbstand 14 the first info row sits 34 px
                                                // below the top margin (20 + 14), the second 55 px,
                                                // the third 76 px and the fourth 97 px.
                                                v = infoTop + 1 * ZeileAbstand;
                                                // Draw4 takes a label in one font and a value in
                                                // another; labels here use the 10 px font and values
                                                // the 12 px font. TrimEnd drops trailing spaces of
                                                // the stored strings.
                                                ModPrintHelper.Draw4(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_Projekt_Info_Bezeichnung") + ":", tl, GlobalFile.glbProject.Info_Bezeichnung.TrimEnd(), tm, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand);
                                                v = (float)((double)infoTop + 2.5d * (double)ZeileAbstand);
                                                ModPrintHelper.Draw4(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_Projekt_Info_Firma") + ":", tl, GlobalFile.glbProject.Info_Firma.TrimEnd(), tm, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand);

                                                v = infoTop + 4 * ZeileAbstand;
                                                ModPrintHelper.Draw4(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_Projekt_Info_Sitz") + ":", tl, GlobalFile.glbProject.Info_Sitz.TrimEnd(), tm, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand);
                                                v = (float)((double)infoTop + 5.5d * (double)ZeileAbstand);
                                                ModPrintHelper.Draw4(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_Projekt_Info_Name") + ":", tl, GlobalFile.glbProject.Info_Name.TrimEnd(), tm, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand);

                                                // Row for the runtime edition, 7 lines below
                                                // infoTop, which is 118 px with ZeileAbstand 14,
                                                // still above settingsTop at 140.
                                                v = infoTop + 7 * ZeileAbstand;

                                                // Only the listed version values print a line. Any
                                                // other value leaves this row empty.
                                                switch ((int)GlobalFile.glbProject.CALROZOVersion)
                                                {
                                                    case (int)eCALROZOVersion.DotNetPro:
                                                        {
                                                            ModPrintHelper.Draw4(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_TabCALROZO") + ":", tl, GlobalFile.Language.GetString("*CALROZO_DotNetCompactPlus"), tm, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand);
                                                            break;
                                                        }

                                                    case (int)eCALROZOVersion.DotNet:
                                                        {
                                                            ModPrintHelper.Draw4(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_TabCALROZO") + ":", tl, GlobalFile.Language.GetString("*CALROZO_DotNetPro"), tm, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand);
                                                            break;
                                                        }

                                                    case (int)eCALROZOVersion.DotNetCompactPlus:
                                                        {
                                                            ModPrintHelper.Draw4(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_TabCALROZO") + ":", tl, GlobalFile.Language.GetString("*CALROZO_DotNetLight"), tm, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand);
                                                            break;
                                                        }

                                                    case (int)eCALROZOVersion.DotNetServer:
                                                        {
                                                            ModPrintHelper.Draw4(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_TabCALROZO") + ":", tl, GlobalFile.Language.GetString("*CALROZO_DotNetServer"), tm, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand);
                                                            break;
                                                        }

                                                    case (int)eCALROZOVersion.DotNetCompact:
                                                        {
                                                            ModPrintHelper.Draw4(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_TabCALROZO") + ":", tl, GlobalFile.Language.GetString("*CALROZO_DotNetCompact"), tm, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand);
                                                            break;
                                                        }
                                                }

                                                // Settings band: start picture, system clock,
                                                // language control word and temporary folder, 1 to
                                                // 5.5 lines below settingsTop.
                                                v = settingsTop + 1 * ZeileAbstand;
                                                // The start picture is shown zero-padded to four
                                                // digits, so 7 prints as "0007".
                                                ModPrintHelper.Draw4(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_Startbild") + ":", tl, GlobalFile.Language.GetString("*Picture_Generell") + skip + Strings.Format(GlobalFile.glbProject.Startbild, "0000"), tm, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand);
                                                v = (float)((double)settingsTop + 2.5d * (double)ZeileAbstand);
                                                // Systemtakt and Sprache_PV are printed through
                                                // ToString, so their default numeric formatting is
                                                // used.
                                                ModPrintHelper.Draw4(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_System_Takt") + ":", tl, GlobalFile.glbProject.Systemtakt.ToString(), tm, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand);

                                                v = settingsTop + 4 * ZeileAbstand;
                                                ModPrintHelper.Draw4(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_Sprachsteuerung") + ":", tl, GlobalFile.glbProject.Sprache_PV.ToString(), tm, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand);
                                                // Second column at half the printable width. For
                                                // example w = 640 puts it at left_margin + 320, and
                                                // each boolean cell is w/4 = 160 px wide.
                                                ModPrintHelper.DrawBool(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_Sprachumschaltung_Aktiv"), tl, GlobalFile.glbProject.SprachUmSchaltung, (int)Math.Round((double)((double)left_margin + (double)w / (double)4 * 2d)), (int)Math.Round((double)v), (int)Math.Round((double)((double)w / (double)4)), ZeileAbstand);
                                                v = (float)((double)settingsTop + 5.5d * (double)ZeileAbstand);
                                                ModPrintHelper.Draw4(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_TempOrdner") + ":", tl, GlobalFile.glbProject.TempOrd.TrimEnd(), tm, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand);
                                                // Options are printed in two columns of eleven rows:
                                                // the left one starts at the margin, the right one
                                                // at half width (set again further down). Both start
                                                // at optionsTop + 1 line.
                                                int columnX = 0;
                                                columnX = (int)Math.Round((double)left_margin);
                                                v = optionsTop + 1 * ZeileAbstand;
                                                // Each boolean option gets a w/4 cell. The left
                                                // column holds twelve options down to 17.5 lines
                                                // below optionsTop; with ZeileAbstand 14 that is 245
                                                // px, so the column ends above timeTop at 540.
                                                ModPrintHelper.DrawBool(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_WindowMode"), tl, GlobalFile.glbProject.WindowMode, columnX, (int)Math.Round((double)v), (int)Math.Round((double)((double)w / (double)4)), ZeileAbstand);
                                                v = (float)((double)optionsTop + 2.5d * (double)ZeileAbstand);
                                                ModPrintHelper.DrawBool(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_SaveVDF_Aktiv"), tl, GlobalFile.glbProject.VDFSichern, columnX, (int)Math.Round((double)v), (int)Math.Round((double)((double)w / (double)4)), ZeileAbstand);
                                                v = optionsTop + 4 * ZeileAbstand;
                                                ModPrintHelper.DrawBool(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_VDF_Remanent_Aktiv"), tl, GlobalFile.glbProject.VDF_Remanent, columnX, (int)Math.Round((double)v), (int)Math.Round((double)((double)w / (double)4)), ZeileAbstand);
                                                v = (float)((double)optionsTop + 5.5d * (double)ZeileAbstand);
                                                ModPrintHelper.DrawBool(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_InvalidOnlineValues"), tl, GlobalFile.glbProject.markInvalidOnlineValues, columnX, (int)Math.Round((double)v), (int)Math.Round((double)((double)w / (double)4)), ZeileAbstand);
                                                v = optionsTop + 7 * ZeileAbstand;
                                                ModPrintHelper.DrawBool(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_BildschirmHardcopy_Aktiv"), tl, GlobalFile.glbProject.Hardcopy, columnX, (int)Math.Round((double)v), (int)Math.Round((double)((double)w / (double)4)), ZeileAbstand);
                                                v = (float)((double)optionsTop + 8.5d * (double)ZeileAbstand);
                                                ModPrintHelper.DrawBool(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_Mehrfachinstanzen_Aktiv"), tl, GlobalFile.glbProject.MehrfachInstanzen, columnX, (int)Math.Round((double)v), (int)Math.Round((double)((double)w / (double)4)), ZeileAbstand);
                                                v = optionsTop + 10 * ZeileAbstand;
                                                ModPrintHelper.DrawBool(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_WinSystemSperren_Aktiv"), tl, GlobalFile.glbProject.WinMenüSperren, columnX, (int)Math.Round((double)v), (int)Math.Round((double)((double)w / (double)4)), ZeileAbstand);
                                                v = (float)((double)optionsTop + 11.5d * (double)ZeileAbstand);
                                                ModPrintHelper.DrawBool(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_InfoTexte_Aktiv"), tl, GlobalFile.glbProject.useInfoText, columnX, (int)Math.Round((double)v), (int)Math.Round((double)((double)w / (double)4)), ZeileAbstand);
                                                v = optionsTop + 13 * ZeileAbstand;
                                                ModPrintHelper.DrawBool(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_SymbolsUnload_Aktiv"), tl, GlobalFile.glbProject.SymboleEntladen, columnX, (int)Math.Round((double)v), (int)Math.Round((double)((double)w / (double)4)), ZeileAbstand);
                                                v = (float)((double)optionsTop + 14.5d * (double)ZeileAbstand);
                                                ModPrintHelper.DrawBool(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_AdminTool_Aktiv"), tl, GlobalFile.glbProject.useAdminTool, columnX, (int)Math.Round((double)v), (int)Math.Round((double)((double)w / (double)4)), ZeileAbstand);
                                                v = optionsTop + 16 * ZeileAbstand;
                                                ModPrintHelper.DrawBool(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_SpeechRecognition"), tl, GlobalFile.glbProject.SpeechRecognition, columnX, (int)Math.Round((double)v), (int)Math.Round((double)((double)w / (double)4)), ZeileAbstand);
                                                v = (float)((double)optionsTop + 17.5d * (double)ZeileAbstand);
                                                // Uses left_margin directly. It has the same value
                                                // as columnX before columnX is moved to the right
                                                // column.
                                                ModPrintHelper.DrawBool(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_IdleBlocker"), tl, GlobalFile.glbProject.Idle_Blocker, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)((double)w / (double)4)), ZeileAbstand);
                                                // Moves to the right column. For example w = 640
                                                // puts it at left_margin + 320, the same x as the
                                                // language-switch checkbox in the settings band.
                                                columnX = (int)Math.Round((double)((double)left_margin + (double)w / (double)4 * 2d));
                                                v = optionsTop + 1 * ZeileAbstand;
                                                ModPrintHelper.DrawBool(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_Passwortverwaltung_Aktiv"), tl, GlobalFile.glbProject.PasswortVerwaltung, columnX, (int)Math.Round((double)v), (int)Math.Round((double)((double)w / (double)4)), ZeileAbstand);
                                                v = (float)((double)optionsTop + 2.5d * (double)ZeileAbstand);
                                                ModPrintHelper.DrawBool(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_Rezeptur_Aktiv"), tl, GlobalFile.glbProject.Rezept, columnX, (int)Math.Round((double)v), (int)Math.Round((double)((double)w / (double)4)), ZeileAbstand);
                                                v = optionsTop + 4 * ZeileAbstand;
                                                ModPrintHelper.DrawBool(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_Protokollierung_Aktiv"), tl, GlobalFile.glbProject.Proto, columnX, (int)Math.Round((double)v), (int)Math.Round((double)((double)w / (double)4)), ZeileAbstand);
                                                v = (float)((double)optionsTop + 5.5d * (double)ZeileAbstand);
                                                ModPrintHelper.DrawBool(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_Meldesystem_Aktiv"), tl, GlobalFile.glbProject.Melde, columnX, (int)Math.Round((double)v), (int)Math.Round((double)((double)w / (double)4)), ZeileAbstand);
                                                v = optionsTop + 7 * ZeileAbstand;
                                                ModPrintHelper.DrawBool(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_ScriptEngine_Aktiv"), tl, GlobalFile.glbProject.Scripte, columnX, (int)Math.Round((double)v), (int)Math.Round((double)((double)w / (double)4)), ZeileAbstand);
                                                v = (float)((double)optionsTop + 8.5d * (double)ZeileAbstand);
                                                ModPrintHelper.DrawBool(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_FB_Aktiv"), tl, GlobalFile.glbProject.FB, columnX, (int)Math.Round((double)v), (int)Math.Round((double)((double)w / (double)4)), ZeileAbstand);
                                                v = optionsTop + 10 * ZeileAbstand;
                                                ModPrintHelper.DrawBool(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_HTML_Aktiv"), tl, GlobalFile.glbProject.useHTML, columnX, (int)Math.Round((double)v), (int)Math.Round((double)((double)w / (double)4)), ZeileAbstand);
                                                v = (float)((double)optionsTop + 11.5d * (double)ZeileAbstand);
                                                ModPrintHelper.DrawBool(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_TCPIPServer_Aktiv"), tl, GlobalFile.glbProject.TCPIP_Server, columnX, (int)Math.Round((double)v), (int)Math.Round((double)((double)w / (double)4)), ZeileAbstand);
                                                v = optionsTop + 13 * ZeileAbstand;
                                                ModPrintHelper.DrawBool(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_Iso over TCP SERVER"), tl, GlobalFile.glbProject.IsoServer, columnX, (int)Math.Round((double)v), (int)Math.Round((double)((double)w / (double)4)), ZeileAbstand);
                                                v = (float)((double)optionsTop + 14.5d * (double)ZeileAbstand);
                                                ModPrintHelper.DrawBool(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_MODBUS_SERVER"), tl, GlobalFile.glbProject.Modbusserver, columnX, (int)Math.Round((double)v), (int)Math.Round((double)((double)w / (double)4)), ZeileAbstand);
                                                v = optionsTop + 16 * ZeileAbstand;
                                                ModPrintHelper.DrawBool(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_SNMP_SERVER"), tl, GlobalFile.glbProject.SNMPServer, columnX, (int)Math.Round((double)v), (int)Math.Round((double)((double)w / (double)4)), ZeileAbstand);
                                                // Time sync row: one centred line holding the
                                                // direction text, the day/month value and the
                                                // hour/minute value.
                                                v = timeTop + 1 * ZeileAbstand;
                                                string timeDirection = "";
                                                // Zeit_VDF_REMOTE equal to 1 selects one sync
                                                // direction text. Every other value, including 0,
                                                // selects the opposite one.
                                                if (GlobalFile.glbProject.Zeit_VDF_REMOTE == 1)
                                                {
                                                    timeDirection = GlobalFile.Language.GetString("*Project_Properties_Projekt_Zeit_Remote_VDF");
                                                }
                                                else
                                                {
                                                    timeDirection = GlobalFile.Language.GetString("*Project_Properties_Projekt_Zeit_VDF_Remote");
                                                }
                                                // Single spaces act as fixed gaps, because the whole
                                                // line is centred as one string.
                                                string timeText = timeDirection + skip + skip + skip + skip + GlobalFile.Language.GetString("*Project_Properties_Projekt_Zeit_Tag_Monat") + ": " + GlobalFile.glbProject.TagMon.ToString() + skip + skip + skip + skip + GlobalFile.Language.GetString("*Project_Properties_Projekt_Zeit_Stunde_Minute") + ": " + GlobalFile.glbProject.StdMin.ToString();
                                                ModPrintHelper.centerText(e.Graphics, timeText, tl, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand));
                                                v = logTop + 1 * ZeileAbstand;
                                                ModPrintHelper.Draw4(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_Projekt_Log_ordner") + ":", tl, GlobalFile.glbProject.LOG_Kat.TrimEnd(), tm, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand);
                                                v = (float)((double)logTop + 2.5d * (double)ZeileAbstand);
                                                // Sys_LOG is treated as flags. Values 1 and 3 turn
                                                // the system-log box on, and bit 2 (tested below)
                                                // turns the MGD box on. A value of 2 therefore shows
                                                // only MGD.
                                                if (GlobalFile.glbProject.Sys_LOG == 1 || GlobalFile.glbProject.Sys_LOG == 3)
                                                {
                                                    ModPrintHelper.DrawBool(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_Projekt_Log_System"), tl, 1, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)((double)w / (double)4)), ZeileAbstand);
                                                }
                                                else
                                                {
                                                    ModPrintHelper.DrawBool(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_Projekt_Log_System"), tl, 0, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)((double)w / (double)4)), ZeileAbstand);
                                                }
                                                v = (float)((double)logTop + 2.5d * (double)ZeileAbstand);
                                                // The three log checkboxes share one row at thirds
                                                // of the width. The value v is set again before each
                                                // one even though it stays the same.
                                                ModPrintHelper.DrawBool(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_Projekt_Log_Bediener"), tl, GlobalFile.glbProject.Bedien_LOG, (int)Math.Round((double)((double)left_margin + (double)w / (double)3 * 1d)), (int)Math.Round((double)v), (int)Math.Round((double)((double)w / (double)4)), ZeileAbstand);
                                                v = (float)((double)logTop + 2.5d * (double)ZeileAbstand);
                                                if ((GlobalFile.glbProject.Sys_LOG & 2) != 0)
                                                {
                                                    // Bit value 2 of Sys_LOG is tested with a mask, so
                                                    // values 2 and 3 both tick the MGD box. Its column
                                                    // is at two thirds, left_margin + 427 for w = 640.
                                                    ModPrintHelper.DrawBool(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_Projekt_Log_MGD"), tl, 1, (int)Math.Round((double)((double)left_margin + (double)w / (double)3 * 2d)), (int)Math.Round((double)v), (int)Math.Round((double)((double)w / (double)4)), ZeileAbstand);
                                                }
                                                else
                                                {
                                                    ModPrintHelper.DrawBool(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_Projekt_Log_MGD"), tl, 0, (int)Math.Round((double)((double)left_margin + (double)w / (double)3 * 2d)), (int)Math.Round((double)v), (int)Math.Round((double)((double)w / (double)4)), ZeileAbstand);
                                                }
                                                v = statusTop + 1 * ZeileAbstand;
                                                // Status band: the small-status-bar checkbox on the
                                                // left and the shortcut text at half width on the
                                                // same row.
                                                ModPrintHelper.DrawBool(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_Projekt_Statusleiste_Klein"), tl, GlobalFile.glbProject.KleineStatusleiste, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)((double)w / (double)4)), ZeileAbstand);
                                                // The shortcut text starts at half width on the same
                                                // row as the small-status-bar checkbox.
                                                v = statusTop + 1 * ZeileAbstand;
                                                ModPrintHelper.Draw4(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_Projekt_Statusleiste_shortcut") + ":", tl, GlobalFile.glbProject.Tastenkombination_StatusLeiste.TrimEnd(), tm, blackBrush, (int)Math.Round((double)((double)left_margin + (double)w / (double)4 * 2d)), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand);
                                                v = controlTop + 1 * ZeileAbstand;
                                                // Left column of control words: picture number,
                                                // remote picture and field number at 1, 2.5 and 4
                                                // lines below controlTop, each value printed with
                                                // Draw2.
                                                ModPrintHelper.Draw2(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_Steuerwort_BildNR") + ":", tl, GlobalFile.glbProject.BildNr_PV.ToString(), tm, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand);
                                                v = (float)((double)controlTop + 2.5d * (double)ZeileAbstand);
                                                ModPrintHelper.Draw2(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_Steuerwort_RemoteBild") + ":", tl, GlobalFile.glbProject.RemoteBildNr_PV.ToString(), tm, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand);
                                                v = controlTop + 4 * ZeileAbstand;
                                                ModPrintHelper.Draw2(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_Steuerwort_FeldNR") + ":", tl, GlobalFile.glbProject.FeldNR_PV.ToString(), tm, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand);
                                                // The second control-word column starts at half
                                                // width and restarts at controlTop + 1 line, so it
                                                // runs level with the first column.
                                                v = controlTop + 1 * ZeileAbstand;
                                                // Right column starts at left_margin + w/2, 320 px
                                                // in for w = 640, and holds four control words down
                                                // to 5.5 lines.
                                                ModPrintHelper.Draw2(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_Steuerwort_SystemTimer") + ":", tl, GlobalFile.glbProject.SystemTimer_PV.ToString(), tm, blackBrush, (int)Math.Round((double)((double)left_margin + (double)w / (double)2)), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand);
                                                v = (float)((double)controlTop + 2.5d * (double)ZeileAbstand);
                                                ModPrintHelper.Draw2(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_Steuerwort_VDFRefresh") + ":", tl, GlobalFile.glbProject.VDF_Auffrischen_PV.ToString(), tm, blackBrush, (int)Math.Round((double)((double)left_margin + (double)w / (double)2)), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand);
                                                v = controlTop + 4 * ZeileAbstand;
                                                ModPrintHelper.Draw2(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_Steuerwort_SystemEreignisse") + ":", tl, GlobalFile.glbProject.Systemereignisse_PV.ToString(), tm, blackBrush, (int)Math.Round((double)((double)left_margin + (double)w / (double)2)), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand);
                                                v = (float)((double)controlTop + 5.5d * (double)ZeileAbstand);
                                                ModPrintHelper.Draw2(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_Steuerwort_Layer") + ":", tl, GlobalFile.glbProject.Layer_PV.ToString(), tm, blackBrush, (int)Math.Round((double)((double)left_margin + (double)w / (double)2)), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand);

                                                // One font row per project language, spaced 1.5
                                                // lines apart. RemoteZusatz must hold at least
                                                // LanguageCount entries.
                                                for (int lang = 0; lang <= GlobalFile.glbProject.LanguageCount - 1; lang++)
                                                {
                                                    // With ZeileAbstand 14, language 0 lands at
                                                    // languageTop + 14 and language 2 at languageTop +
                                                    // 56. A LanguageCount of 0 skips the loop and prints
                                                    // no font rows.
                                                    v = (float)(languageTop + (1.0d + lang * 1.5d) * ZeileAbstand);
                                                    ModPrintHelper.Draw4(e.Graphics, GlobalFile.Language.GetString("*Font") + GlobalFile.Language.GetString("*Language") + ":", tl, GlobalFile.glbProject.RemoteZusatz[lang], tm, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand);
                                                }
                                                // Forces a page break after the settings. The next
                                                // call re-enters step 1 at sub-step 1.
                                                DruckSchritt_SUB = 1;
                                                e.HasMorePages = true;
                                                return;
                                            }

                                        case 1:
                                            {
                                                // Second settings page: the password row 3 lines
                                                // below the top margin, the table header at 5 lines
                                                // and the permissions from 6 lines on.
                                                v = top_margin + 3 * ZeileAbstand;
                                                // Slot 8 of PassWort is the one printed as the
                                                // project password.
                                                ModPrintHelper.Draw4(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_Passwort") + ":", tm, GlobalFile.glbProject.PassWort[8].TrimEnd(), tm, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand);
                                                v = top_margin + 5 * ZeileAbstand;
                                                // Table header: the literal "NR " as the left label
                                                // and the permissions title as the value, drawn with
                                                // Draw4 like the rows below it.
                                                ModPrintHelper.Draw4(e.Graphics, "NR ", tm, GlobalFile.Language.GetString("*Project_Properties_PasswortBerechtigungen"), tm, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand);
                                                int permission = 0;
                                                // Always prints 32 permission rows, numbered 0 to
                                                // 31, whatever their content.
                                                do
                                                {
                                                    // The 1.2 factor applies to the whole row number.
                                                    // Row 0 lands at 6 lines (5 * 1.2), just below the
                                                    // header at 5 lines; row 31 lands at 43.2 lines.
                                                    v = (float)((double)top_margin + (5 + permission) * ZeileAbstand * 1.2d);
                                                    // The row number is printed as a plain integer label
                                                    // next to the trimmed permission text. Berechtigung
                                                    // must have at least 32 entries.
                                                    ModPrintHelper.Draw4(e.Graphics, permission.ToString(), tm, GlobalFile.glbProject.Berechtigung[permission].TrimEnd(), tm, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand);
                                                    permission += 1;
                                                }
                                                while (permission <= 31);

                                                // The rule at 4.9 lines sits just above the first
                                                // permission row.
                                                v = (float)((double)top_margin + 4.9d * (double)ZeileAbstand);
                                                // The rule runs from one sixth to four sixths of the
                                                // width. For example w = 600 draws it from
                                                // left_margin + 100 to left_margin + 400.
                                                e.Graphics.DrawLine(DashedPen, left_margin + w / 6f, v, left_margin + w * 4f / 6f, v);

                                                // done makes the while loop stop right after
                                                // DruckSchritt moves to 2, so the next chapter
                                                // starts on a new page that the look-ahead loop
                                                // requests.
                                                done = true;
                                                // Resets the sub-step so a later print job, or a
                                                // later chapter that uses DruckSchritt_SUB, starts
                                                // at 0.
                                                DruckSchritt_SUB = 0;
                                                break;
                                            }

                                        // Any unexpected sub-step value ends the chapter instead
                                        // of looping.
                                        default:
                                            {
                                                // Also reached when DruckSchritt_SUB holds a cursor
                                                // left by another chapter. The settings then print
                                                // nothing and the chapter counts as finished.
                                                DruckSchritt_SUB = 0;
                                                done = true;
                                                break;
                                            }
                                    }
                                }
                                break;
                            }

                        // Step 2: list of picture names, 64 per page, scanning slots 0 to 9999 for
                        // existing picture files.
                        case 2:
                            {
                                // The picture list paginates on DruckSchritt_SUB, which here holds
                                // the zero-based picture index to resume at. The other chapters
                                // that use it (steps 1 and 10) reset it to 0 when they finish.
                                if (chkBildverzeichnis.Checked)
                                {
                                    v = top_margin + 2 * ZeileAbstand;
                                    // AnzBilder is the total number of existing pictures, counted
                                    // before printing. It appears in the title and is also the
                                    // stop condition below.
                                    ModPrintHelper.centerText(e.Graphics, GlobalFile.Language.GetString("*frmPrint_chkBildverzeichnis") + " (" + AnzBilder.ToString() + ")", ts, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), tm.Height));
                                    // Per-page row counter. It also sets each row's y position, so
                                    // the list always starts just below the title on every page.
                                    int listedOnPage = 0;
                                    // Picture slots are zero-based here but the files are numbered
                                    // from 1. Index 0 is checked as "Bild_001".
                                    for (int pictureIndex = DruckSchritt_SUB; pictureIndex <= 9999; pictureIndex++)
                                    {
                                        // Read again for each slot. Only the path string is built
                                        // here; the file system is checked once or twice per slot
                                        // by File.Exists.
                                        string projectPath = GlobalFile.glbProject.Path;
                                        // The project path may or may not end in a backslash.
                                        // Normalising it keeps the concatenated file names valid.
                                        if (!projectPath.EndsWith(@"\"))
                                        {
                                            projectPath += "\\";
                                        }
                                        // A picture counts as present if either a .bmp or a .png
                                        // exists. The non-short-circuit | evaluates both
                                        // File.Exists calls. Format "000" pads to three digits and
                                        // simply widens from 1000 on.
                                        if (File.Exists(projectPath + "Bild_" + Strings.Format(pictureIndex + 1, "000") + ".bmp") | File.Exists(projectPath + "Bild_" + Strings.Format(pictureIndex + 1, "000") + ".png"))
                                        {
                                            // Rows start 5.9 lines down and advance one full line
                                            // each. This dense spacing is what lets 64 entries fit
                                            // on a page.
                                            v = (float)(top_margin + (5.9d + listedOnPage) * ZeileAbstand);
                                            // The number is printed with four digits ("0001")
                                            // although the file name uses three. The name comes
                                            // from BildNamen at the same zero-based index.
                                            ModPrintHelper.Draw4(e.Graphics, Strings.Format(pictureIndex + 1, "0000"), tm, GlobalFile.glbProject.BildNamen[pictureIndex].Trim(), tm, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand);
                                            listedOnPage += 1;
                                            AnzBilder3 += 1;
                                            // Remembers the last printed index. The +1 below turns
                                            // it into the resume point for the next page.
                                            DruckSchritt_SUB = pictureIndex;
                                            // Stops the scan once the page holds 64 entries.
                                            // DruckSchritt_SUB then holds the index of the 64th
                                            // printed picture.
                                            if (listedOnPage >= 64)
                                            {
                                                break;
                                            }
                                        }
                                    }
                                    // AnzBilder3 counts entries printed across all pages of this
                                    // chapter. The chapter ends once it reaches AnzBilder.
                                    if (AnzBilder3 < AnzBilder)
                                    {
                                        DruckSchritt_SUB = DruckSchritt_SUB + 1;
                                        // Safety stop: even if fewer files were found than
                                        // AnzBilder promised, the scan never goes past index 9999.
                                        if (DruckSchritt_SUB >= 9999)
                                        {
                                            AnzBilder3 = 0;
                                            DruckSchritt_SUB = 0;
                                            done = true;
                                        }
                                        else
                                        {
                                            e.HasMorePages = true;
                                            return;
                                        }
                                    }
                                    else
                                    {
                                        // The counters are reset at the end of the chapter so that
                                        // a later job starts the list from the first picture
                                        // again.
                                        AnzBilder3 = 0;
                                        DruckSchritt_SUB = 0;
                                        done = true;
                                    }
                                }
                                break;
                            }

                        // Step 3: one page per picture in the selected number range, with the
                        // picture's fields painted over it and the result drawn in landscape.
                        case 3:
                            {
                                if (chkBild.Checked)
                                {
                                    // Prints one picture per page for picture numbers
                                    // nudBildVon..nudBildBis. If From is greater than To, the
                                    // chapter is skipped but still ends the page.
                                    int pictureFrom = Convert.ToInt32(nudBildVon.Value);
                                    int pictureTo = Convert.ToInt32(nudBildBis.Value);
                                    // Numbers are taken from the form's From/To boxes, which the
                                    // handlers in frmPrint keep ordered, so this test normally
                                    // passes.
                                    if (pictureFrom <= pictureTo)
                                    {
                                        Bitmap pictureBitmap = null;
                                        // AnzahlBilderAusdrucken3 is the resume cursor across
                                        // pages. It is set outside this method before printing
                                        // starts, and it is a one-based picture number here,
                                        // unlike the zero-based index in step 2.
                                        for (int pictureNr = AnzahlBilderAusdrucken3; pictureNr <= pictureTo; pictureNr++)
                                        {
                                            // The cursor moves past every number it examines,
                                            // including missing ones. The next page therefore
                                            // never re-checks a gap or reprints the picture just
                                            // drawn.
                                            AnzahlBilderAusdrucken3 = pictureNr + 1;
                                            string projectPath = GlobalFile.glbProject.Path;
                                            if (!projectPath.EndsWith(@"\"))
                                            {
                                                projectPath += "\\";
                                            }
                                            if (File.Exists(projectPath + "Bild_" + Strings.Format(pictureNr, "000") + ".bmp") | File.Exists(projectPath + "Bild_" + Strings.Format(pictureNr, "000") + ".png"))
                                            {
                                                // AnzahlBilderAusdrucken2 counts pictures actually
                                                // printed. Compared against AnzahlBilderAusdrucken
                                                // below, it decides whether another page is needed.
                                                AnzahlBilderAusdrucken2 += 1;
                                                AnzahlBilderAusdrucken3 = pictureNr + 1;
                                                // Picture title 2.4 lines below the top margin, e.g.
                                                // 33.6 px with ZeileAbstand 14: "Picture: 0007
                                                // <name>".
                                                v = (float)((double)top_margin + (double)(2 * ZeileAbstand) * 1.2d);
                                                // BildNamen is zero-based while pictureNr is
                                                // one-based, hence the -1.
                                                ModPrintHelper.centerText(e.Graphics, GlobalFile.Language.GetString("*Picture_Generell") + ": " + Strings.Format(pictureNr, "0000") + " " + GlobalFile.glbProject.BildNamen[pictureNr - 1].Trim(), ts, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), tm.Height));
                                                FileStream stream;
                                                // If both a .bmp and a .png exist, the .png is
                                                // loaded second and wins.
                                                if (File.Exists(projectPath + "Bild_" + Strings.Format(pictureNr, "000") + ".bmp"))
                                                {
                                                    // The stream is closed right after Image.FromStream;
                                                    // the bitmap reference is kept for the drawing
                                                    // below.
                                                    stream = new FileStream(projectPath + "Bild_" + Strings.Format(pictureNr, "000") + ".bmp", FileMode.Open, FileAccess.Read);
                                                    pictureBitmap = (Bitmap)Image.FromStream(stream);
                                                    stream.Close();
                                                }
                                                if (File.Exists(projectPath + "Bild_" + Strings.Format(pictureNr, "000") + ".png"))
                                                {
                                                    stream = new FileStream(projectPath + "Bild_" + Strings.Format(pictureNr, "000") + ".png", FileMode.Open, FileAccess.Read);
                                                    pictureBitmap = (Bitmap)Image.FromStream(stream);
                                                    stream.Close();
                                                }
                                                // Graphics.FromImage throws for indexed pixel
                                                // formats. Copying into a 32 bpp bitmap first lets
                                                // the field overlay be drawn onto the picture.
                                                switch (pictureBitmap.PixelFormat)
                                                {
                                                    case PixelFormat.Format1bppIndexed:
                                                    case PixelFormat.Format4bppIndexed:
                                                    case PixelFormat.Format8bppIndexed:
                                                    case PixelFormat.Indexed:
                                                        {
                                                            // Same size as the source, 32 bpp RGB. After this
                                                            // copy pictureBitmap refers to the converted image,
                                                            // and the indexed one is no longer used.
                                                            Bitmap convertedBitmap = new Bitmap(pictureBitmap.Width, pictureBitmap.Height, PixelFormat.Format32bppRgb);
                                                            Graphics convertGraphics = Graphics.FromImage(convertedBitmap);
                                                            convertGraphics.DrawImage(pictureBitmap, 0, 0);
                                                            pictureBitmap = convertedBitmap;
                                                            break;
                                                        }
                                                }

                                                // Graphics on the picture itself, used only to draw
                                                // the field numbers on top of the fields.
                                                Graphics pictureGraphics = Graphics.FromImage(pictureBitmap);
                                                List<Feld> fields = null;
                                                // Field overlays are optional. Without a FeldB file
                                                // the picture is printed bare. The FeldE file is
                                                // optional too, and it is passed as null when
                                                // missing.
                                                if (File.Exists(projectPath + "FeldB" + Strings.Format(pictureNr, "000")))
                                                {
                                                    stream = new FileStream(projectPath + "FeldB" + Strings.Format(pictureNr, "000"), FileMode.Open, FileAccess.Read);
                                                    // The whole FeldB file is read into a buffer of
                                                    // exactly the file's length with one Read call.
                                                    byte[] fieldDataB = new byte[(int)stream.Length];
                                                    byte[] fieldDataE = null;
                                                    stream.Read(fieldDataB, 0, (int)stream.Length);
                                                    stream.Close();
                                                    if (File.Exists(projectPath + "FeldE" + Strings.Format(pictureNr, "000")))
                                                    {
                                                        stream = new FileStream(projectPath + "FeldE" + Strings.Format(pictureNr, "000"), FileMode.Open, FileAccess.Read);
                                                        fieldDataE = new byte[(int)stream.Length];
                                                        stream.Read(fieldDataE, 0, fieldDataE.Length);
                                                        stream.Close();
                                                    }
                                                    byte[] fieldDataG = null;
                                                    // The FeldG data is read only when the project has
                                                    // more than three languages; otherwise null is
                                                    // passed even if the file exists.
                                                    if (File.Exists(projectPath + "FeldG" + Strings.Format(pictureNr, "000")) && GlobalFile.glbProject.LanguageCount > 3)
                                                    {
                                                        stream = new FileStream(projectPath + "FeldG" + Strings.Format(pictureNr, "000"), FileMode.Open, FileAccess.Read);
                                                        fieldDataG = new byte[(int)stream.Length];
                                                        stream.Read(fieldDataG, 0, fieldDataG.Length);
                                                        stream.Close();
                                                    }
                                                    // Builds the picture's field controls from the three
                                                    // buffers and the picture number; the list is used
                                                    // only for the overlay below.
                                                    fields = GlobalFile.setFieldProperties(fieldDataB, fieldDataE, fieldDataG, pictureNr);
                                                    // A temporary form is used as parent for the field
                                                    // controls before calling DrawToBitmap on them. It
                                                    // is disposed together with the fields once the
                                                    // overlay is drawn.
                                                    Form hostForm = new Form();
                                                    foreach (Feld field in fields)
                                                    {
                                                        // Gives the field a parent form before DrawToBitmap
                                                        // renders it.
                                                        field.Parent = hostForm;

                                                        // Each field is painted at its own screen position,
                                                        // so the picture and its fields line up pixel for
                                                        // pixel.
                                                        field.DrawToBitmap(pictureBitmap, Rectangle.FromLTRB(field.Left, field.Top, field.Left + field.Width, field.Top + field.Height));
                                                        if (chkFeldNr.Checked)
                                                        {
                                                            string numberText = field.FeldNummer.ToString();
                                                            // The label box is estimated as (digit count * font
                                                            // height) on both axes. For example "12" with a 12
                                                            // px font gives a 24 px square centred on the field.
                                                            int textSize = numberText.Length * tl.Height;
                                                            // Example: a field at Left 100 with Width 80 and a
                                                            // 24 px label box gives textX = 100 + (80 - 24) / 2
                                                            // = 128. textY is worked out the same way from Top
                                                            // and Height.
                                                            int textX = (int)Math.Round(field.Left + (field.Width - textSize) / 2d);
                                                            int textY = (int)Math.Round(field.Top + (field.Height - textSize) / 2d);

                                                            // Yellow first, then black shifted by 1 px. This
                                                            // gives a shadowed number that stays readable on
                                                            // both light and dark screen backgrounds.
                                                            pictureGraphics.DrawString(field.FeldNummer.ToString(), tl, Brushes.Yellow, textX, textY);
                                                            pictureGraphics.DrawString(field.FeldNummer.ToString(), tl, Brushes.Black, textX + 1, textY + 1);
                                                        }
                                                    }

                                                    // Disposal comes after every field has been drawn,
                                                    // because fields of one picture share the host form.
                                                    foreach (Feld field in fields)
                                                    {
                                                        field.Dispose();
                                                    }

                                                    hostForm.Dispose();
                                                    hostForm = null;
                                                    fields.Clear();
                                                    fields = null;
                                                }
                                                // Draws the screen image in landscape: the origin
                                                // moves to the bottom-left of the printable area and
                                                // the axes turn -90°, so image x runs up the page
                                                // and image y runs right.
                                                GraphicsState savedState = e.Graphics.Save();
                                                // The origin moves to the left margin, 20 px above
                                                // the bottom margin. Together with the rotation,
                                                // positive x then runs up the page from there.
                                                e.Graphics.TranslateTransform(left_margin, top_margin + pageHeight - 20f);
                                                e.Graphics.RotateTransform(-90f);
                                                double ratio;
                                                // ratio is always short side divided by long side,
                                                // so it is at most 1 whatever the picture
                                                // orientation.
                                                if (pictureBitmap.Height > pictureBitmap.Width)
                                                {
                                                    ratio = (double)pictureBitmap.Width / (double)pictureBitmap.Height;
                                                }
                                                else
                                                {
                                                    ratio = (double)pictureBitmap.Height / (double)pictureBitmap.Width;
                                                }
                                                // The image's long edge is fitted to the page height
                                                // minus 40 px, and its short edge is stretched to
                                                // the full width. Example: pageHeight 1000 and a
                                                // 800×600 bitmap give ratio 0.75, drawWidth 720 and
                                                // drawX (1000 - 720) / 2 = 140.
                                                int drawWidth = (int)Math.Round((double)((pageHeight - 40f) * ratio));
                                                // After the rotation, drawHeight runs along the
                                                // page's horizontal axis, so the image's short side
                                                // fills the full printable width w.
                                                int drawHeight = (int)Math.Round((double)w);
                                                // Centres the image along the rotated x axis, which
                                                // covers the page height. drawY 0 puts the image
                                                // against the left margin.
                                                int drawX = (int)Math.Round((double)((pageHeight - drawWidth) / 2f));
                                                int drawY = 0;
                                                // DrawImage scales the bitmap to drawWidth ×
                                                // drawHeight without keeping its aspect ratio, so
                                                // the short side is stretched to w.
                                                e.Graphics.DrawImage(pictureBitmap, drawX, drawY, drawWidth, drawHeight);

                                                // Restores the unrotated transform so the header and
                                                // footer of later pages are not affected.
                                                e.Graphics.Restore(savedState);

                                                // Drops the references to this picture's bitmap and
                                                // field list before the next picture number is
                                                // examined.
                                                pictureBitmap = null;
                                                fields = null;
                                                // Ends this page after one picture while more are
                                                // still due. DruckSchritt stays at 3, so the next
                                                // call continues from the cursor.
                                                if (AnzahlBilderAusdrucken2 < AnzahlBilderAusdrucken)
                                                {
                                                    e.HasMorePages = true;
                                                    return;
                                                }
                                            }
                                        }
                                    }

                                    // Reached when the range is exhausted. This ends the page
                                    // holding the last picture.
                                    done = true;
                                }
                                break;
                            }

                        case 4:
                            {
                                if (chkFeldEigenschaften.Checked)
                                {
                                    // Chapter title 1.8 lines below the top margin (1.5 × 1.2),
                                    // e.g. 25.2 px with ZeileAbstand 14.
                                    v = (float)((double)top_margin + 1.5d * ZeileAbstand * 1.2d);
                                    ModPrintHelper.centerText(e.Graphics, GlobalFile.Language.GetString("*Field_Properties"), ts, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ts.Height));
                                    string propertyText = "";
                                    // Only fields whose BildNr lies inside nudFeldVon..nudFeldBis
                                    // are printed.
                                    int fieldFrom = Convert.ToInt32(nudFeldVon.Value);
                                    int fieldTo = Convert.ToInt32(nudFeldBis.Value);
                                    // The shared field list is sorted in place, with the same
                                    // comparer on every page, so StartFeld keeps pointing at the
                                    // same field from page to page.
                                    GlobalFile.glbProject.fieldProperties.Sort(new cFieldPropertiesComparer());

                                    // Baseline 2.4 lines down; both layouts below set their own y
                                    // before drawing their first row.
                                    v = (float)((double)top_margin + (double)(2 * ZeileAbstand) * 1.2d);
                                    // 0 for the first field of a page in the two-column layout;
                                    // set to half the width after that field.
                                    int columnOffset = 0;
                                    // Counts matching fields on this page. The table layout uses
                                    // it both for the row position and for the page-full test.
                                    int fieldCount = 0;
                                    int lastField = GlobalFile.glbProject.fieldProperties.Count - 1;
                                    // StartFeld is the resume index into the sorted list. It is
                                    // reset to 0 when the chapter ends.
                                    for (int fieldIndex = 0 + StartFeld; fieldIndex <= lastField; fieldIndex++)
                                    {
                                        Feld field = GlobalFile.glbProject.fieldProperties[fieldIndex];
                                        // Uses the non-short-circuit &, so both bounds are always
                                        // compared. Fields outside the picture range are passed
                                        // over without changing StartFeld.
                                        if (field.BildNr >= fieldFrom & field.BildNr <= fieldTo)
                                        {
                                            // Tracks the last printed field. The +1 at a page
                                            // break moves past it.
                                            StartFeld = fieldIndex;
                                            fieldCount = fieldCount + 1;
                                            // Two layouts. With chkPV checked, a compact table of
                                            // picture / field number / name / address is printed,
                                            // with MaxAnzahlFelderSeite rows per page. Otherwise
                                            // two fields per page are printed side by side, each
                                            // with a thumbnail and all of its properties.
                                            if (chkPV.Checked)
                                            {
                                                // The column headings are drawn only with the first
                                                // row of each page, because fieldCount restarts on
                                                // every page.
                                                if (fieldCount == 1)
                                                {
                                                    // Column headings: picture at 0, field number at
                                                    // +100, name at +200 and address at +460 px from the
                                                    // left margin. The data cells below use the same
                                                    // offsets.
                                                    v = (float)((double)top_margin + (double)(3 * ZeileAbstand) * 1.2d);
                                                    ModPrintHelper.leftText(e.Graphics, GlobalFile.Language.GetString("*frmPictureWizard_Step2"), ts, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ts.Height));
                                                    ModPrintHelper.leftText(e.Graphics, GlobalFile.Language.GetString("*frmPrint_chkFeldNummer"), ts, blackBrush, new Rectangle((int)Math.Round((double)(left_margin + 100f)), (int)Math.Round((double)v), (int)Math.Round((double)w), ts.Height));
                                                    ModPrintHelper.leftText(e.Graphics, GlobalFile.Language.GetString("*Feldname"), ts, blackBrush, new Rectangle((int)Math.Round((double)(left_margin + 200f)), (int)Math.Round((double)v), (int)Math.Round((double)w), ts.Height));
                                                    ModPrintHelper.leftText(e.Graphics, GlobalFile.Language.GetString("*Adresse"), ts, blackBrush, new Rectangle((int)Math.Round((double)(left_margin + 460f)), (int)Math.Round((double)v), (int)Math.Round((double)w), ts.Height));
                                                }
                                                // Row n sits (3 + n) * 1.2 lines down. The headings
                                                // use n = 0.
                                                v = (float)((double)top_margin + (double)((3 + fieldCount) * ZeileAbstand) * 1.2d);
                                                // The picture number is printed before the try
                                                // block, so it appears even when reading the other
                                                // values fails.
                                                ModPrintHelper.leftText(e.Graphics, field.BildNr.ToString(), ts, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ts.Height));
                                                try
                                                {
                                                    // Picks the number, name and address values by
                                                    // property name, ignoring case, instead of by fixed
                                                    // position. An exception while reading leaves the
                                                    // rest of the row empty.
                                                    System.Reflection.PropertyInfo[] properties = Feld.getTypeProperties(field);
                                                    for (int propertyIndex = 0; propertyIndex <= properties.Length - 1; propertyIndex++)
                                                    {
                                                        System.Reflection.PropertyInfo property = properties[propertyIndex];
                                                        // Lower-casing the name and then comparing with
                                                        // CompareString(..., false), which is a binary
                                                        // comparison, makes the match effectively
                                                        // case-insensitive.
                                                        string propertyName = property.Name.ToLower();
                                                        if (Operators.CompareString(propertyName, "feldnummer", false) == 0)
                                                        {
                                                            ModPrintHelper.leftText(e.Graphics, property.GetValue(field, null).ToString(), ts, blackBrush, new Rectangle((int)Math.Round((double)(left_margin + 100f)), (int)Math.Round((double)v), (int)Math.Round((double)w), ts.Height));
                                                        }
                                                        else if (Operators.CompareString(propertyName, "feldname", false) == 0)
                                                        {
                                                            ModPrintHelper.leftText(e.Graphics, property.GetValue(field, null).ToString(), ts, blackBrush, new Rectangle((int)Math.Round((double)(left_margin + 200f)), (int)Math.Round((double)v), (int)Math.Round((double)w), ts.Height));
                                                        }
                                                        else if (Operators.CompareString(propertyName, "adresse", false) == 0)
                                                        {
                                                            ModPrintHelper.leftText(e.Graphics, property.GetValue(field, null).ToString(), ts, blackBrush, new Rectangle((int)Math.Round((double)(left_margin + 460f)), (int)Math.Round((double)v), (int)Math.Round((double)w), ts.Height));
                                                        }
                                                    }
                                                }
                                                catch (Exception)
                                                {
                                                }

                                                // Page full. StartFeld + 1 resumes after the field
                                                // just printed.
                                                if (fieldCount == MaxAnzahlFelderSeite)
                                                {
                                                    // Points past the last printed field. The next
                                                    // page's loop starts there and prints the headings
                                                    // again because fieldCount restarts at 0.
                                                    StartFeld = StartFeld + 1;
                                                    e.HasMorePages = true;
                                                    return;
                                                }
                                            }
                                            else
                                            {
                                                // Every field in this layout starts at the same top
                                                // line. Only columnOffset separates the first field
                                                // from the second.
                                                v = (float)((double)top_margin + (double)(3 * ZeileAbstand) * 1.2d);
                                                // Local page counter for the two-column layout; at 2
                                                // the page is full.
                                                fieldsOnPage = fieldsOnPage + 1;
                                                // Top rule of a field's column, half the width long.
                                                // For example w = 640 gives a 320 px rule starting
                                                // at left_margin + columnOffset.
                                                e.Graphics.DrawLine(DashedPen, left_margin + columnOffset, v, left_margin + columnOffset + w / 2f, v);
                                                // The field control is rendered to its own bitmap
                                                // with a 1 px inset, then scaled into a thumbnail.
                                                Bitmap fieldBitmap = new Bitmap(field.Width, field.Height, PixelFormat.Format32bppRgb);
                                                field.DrawToBitmap(fieldBitmap, new Rectangle(1, 1, field.Width, field.Height));
                                                // The thumbnail fits inside 90×90 and keeps its
                                                // aspect ratio. Example: a 180×60 field uses scale
                                                // 0.5 → 90×30. A field already under 90 px on its
                                                // longer side is drawn at its own size.
                                                int maxThumbWidth = 90;
                                                int maxThumbHeight = 90;
                                                double scale;
                                                int thumbWidth;
                                                int thumbHeight;
                                                // A square field goes to the else branch. Examples:
                                                // 60×180 gives scale 0.5 → 30×90, and 100×100 gives
                                                // scale 0.9 → 90×90.
                                                if (field.Width > field.Height)
                                                {
                                                    scale = (double)maxThumbWidth / (double)field.Width;
                                                    if (field.Width < maxThumbWidth)
                                                    {
                                                        thumbWidth = field.Width;
                                                        thumbHeight = field.Height;
                                                    }
                                                    else
                                                    {
                                                        thumbWidth = (int)Math.Round((double)(scale * field.Width));
                                                        thumbHeight = (int)Math.Round((double)(scale * field.Height));
                                                    }
                                                }
                                                else
                                                {
                                                    scale = (double)maxThumbHeight / (double)field.Height;
                                                    if (field.Height < maxThumbHeight)
                                                    {
                                                        thumbWidth = field.Width;
                                                        thumbHeight = field.Height;
                                                    }
                                                    else
                                                    {
                                                        thumbWidth = (int)Math.Round((double)(scale * field.Width));
                                                        thumbHeight = (int)Math.Round((double)(scale * field.Height));
                                                    }
                                                }
                                                // The thumbnail sits one line below the column's top
                                                // rule.
                                                e.Graphics.DrawImage(fieldBitmap, new Rectangle((int)Math.Round((double)(left_margin + columnOffset)), (int)Math.Round((double)(v + ZeileAbstand)), thumbWidth, thumbHeight));

                                                // Caption "Picture <n>" 1 px below the thumbnail, so
                                                // its position follows the thumbnail's scaled
                                                // height.
                                                ModPrintHelper.leftText(e.Graphics, GlobalFile.Language.GetString("*Picture_Generell") + skip + field.BildNr.ToString(), tl, blackBrush, new Rectangle((int)Math.Round((double)(left_margin + columnOffset)), (int)Math.Round((double)(v + ZeileAbstand + thumbHeight + 1f)), (int)Math.Round((double)w), ts.Height));

                                                fieldBitmap = null;
                                                // The property grid is used only to list the field's
                                                // categories and properties in the order the editor
                                                // shows them. Values are read back from the grid
                                                // items.
                                                pgrid.PropertySort = PropertySort.Categorized;
                                                pgrid.SelectedObject = new CustomPropertyGrid.cPropertyDescriptorWrapper(field);
                                                pgrid.PropertySort = PropertySort.Categorized;
                                                // SelectedGridItem is read right after
                                                // SelectedObject is assigned, so the walk below
                                                // starts from whichever row the grid selected for
                                                // the new object.
                                                GridItem rootItem = pgrid.SelectedGridItem;
                                                // SelectedGridItem is a single row. Walking up to
                                                // the root gives every category of the selected
                                                // object.
                                                while (rootItem.Parent != null)
                                                {
                                                    rootItem = rootItem.Parent;
                                                }
                                                pgrid.PropertySort = PropertySort.Categorized;
                                                // Outer loop over categories, inner loop over their
                                                // properties. Only the property rows are printed,
                                                // not the category titles.
                                                foreach (GridItem categoryItem in rootItem.GridItems)
                                                {
                                                    foreach (GridItem propertyItem in categoryItem.GridItems)
                                                    {
                                                        // One line per property, added before drawing, so
                                                        // the first property sits one line below the
                                                        // thumbnail's top rule.
                                                        v = v + 1 * ZeileAbstand * 1;
                                                        if (propertyItem.Value != null)
                                                        {
                                                            propertyText = propertyItem.Value.ToString();
                                                            // Font values are shortened to the text after the
                                                            // first "=", up to and including the second comma.
                                                            // This keeps long font descriptions from overrunning
                                                            // the column.
                                                            if (Strings.InStr(propertyText, "[Font", CompareMethod.Binary) != 0)
                                                            {
                                                                int position = 0;
                                                                position = Strings.InStr(propertyText, "=", CompareMethod.Binary);
                                                                propertyText = propertyText.Substring(position, propertyText.Length - position);
                                                                position = Strings.InStr(propertyText, ",", CompareMethod.Binary);
                                                                position = Strings.InStr(position + 1, propertyText, ",", CompareMethod.Binary);
                                                                if (position != 0)
                                                                {
                                                                    propertyText = propertyText.Substring(0, position);
                                                                }
                                                            }
                                                            // Label and value both use the 10 px font and are
                                                            // drawn in the field's column at the running y
                                                            // position.
                                                            ModPrintHelper.Draw4(e.Graphics, propertyItem.Label + ":", tl, propertyText, tl, blackBrush, (int)Math.Round((double)(left_margin + columnOffset)), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand);
                                                        }
                                                        else
                                                        {
                                                            // A null value still prints its label with an empty
                                                            // value, so every property keeps its row.
                                                            ModPrintHelper.Draw4(e.Graphics, propertyItem.Label + ":", tl, "", tl, blackBrush, (int)Math.Round((double)(left_margin + columnOffset)), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand);
                                                        }
                                                    }
                                                }
                                                // After the first field, the second one moves to the
                                                // right half of the page.
                                                if (fieldsOnPage == 1)
                                                {
                                                    // Half of the printable width, e.g. 320 for w = 640.
                                                    // It stays at that value for the second field of
                                                    // this page.
                                                    columnOffset = (int)Math.Round((double)(w / 2f));
                                                }
                                                // Two fields fill a page. StartFeld + 1 resumes with
                                                // the next one.
                                                if (fieldsOnPage == 2)
                                                {
                                                    StartFeld = StartFeld + 1;
                                                    e.HasMorePages = true;
                                                    return;
                                                }
                                            }
                                        }
                                        // Clears the loop variable's reference before the next
                                        // list entry is read.
                                        field = null;
                                    }
                                    // Reached when the sorted list is exhausted, whether the last
                                    // page holds one or two fields, or one or more table rows.
                                    done = true;
                                    // Resets the cursor so a later print job starts at the first
                                    // field.
                                    StartFeld = 0;
                                }
                                break;
                            }

                        case 5:
                            {
                                if (chkFeldTexte.Checked)
                                {
                                    // Title 2.4 lines down; the list then starts from the 3.6-line
                                    // baseline set next.
                                    v = (float)((double)top_margin + (double)(2 * ZeileAbstand) * 1.2d);
                                    ModPrintHelper.centerText(e.Graphics, GlobalFile.Language.GetString("*frmFeldTexte"), ts, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ts.Height));

                                    v = (float)((double)top_margin + (double)(3 * ZeileAbstand) * 1.2d);
                                    // Field texts are printed in the order of tmpKeyListFeldtexte,
                                    // which is prepared outside this method. The total count is
                                    // taken from the text list itself.
                                    AnzahlFeldtexte = GlobalFile.glbProject.FieldTextList.Count;

                                    // The loop runs over the key list, while the end test compares
                                    // against the text list's count, so the two lists need not be
                                    // the same length.
                                    int lastText = tmpKeyListFeldtexte.Count - 1;
                                    // FeldtextNrOffset is the resume index. It is set to the next
                                    // entry before drawing, so a page break never repeats a text.
                                    for (int textIndex = FeldtextNrOffset; textIndex <= lastText; textIndex++)
                                    {
                                        TextKey textKey = tmpKeyListFeldtexte[textIndex];
                                        // v moves before each row, so the first text sits 4.8
                                        // lines down, e.g. 67.2 px with ZeileAbstand 14, and every
                                        // further row 16.8 px lower.
                                        v = (float)((double)v + (double)(ZeileAbstand) * 1.2d);
                                        FeldtextNrOffset = textIndex + 1;
                                        // Text number with four digits at the left margin; the
                                        // language number and text start 40 px to the right.
                                        ModPrintHelper.leftText(e.Graphics, Strings.Format(textKey.TextNr, "0000"), ts, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ts.Height));
                                        // Each line reads number, language number and text.
                                        // ConcatenateObject accepts whatever type the text list
                                        // returns.
                                        ModPrintHelper.leftText(e.Graphics, Conversions.ToString(Operators.ConcatenateObject(textKey.LangNr.ToString() + "  ", GlobalFile.glbProject.FieldTextList[textKey])), ts, blackBrush, new Rectangle((int)Math.Round((double)(left_margin + 40f)), (int)Math.Round((double)v), (int)Math.Round((double)w), ts.Height));
                                        // Counts texts printed over the whole chapter, not per
                                        // page.
                                        AnzahlFeldtexteAct += 1;
                                        fieldTextsOnPage += 1;
                                        // The chapter finishes when every text in the list has
                                        // been printed, even if the key list is longer. The
                                        // per-page limit is checked only when texts remain, so no
                                        // empty trailing page is requested.
                                        if (AnzahlFeldtexteAct >= AnzahlFeldtexte)
                                        {
                                            // Example: 50 texts with MaxAnzahlFeldtexteSeite 40.
                                            // Page 1 prints keys 0 to 39 and breaks the page with
                                            // the offset at 40. Page 2 prints 40 to 49; the count
                                            // then reaches 50 and the loop ends here.
                                            break;
                                        }
                                        else if (fieldTextsOnPage >= MaxAnzahlFeldtexteSeite)
                                        {
                                            e.HasMorePages = true;
                                            fieldTextsOnPage = 0;
                                            return;
                                        }
                                    }
                                    // Both resume values go back to 0 when the chapter ends, ready
                                    // for the next print job.
                                    FeldtextNrOffset = 0;
                                    AnzahlFeldtexteAct = 0;
                                    done = true;
                                }
                                break;
                            }

                        case 6:
                            {
                                // Step 6: communication channels, each with a heading, its
                                // non-empty driver properties and a separator rule, followed by
                                // the two client channels.
                                if (chkKanäle.Checked)
                                {
                                    bool hasRemoteChannels = false;
                                    // Slots 8 and 9 (printed as channels 9 and 10) are the TCP/IP
                                    // and DDE clients. They count as configured when their remote
                                    // name is not blank.
                                    if (Operators.CompareString(GlobalFile.glbProject.RemoteName[8].Trim(), "", false) != 0 || Operators.CompareString(GlobalFile.glbProject.RemoteName[9].Trim(), "", false) != 0)
                                    {
                                        hasRemoteChannels = true;
                                    }
                                    // Chapter title 2.4 lines down. Each channel block then starts
                                    // a further 2.4 lines below the previous y position.
                                    v = (float)((double)top_margin + (double)(2 * ZeileAbstand) * 1.2d);
                                    ModPrintHelper.centerText(e.Graphics, GlobalFile.Language.GetString("*frmChannels"), ts, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ts.Height));

                                    // AnzahlKanäleActBCK is the channel index to resume at. It
                                    // also lets the loop be skipped when all channels were done on
                                    // earlier pages.
                                    if (AnzahlKanäleActBCK < GlobalFile.GetChannelCount())
                                    {
                                        // GetChannelCount is called again for the loop bound; the
                                        // last index is one less than the count.
                                        int lastChannel = GlobalFile.GetChannelCount() - 1;
                                        for (int channel = AnzahlKanäleActBCK; channel <= lastChannel; channel++)
                                        {
                                            // Indexes 8 to 18 are skipped in the generic loop.
                                            // Slots 8 and 9 get their own section below, and the
                                            // rest are never listed.
                                            switch (channel)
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
                                                        break;
                                                    }

                                                default:
                                                    {
                                                        // An error while reading or drawing one channel is
                                                        // dropped and the loop moves on to the next channel
                                                        // index.
                                                        try
                                                        {
                                                            // A channel is printed only when its first Kanal
                                                            // value (the driver number) is above 0, both in the
                                                            // project data and in the Channel object built from
                                                            // it.
                                                            int dranetraNumber = GlobalFile.glbProject.Kanal[channel, 0];
                                                            if (dranetraNumber > 0)
                                                            {
                                                                int itemRow = 0;
                                                                // A fresh property grid per channel, used only to
                                                                // get the wrapper's rows as grid items.
                                                                PropertyGrid channelGrid = new PropertyGrid();
                                                                // ch_type is passed by reference and may be updated
                                                                // by the Channel constructor.
                                                                Channel channelObject = new Channel(channel, ref ch_type);
                                                                // Checked again on the Channel object: a channel
                                                                // with a positive project value but a non-positive
                                                                // dranetraNr prints no heading or properties, yet
                                                                // still gets a separator rule and is counted.
                                                                if (channelObject.dranetraNr > 0)
                                                                {
                                                                    channelGrid.SelectedObject = new ChannelPropertyDescriptorWrapper(channelObject);
                                                                    // Heading "Channel [n] :" with the one-based channel
                                                                    // number and the driver name looked up from
                                                                    // Kanal[channel, 0].
                                                                    v = (float)((double)v + (double)(2 * ZeileAbstand) * 1.2d);
                                                                    ModPrintHelper.Draw4(e.Graphics, GlobalFile.Language.GetString("*Communication_Channel") + "[" + (channel + 1).ToString() + "] :", tm, Channel.DRANETRANumberToName(GlobalFile.glbProject.Kanal[channel, 0]), tm, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand);

                                                                    GridItem channelItem = channelGrid.SelectedGridItem;
                                                                    // Steps up from the selected row to its parent so
                                                                    // that all sibling properties print, not just the
                                                                    // selected one.
                                                                    if (channelItem != null && channelItem.Parent != null)
                                                                    {
                                                                        channelItem = channelItem.Parent;
                                                                    }
                                                                    if (channelItem != null)
                                                                    {
                                                                        // y of the last printed property; 0 means no
                                                                        // property was printed.
                                                                        float itemY = 0f;
                                                                        foreach (GridItem item in channelItem.GridItems)
                                                                        {
                                                                            // Properties with an empty label or empty value are
                                                                            // left out, which keeps unused driver settings off
                                                                            // the page.
                                                                            if (item != null && item.Value != null && item.Value.ToString().Length > 0 && item.Label != null && item.Label.ToString().Length > 0)
                                                                            {
                                                                                itemRow += 1;
                                                                                // Example: with v = 200, ZeileAbstand 14 and the
                                                                                // third printed property, itemY = 200 + 3 × 14 × 1.2
                                                                                // = 250.4.
                                                                                itemY = (float)((double)v + (double)(itemRow * ZeileAbstand) * 1.2d);
                                                                                ModPrintHelper.Draw4(e.Graphics, item.Label + ":", tm, item.Value.ToString(), tm, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)itemY), (int)Math.Round((double)w), ZeileAbstand);
                                                                            }
                                                                        }

                                                                        // itemY stays 0 when no property was printed. In
                                                                        // that case v keeps the heading row.
                                                                        if (itemY > 0f)
                                                                        {
                                                                            v = itemY;
                                                                        }
                                                                    }
                                                                }

                                                                // Channel separators are 1 px solid rules. SolidPen
                                                                // is created per page, so this change does not carry
                                                                // over to other pages.
                                                                SolidPen.Width = 1f;
                                                                // The separator sits 2.4 lines below the block's
                                                                // last row, so the next heading starts another 2.4
                                                                // lines lower.
                                                                v = (float)((double)v + (double)(2 * ZeileAbstand) * 1.2d);
                                                                e.Graphics.DrawLine(SolidPen, left_margin, v, right, v);

                                                                // Counts printed channels over the whole chapter;
                                                                // channels skipped by the switch or the driver test
                                                                // are not counted.
                                                                AnzahlKanäleAct = AnzahlKanäleAct + 1;

                                                                // AnzahlKanäleAct counts printed channels over the
                                                                // whole chapter, so the modulo breaks the page after
                                                                // every MaxAnzahlKanäleSeite channels.
                                                                if (AnzahlKanäleAct % MaxAnzahlKanäleSeite == 0)
                                                                {
                                                                    e.HasMorePages = true;
                                                                    // The next page starts at the channel after this
                                                                    // one. The page-break test is reached only on
                                                                    // channels with a positive driver number.
                                                                    AnzahlKanäleActBCK = channel + 1;
                                                                    return;
                                                                }
                                                            }
                                                        }
                                                        catch (Exception)
                                                        {
                                                        }
                                                        break;
                                                    }
                                            }
                                        }
                                    }

                                    // The two client channels print after the generic list, on
                                    // whatever page that list ends.
                                    if (hasRemoteChannels)
                                    {
                                        // The TCP/IP client block: heading, fault tolerance,
                                        // remote name and port, each 1.2 lines apart, then a
                                        // separator rule.
                                        if (Operators.CompareString(GlobalFile.glbProject.RemoteName[8].Trim(), "", false) != 0)
                                        {
                                            string remoteName = "";
                                            // The stored name may be padded with NUL characters.
                                            // Turning them into spaces lets Trim detect an
                                            // all-padding name as empty.
                                            remoteName = Strings.Replace(GlobalFile.glbProject.RemoteName[8], "\0", " ", 1, -1, CompareMethod.Binary);
                                            if (remoteName.Trim().Length > 0)
                                            {
                                                v = (float)((double)v + (double)(2 * ZeileAbstand) * 1.2d);
                                                // Channel numbers are shown one-based, so slot 8
                                                // prints as [9] and slot 9 as [10].
                                                ModPrintHelper.Draw4(e.Graphics, GlobalFile.Language.GetString("*Communication_Channel") + "[9] :", tm, "TCPIP Client", tm, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand);
                                                v = (float)((double)v + (double)(1 * ZeileAbstand) * 1.2d);
                                                // Kanal[n, 4] is printed as the fault tolerance
                                                // value.
                                                ModPrintHelper.Draw4(e.Graphics, GlobalFile.Language.GetString("*frmChannels_Fehlertoleranz") + ":", tm, GlobalFile.glbProject.Kanal[8, 4].ToString(), tm, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand);
                                                v = (float)((double)v + (double)(1 * ZeileAbstand) * 1.2d);
                                                ModPrintHelper.Draw4(e.Graphics, GlobalFile.Language.GetString("*frmChannels_RemoteName") + ":", tm, remoteName, tm, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand);
                                                v = (float)((double)v + (double)(1 * ZeileAbstand) * 1.2d);
                                                // For the TCP/IP client, RemotePort holds the port.
                                                // For the DDE client the same slot holds the topic.
                                                ModPrintHelper.Draw4(e.Graphics, GlobalFile.Language.GetString("*frmChannels_Port") + ":", tm, GlobalFile.glbProject.RemotePort[8], tm, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand);
                                                v = (float)((double)v + (double)(2 * ZeileAbstand) * 1.2d);
                                                // SolidPen is already at 1 px when a generic channel
                                                // was printed on this page; otherwise this rule uses
                                                // the pen's initial 2 px.
                                                e.Graphics.DrawLine(SolidPen, left_margin, v, right, v);
                                            }
                                        }
                                        // DDE client block with the same layout, but with server
                                        // and topic instead of name and port, and without a
                                        // closing rule.
                                        if (Operators.CompareString(GlobalFile.glbProject.RemoteName[9].Trim(), "", false) != 0)
                                        {
                                            string ddeServer = "";
                                            ddeServer = Strings.Replace(GlobalFile.glbProject.RemoteName[9], "\0", " ", 1, -1, CompareMethod.Binary);
                                            if (ddeServer.Trim().Length > 0)
                                            {
                                                v = (float)((double)v + (double)(2 * ZeileAbstand) * 1.2d);
                                                // Channel 10 on the page is slot 9 in the arrays.
                                                ModPrintHelper.Draw4(e.Graphics, GlobalFile.Language.GetString("*Communication_Channel") + "[10] :", tm, "DDE Client", tm, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand);
                                                v = (float)((double)v + (double)(1 * ZeileAbstand) * 1.2d);
                                                ModPrintHelper.Draw4(e.Graphics, GlobalFile.Language.GetString("*frmChannels_Fehlertoleranz") + ":", tm, GlobalFile.glbProject.Kanal[9, 4].ToString(), tm, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand);
                                                v = (float)((double)v + (double)(1 * ZeileAbstand) * 1.2d);
                                                ModPrintHelper.Draw4(e.Graphics, GlobalFile.Language.GetString("*frmChannels_DDEServer") + ":", tm, ddeServer, tm, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand);
                                                v = (float)((double)v + (double)(1 * ZeileAbstand) * 1.2d);
                                                ModPrintHelper.Draw4(e.Graphics, GlobalFile.Language.GetString("*frmChannels_DDETopic") + ":", tm, GlobalFile.glbProject.RemotePort[9], tm, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand);
                                            }
                                        }
                                    }

                                    // Reached only after the generic loop has run past its last
                                    // channel without a page break.
                                    done = true;
                                }
                                break;
                            }

                        case 7:
                            {
                                if (chkVDF.Checked)
                                {
                                    // Variable table: one row per process variable, in fixed pixel
                                    // columns from 0 to 630 px right of the margin. The heading
                                    // boxes and data boxes must keep the same x offsets to stay
                                    // aligned.
                                    v = (float)((double)top_margin + 2.4d * (double)ZeileAbstand);
                                    // The GR/PV heading is left-aligned in a 35 px box; the other
                                    // headings are centred in boxes whose x offsets match the data
                                    // columns below.
                                    ModPrintHelper.leftText(e.Graphics, "GR/PV", th, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), 35, tm.Height));
                                    ModPrintHelper.centerText(e.Graphics, GlobalFile.Language.GetString("*frmVDFGruppe_GlobalName"), th, blackBrush, new Rectangle((int)Math.Round((double)(left_margin + 35f)), (int)Math.Round((double)v), 220, TextFont.Height));
                                    ModPrintHelper.centerText(e.Graphics, GlobalFile.Language.GetString("*frmVDFGruppe_Variablentyp"), th, blackBrush, new Rectangle((int)Math.Round((double)(left_margin + 250f)), (int)Math.Round((double)v), 60, TextFont.Height));
                                    ModPrintHelper.centerText(e.Graphics, GlobalFile.Language.GetString("*frmVDFGruppe_Koppelkanal"), th, blackBrush, new Rectangle((int)Math.Round((double)(left_margin + 310f)), (int)Math.Round((double)v), 60, TextFont.Height));
                                    ModPrintHelper.centerText(e.Graphics, GlobalFile.Language.GetString("*frmVDFGruppe_Stationsnummer"), th, blackBrush, new Rectangle((int)Math.Round((double)(left_margin + 370f)), (int)Math.Round((double)v), 40, TextFont.Height));
                                    ModPrintHelper.centerText(e.Graphics, GlobalFile.Language.GetString("*frmVDFGruppe_Datenbereich"), th, blackBrush, new Rectangle((int)Math.Round((double)(left_margin + 410f)), (int)Math.Round((double)v), 40, TextFont.Height));
                                    ModPrintHelper.centerText(e.Graphics, GlobalFile.Language.GetString("*frmVDFGruppe_Wortoffset"), th, blackBrush, new Rectangle((int)Math.Round((double)(left_margin + 450f)), (int)Math.Round((double)v), 30, TextFont.Height));
                                    ModPrintHelper.centerText(e.Graphics, GlobalFile.Language.GetString("*frmVDFGruppe_Anzahl"), th, blackBrush, new Rectangle((int)Math.Round((double)(left_margin + 480f)), (int)Math.Round((double)v), 30, TextFont.Height));
                                    ModPrintHelper.centerText(e.Graphics, GlobalFile.Language.GetString("*frmVDFGruppe_Modus"), th, blackBrush, new Rectangle((int)Math.Round((double)(left_margin + 510f)), (int)Math.Round((double)v), 40, TextFont.Height));
                                    ModPrintHelper.centerText(e.Graphics, GlobalFile.Language.GetString("*frmVDFGruppe_Intervall"), th, blackBrush, new Rectangle((int)Math.Round((double)(left_margin + 550f)), (int)Math.Round((double)v), 40, TextFont.Height));
                                    ModPrintHelper.centerText(e.Graphics, GlobalFile.Language.GetString("*frmVDFGruppe_Vorgabe"), th, blackBrush, new Rectangle((int)Math.Round((double)(left_margin + 590f)), (int)Math.Round((double)v), 40, TextFont.Height));

                                    // Heading rule 3.8 lines down, i.e. 53.2 px with ZeileAbstand
                                    // 14, just above the first data row at 4 lines.
                                    v = (float)((double)top_margin + 3.8d * (double)ZeileAbstand);
                                    e.Graphics.DrawLine(DashedPen, left_margin, v, left_margin + w, v);

                                    int lastVdf = VDFList.Count - 1;
                                    // AnzahlVDFAct is the resume index into VDFList; it is 0 on
                                    // the chapter's first page.
                                    for (int vdfIndex = 0 + AnzahlVDFAct; vdfIndex <= lastVdf; vdfIndex++)
                                    {
                                        // VDFList holds boxed PV_Struct values. A null entry
                                        // prints as a default (all-zero) struct, so the loop does
                                        // not stop.
                                        object vdfEntry = VDFList[vdfIndex];
                                        PV_Struct pv;
                                        if (ReferenceEquals(vdfEntry, null))
                                        {
                                            pv = emptyPV;
                                        }
                                        else
                                        {
                                            pv = (PV_Struct)vdfEntry;
                                        }
                                        // The group title is taken from the first entry printed on
                                        // each page. A page that spans two groups shows only the
                                        // first group's name.
                                        if (!vdfHeaderPrinted)
                                        {
                                            v = (float)((double)top_margin + 1.4d * (double)ZeileAbstand);
                                            // The group name is looked up with the entry's GR
                                            // value as the index into GruppenNamen.
                                            ModPrintHelper.leftText(e.Graphics, GlobalFile.Language.GetString("*Communication_VDF") + " " + GlobalFile.glbProject.GruppenNamen[(int)pv.GR], ts, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ts.Height));

                                            vdfHeaderPrinted = true;
                                        }

                                        // Rows step a plain 1.0 line, not 1.2 like most chapters,
                                        // so more variables fit per page. Row 0 sits at 4 lines,
                                        // below the heading rule at 3.8.
                                        v = top_margin + (4 + vdfOnPage) * ZeileAbstand * 1;
                                        // The dotted rule under each row starts 5 px inside the
                                        // margin and runs to the right margin.
                                        e.Graphics.DrawLine(DashedPen, left_margin + 5f, v + ZeileAbstand, left_margin + w, v + ZeileAbstand);
                                        // Group and variable number as "3/12" in the 35 px first
                                        // column.
                                        ModPrintHelper.leftText(e.Graphics, pv.GR.ToString() + "/" + pv.PV.ToString(), th, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), 35, tm.Height));
                                        ModPrintHelper.leftText(e.Graphics, pv.GlobalName, th, blackBrush, new Rectangle((int)Math.Round((double)(left_margin + 35f)), (int)Math.Round((double)v), 220, tm.Height));
                                        // VariablenTyp, Kopplung, Modus and Intervall are used as
                                        // direct indexes into their label arrays, so each must be
                                        // in range of its array.
                                        ModPrintHelper.centerText(e.Graphics, VarTyp_Stringfield[(int)pv.VariablenTyp], th, blackBrush, new Rectangle((int)Math.Round((double)(left_margin + 250f)), (int)Math.Round((double)(v - 1f)), 60, tm.Height + 2));
                                        // Kanal_Stringfield and Modus_Stringfield hold language
                                        // keys that go through GetString, while VarTyp_Stringfield
                                        // and Intervall_Stringfield are printed as they are.
                                        ModPrintHelper.centerText(e.Graphics, GlobalFile.Language.GetString(Kanal_Stringfield[(int)pv.Kopplung]), th, blackBrush, new Rectangle((int)Math.Round((double)(left_margin + 310f)), (int)Math.Round((double)(v - 1f)), 60, tm.Height + 2));
                                        ModPrintHelper.rightText(e.Graphics, pv.StationsNR.ToString(), th, blackBrush, new Rectangle((int)Math.Round((double)(left_margin + 370f)), (int)Math.Round((double)v), 40, tm.Height));
                                        ModPrintHelper.rightText(e.Graphics, pv.DatenBereich.ToString(), th, blackBrush, new Rectangle((int)Math.Round((double)(left_margin + 410f)), (int)Math.Round((double)v), 40, tm.Height));
                                        ModPrintHelper.rightText(e.Graphics, pv.Offset.ToString(), th, blackBrush, new Rectangle((int)Math.Round((double)(left_margin + 450f)), (int)Math.Round((double)v), 30, tm.Height));
                                        ModPrintHelper.rightText(e.Graphics, pv.Anzahl.ToString(), th, blackBrush, new Rectangle((int)Math.Round((double)(left_margin + 480f)), (int)Math.Round((double)v), 30, tm.Height));
                                        // The mode text uses the smallest 7 px font in a 50 px
                                        // box, which is wider than its 40 px heading.
                                        ModPrintHelper.centerText(e.Graphics, GlobalFile.Language.GetString(Modus_Stringfield[(int)pv.Modus]), tf, blackBrush, new Rectangle((int)Math.Round((double)(left_margin + 510f)), (int)Math.Round((double)(v - 1f)), 50, tm.Height + 2));
                                        ModPrintHelper.centerText(e.Graphics, Intervall_Stringfield[(int)pv.Intervall], th, blackBrush, new Rectangle((int)Math.Round((double)(left_margin + 550f)), (int)Math.Round((double)v), 40, tm.Height));
                                        ModPrintHelper.rightText(e.Graphics, pv.Vorgabe.ToString(), th, blackBrush, new Rectangle((int)Math.Round((double)(left_margin + 590f)), (int)Math.Round((double)v), 40, tm.Height));
                                        // AnzahlVDFAct is the overall index across pages;
                                        // vdfOnPage is the row on this page and fixes the row's y
                                        // position.
                                        AnzahlVDFAct = AnzahlVDFAct + 1;
                                        vdfOnPage = vdfOnPage + 1;
                                        // Breaks the page only when entries remain after this one.
                                        // Otherwise a list that exactly fills the page would
                                        // request an empty extra page.
                                        if (vdfOnPage >= MaxAnzahlvdfSeite & vdfIndex < VDFList.Count - 1)
                                        {
                                            e.HasMorePages = true;
                                            return;
                                        }
                                    }
                                    // Resets the resume index so a later job starts at entry 0.
                                    vdfOnPage = 0;
                                    AnzahlVDFAct = 0;
                                    done = true;
                                }
                                break;
                            }

                        case 8:
                            {
                                // Step 8: recipe definition rows, then the recipe folder, storage
                                // format and update option at fixed rows, all on one page.
                                if (chkRezeptur.Checked)
                                {
                                    v = (float)((double)top_margin + (double)(2 * ZeileAbstand) * 1.2d);
                                    ModPrintHelper.centerText(e.Graphics, GlobalFile.Language.GetString("*frmOption_Recept"), ts, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ts.Height));

                                    // Row counter; it also picks the recipe index in each of the
                                    // five Rezept arrays.
                                    int recipeRow = 0;
                                    // Prints MaxDruckSchritte + 1 recipe rows (indexes
                                    // 0..MaxDruckSchritte). The Rezept1..Rezept5 arrays must be at
                                    // least that long.
                                    do
                                    {
                                        // Rows are spaced by the font height times 1.2 rather than
                                        // by ZeileAbstand, so a rounding difference between the
                                        // two can shift rows slightly.
                                        v = (float)((double)top_margin + (double)((4 + recipeRow) * tm.Height) * 1.2d);
                                        // The first four arrays make up the address of recipe row
                                        // n; the fifth is a flag. A flag of 1 adds " +" to the
                                        // address.
                                        string recipeText = new PVADR((int)GlobalFile.glbProject.Rezept1[recipeRow], (int)GlobalFile.glbProject.Rezept2[recipeRow], (int)GlobalFile.glbProject.Rezept3[recipeRow], (int)GlobalFile.glbProject.Rezept4[recipeRow], 0).ToString();
                                        if (GlobalFile.glbProject.Rezept5[recipeRow] == 1)
                                        {
                                            recipeText = recipeText + " +";
                                        }
                                        // Two-digit row number ("01") as the label, with the
                                        // address in the 14 px font and a row height of ts.Height.
                                        ModPrintHelper.Draw4(e.Graphics, Strings.Format(recipeRow + 1, "00"), tm, recipeText, ts, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ts.Height);
                                        // A dotted separator is drawn just above every row whose
                                        // flag is 0. Rows flagged 1 therefore stay grouped with
                                        // the row above them.
                                        if (GlobalFile.glbProject.Rezept5[recipeRow] == 0)
                                        {
                                            // 3.9 + row places the rule 0.1 of a row above the
                                            // row's own text: for row 0 with height 14, 65.52 px
                                            // against 67.2 px.
                                            v = (float)((double)top_margin + (3.9d + recipeRow) * tm.Height * 1.2d);
                                            e.Graphics.DrawLine(DashedPen, left_margin + w / 6f, v, left_margin + w * 4f / 6f, v);
                                        }
                                        recipeRow += 1;
                                    }
                                    while (recipeRow <= MaxDruckSchritte);

                                    // The folder, format and update lines sit at fixed rows 20 to
                                    // 22. This assumes the recipe rows end above row 20.
                                    v = (float)((double)top_margin + (double)(20 * ZeileAbstand) * 1.2d);
                                    // Recipe folder at 20 × 1.2 = 24 lines, i.e. 336 px with
                                    // ZeileAbstand 14.
                                    ModPrintHelper.Draw4(e.Graphics, GlobalFile.Language.GetString("*frmOption_Recept_lblOrdner") + ":", tl, GlobalFile.glbProject.RezeptOrdner.TrimEnd(), tm, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand);

                                    v = (float)((double)top_margin + (double)(21 * ZeileAbstand) * 1.2d);
                                    // Protok8[0] equal to 0 means binary format; every other value
                                    // is shown as database.
                                    if (GlobalFile.glbProject.Protok8[0] == 0)
                                    {
                                        ModPrintHelper.Draw4(e.Graphics, GlobalFile.Language.GetString("*frmOption_Recept_grpFormat") + ":", tl, GlobalFile.Language.GetString("*frmOption_Recept_rdbBinaer"), tm, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand);
                                    }
                                    else
                                    {
                                        ModPrintHelper.Draw4(e.Graphics, GlobalFile.Language.GetString("*frmOption_Recept_grpFormat") + ":", tl, GlobalFile.Language.GetString("*frmOption_Recept_rdbDatenbank"), tm, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand);
                                    }

                                    v = (float)((double)top_margin + (double)(22 * ZeileAbstand) * 1.2d);
                                    // The update option is drawn as a checkbox in a quarter-width
                                    // cell.
                                    ModPrintHelper.DrawBool(e.Graphics, GlobalFile.Language.GetString("*frmOption_Recept_chkAktualisieren"), tl, GlobalFile.glbProject.Rezept_Aktualisieren, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w / (double)4), ZeileAbstand);
                                    done = true;
                                }
                                break;
                            }

                        case 9:
                            {
                                // Step 9: logging settings and a segment table with one checkbox
                                // column per output type.
                                if (chkProtokollierung.Checked)
                                {
                                    v = (float)((double)top_margin + (double)(2 * ZeileAbstand) * 1.2d);
                                    ModPrintHelper.centerText(e.Graphics, GlobalFile.Language.GetString("*frmPrint_chkProtokollierung"), ts, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ts.Height));

                                    // Log control address 4.8 lines down and log folder 6 lines
                                    // down, with Protok6[0] trimmed on both sides.
                                    v = (float)((double)top_margin + (double)(4 * ZeileAbstand) * 1.2d);
                                    ModPrintHelper.Draw4(e.Graphics, GlobalFile.Language.GetString("*frmOption_Prot_lblPVAdr") + ":", tl, GlobalFile.glbProject.ProtokollPV.ToString(), tm, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand);
                                    v = (float)((double)top_margin + (double)(5 * ZeileAbstand) * 1.2d);
                                    ModPrintHelper.Draw4(e.Graphics, GlobalFile.Language.GetString("*frmOption_Prot_lblOrdner") + ":", tl, GlobalFile.glbProject.Protok6[0].Trim(), tm, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ZeileAbstand);

                                    // The logging table uses double line spacing. Its heading sits
                                    // at 8.5 * 2 = 17 lines, the rotated column headings at 18,
                                    // and segment n at (9 + n) * 2 lines.
                                    v = (float)((double)top_margin + 8.5d * (double)ZeileAbstand * 2d);

                                    // The table title starts 40 px in from the left margin and is
                                    // boxed to a sixth of the width.
                                    int columnX = (int)Math.Round((double)(left_margin + 40f));
                                    ModPrintHelper.leftText(e.Graphics, GlobalFile.Language.GetString("*frmOption_Prot_PROZESSBILD"), ts, blackBrush, new Rectangle(columnX, (int)Math.Round((double)v), (int)Math.Round((double)(w / 6f)), ZeileAbstand));

                                    // The rotated column headings are anchored at 18 lines (9 ×
                                    // 2), e.g. 252 px with ZeileAbstand 14.
                                    v = top_margin + 9 * ZeileAbstand * 2;
                                    columnX = (int)Math.Round((double)(left_margin + 5f));
                                    // Column headings are rotated -90° so the narrow checkbox
                                    // columns, 30 px apart, can carry long labels.
                                    ModPrintHelper.rotateText(e.Graphics, GlobalFile.Language.GetString("*ProtokollSegment"), -90, tl, columnX, (int)Math.Round((double)v));
                                    columnX = (int)Math.Round((double)(left_margin + 350f));
                                    ModPrintHelper.rotateText(e.Graphics, GlobalFile.Language.GetString("*frmOption_Prot_chkASCII"), -90, tl, columnX, (int)Math.Round((double)v));
                                    columnX = (int)Math.Round((double)(left_margin + 380f));
                                    ModPrintHelper.rotateText(e.Graphics, GlobalFile.Language.GetString("*frmOption_Prot_chkMDB"), -90, tl, columnX, (int)Math.Round((double)v));
                                    columnX = (int)Math.Round((double)(left_margin + 410f));
                                    ModPrintHelper.rotateText(e.Graphics, GlobalFile.Language.GetString("*frmOption_Prot_chkCSV"), -90, tl, columnX, (int)Math.Round((double)v));
                                    columnX = (int)Math.Round((double)(left_margin + 440f));
                                    ModPrintHelper.rotateText(e.Graphics, GlobalFile.Language.GetString("*frmOption_Prot_chkPrinter"), -90, tl, columnX, (int)Math.Round((double)v));
                                    columnX = (int)Math.Round((double)(left_margin + 470f));
                                    ModPrintHelper.rotateText(e.Graphics, GlobalFile.Language.GetString("*frmOption_Prot_chkUpdate"), -90, tl, columnX, (int)Math.Round((double)v));
                                    columnX = (int)Math.Round((double)(left_margin + 500f));
                                    ModPrintHelper.rotateText(e.Graphics, GlobalFile.Language.GetString("*frmOption_Prot_chkMGD"), -90, tl, columnX, (int)Math.Round((double)v));
                                    // One row per logging segment, MaxDruckSchritte + 1 rows in
                                    // all.
                                    int segment = 0;
                                    do
                                    {
                                        // Segment rows are two lines apart. Segment 0 has the same
                                        // y as the heading anchor; with ZeileAbstand 14 segment 1
                                        // is at 280 px.
                                        v = top_margin + (9 + segment) * ZeileAbstand * 2;
                                        columnX = (int)Math.Round((double)left_margin);
                                        // Two-digit segment number ("01") at the left margin; the
                                        // picture text starts 20 px further in, in a box one third
                                        // of the width wide.
                                        ModPrintHelper.leftText(e.Graphics, Strings.Format(segment + 1, "00"), tm, blackBrush, new Rectangle(columnX, (int)Math.Round((double)v), (int)Math.Round((double)(w / 6f)), ZeileAbstand));

                                        columnX = (int)Math.Round((double)(left_margin + 20f));
                                        // Protok1 holds the picture number of the segment. It
                                        // indexes BildNamen directly, with no -1, unlike step 3.
                                        int segmentPicture = GlobalFile.glbProject.Protok1[segment];
                                        ModPrintHelper.leftText(e.Graphics, GlobalFile.Language.GetString("*Picture_Generell") + skip + Strings.Format(segmentPicture, "0000") + skip + GlobalFile.glbProject.BildNamen[segmentPicture].Trim(), tm, blackBrush, new Rectangle(columnX, (int)Math.Round((double)v), (int)Math.Round((double)(w / 3f)), ZeileAbstand));

                                        columnX = (int)Math.Round((double)(left_margin + 350f));
                                        // Each column reads a different Protok5 word, with bit
                                        // number segment + 1. The order in the word array (0, 1,
                                        // 4, 2, 3, 5) differs from the order of the columns, so
                                        // each x position must stay paired with its index.
                                        // DrawCheckBox receives -1 for set and 0 for clear.
                                        ModPrintHelper.DrawCheckBox(e.Graphics, -((ModPrintHelper.getBit(GlobalFile.glbProject.Protok5[0], (short)(segment + 1)) ? 1 : 0)), columnX, (int)Math.Round((double)v), ZeileAbstand, ZeileAbstand);

                                        columnX = (int)Math.Round((double)(left_margin + 380f));
                                        ModPrintHelper.DrawCheckBox(e.Graphics, -((ModPrintHelper.getBit(GlobalFile.glbProject.Protok5[1], (short)(segment + 1)) ? 1 : 0)), columnX, (int)Math.Round((double)v), ZeileAbstand, ZeileAbstand);

                                        columnX = (int)Math.Round((double)(left_margin + 410f));
                                        ModPrintHelper.DrawCheckBox(e.Graphics, -((ModPrintHelper.getBit(GlobalFile.glbProject.Protok5[4], (short)(segment + 1)) ? 1 : 0)), columnX, (int)Math.Round((double)v), ZeileAbstand, ZeileAbstand);
                                        columnX = (int)Math.Round((double)(left_margin + 440f));
                                        ModPrintHelper.DrawCheckBox(e.Graphics, -((ModPrintHelper.getBit(GlobalFile.glbProject.Protok5[2], (short)(segment + 1)) ? 1 : 0)), columnX, (int)Math.Round((double)v), ZeileAbstand, ZeileAbstand);
                                        columnX = (int)Math.Round((double)(left_margin + 470f));
                                        ModPrintHelper.DrawCheckBox(e.Graphics, -((ModPrintHelper.getBit(GlobalFile.glbProject.Protok5[3], (short)(segment + 1)) ? 1 : 0)), columnX, (int)Math.Round((double)v), ZeileAbstand, ZeileAbstand);
                                        columnX = (int)Math.Round((double)(left_margin + 500f));
                                        ModPrintHelper.DrawCheckBox(e.Graphics, -((ModPrintHelper.getBit(GlobalFile.glbProject.Protok5[5], (short)(segment + 1)) ? 1 : 0)), columnX, (int)Math.Round((double)v), ZeileAbstand, ZeileAbstand);
                                        // The loop prints MaxDruckSchritte + 1 segments, so
                                        // Protok1 must have at least that many entries.
                                        segment += 1;
                                    }
                                    while (segment <= MaxDruckSchritte);
                                    done = true;
                                }
                                break;
                            }

                        case 10:
                            {
                                // Step 10: alarm system settings and then the alarm texts.
                                if (chkMeldungen.Checked)
                                {
                                    // The alarm chapter takes at least two pages: sub-step 0
                                    // prints the settings, and every later sub-step prints the
                                    // alarm texts with their own pagination.
                                    switch (DruckSchritt_SUB)
                                    {
                                        case 0:
                                            {
                                                // Settings page: title 2.4 lines down, the alarm
                                                // folder at 4.8 lines, three logging options at 6,
                                                // 7.2 and 8.4 lines, and the folder row again at 12
                                                // lines.
                                                v = (float)((double)top_margin + (double)(2 * ZeileAbstand) * 1.2d);
                                                ModPrintHelper.centerText(e.Graphics, GlobalFile.Language.GetString("*frmOption_MeldeSystem"), ts, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ts.Height));

                                                v = (float)((double)top_margin + (double)(4 * ZeileAbstand) * 1.2d);
                                                ModPrintHelper.Draw4(e.Graphics, GlobalFile.Language.GetString("*frmOption_MeldeSystem_lblMeldeOrdner") + ":", tm, GlobalFile.glbProject.Meldeordner, ts, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ts.Height);
                                                v = (float)((double)top_margin + (double)(5 * ZeileAbstand) * 1.2d);
                                                // MeldeProtoDatei is a flag word. Bit 1 is the ASCII
                                                // file and bit 2 is MGD. The masked value (0, 1 or
                                                // 2) is passed on as it is.
                                                ModPrintHelper.DrawBool(e.Graphics, GlobalFile.Language.GetString("*frmOption_MeldeSystem_lblProt") + " " + GlobalFile.Language.GetString("*frmOption_MeldeSystem_chkASCII"), tl, GlobalFile.glbProject.MeldeProtoDatei & 1, (int)Math.Round((double)(left_margin + w / (double)4)), (int)Math.Round((double)v), (int)Math.Round((double)w / (double)4), ZeileAbstand);
                                                v = (float)((double)top_margin + (double)(6 * ZeileAbstand) * 1.2d);
                                                // The printer option is passed through unmasked,
                                                // unlike the two file options next to it.
                                                ModPrintHelper.DrawBool(e.Graphics, GlobalFile.Language.GetString("*frmOption_MeldeSystem_lblProt") + " " + GlobalFile.Language.GetString("*frmOption_MeldeSystem_chkPrinter"), tl, GlobalFile.glbProject.MeldeProtoDrucker, (int)Math.Round((double)(left_margin + w / (double)4)), (int)Math.Round((double)v), (int)Math.Round((double)w / (double)4), ZeileAbstand);
                                                v = (float)((double)top_margin + (double)(7 * ZeileAbstand) * 1.2d);
                                                // The mask yields 0 or 2, which DrawBool receives as
                                                // it is.
                                                ModPrintHelper.DrawBool(e.Graphics, GlobalFile.Language.GetString("*frmOption_MeldeSystem_lblProt") + " " + GlobalFile.Language.GetString("*frmOption_MeldeSystem_chkMGD"), tl, GlobalFile.glbProject.MeldeProtoDatei & 2, (int)Math.Round((double)(left_margin + w / (double)4)), (int)Math.Round((double)v), (int)Math.Round((double)w / (double)4), ZeileAbstand);

                                                v = (float)((double)top_margin + (double)(10 * ZeileAbstand) * 1.2d);
                                                ModPrintHelper.Draw4(e.Graphics, GlobalFile.Language.GetString("*frmOption_MeldeSystem_lblMeldeOrdner") + ":", tm, GlobalFile.glbProject.Meldeordner, ts, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ts.Height);

                                                // The next call of this chapter takes the default
                                                // branch and prints the texts.
                                                DruckSchritt_SUB = 1;
                                                // AnfangMeldetexte is reset here, but the text loop
                                                // below resumes from MeldungenNrOffset.
                                                AnfangMeldetexte = 0;
                                                e.HasMorePages = true;
                                                return;
                                            }

                                        default:
                                            {
                                                v = (float)((double)top_margin + (double)(2 * ZeileAbstand) * 1.2d);
                                                ModPrintHelper.centerText(e.Graphics, GlobalFile.Language.GetString("*frmOption_MeldeSystem_btnMeldetexte"), ts, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ts.Height));

                                                v = (float)((double)top_margin + (double)(3 * ZeileAbstand) * 1.2d);
                                                // The chapter's end count comes from the text list,
                                                // as in step 5; the loop walks tmpKeyListMeldungen.
                                                AnzahlMeldetexte = GlobalFile.glbProject.NotificationTextList.Count;

                                                int lastNotification = tmpKeyListMeldungen.Count - 1;
                                                // Same pagination as the field texts: the resume
                                                // offset moves past each entry before drawing, and
                                                // the chapter ends once every notification text has
                                                // been printed.
                                                for (int notificationIndex = MeldungenNrOffset; notificationIndex <= lastNotification; notificationIndex++)
                                                {
                                                    TextKey textKey = tmpKeyListMeldungen[notificationIndex];
                                                    v = (float)((double)v + (double)(ZeileAbstand) * 1.2d);
                                                    // The resume offset moves past the entry before it
                                                    // is drawn, so an interrupted page never prints the
                                                    // same entry twice.
                                                    MeldungenNrOffset = notificationIndex + 1;
                                                    ModPrintHelper.leftText(e.Graphics, Strings.Format(textKey.TextNr, "0000"), ts, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ts.Height));
                                                    ModPrintHelper.leftText(e.Graphics, Conversions.ToString(Operators.ConcatenateObject(textKey.LangNr.ToString() + "  ", GlobalFile.glbProject.NotificationTextList[textKey])), ts, blackBrush, new Rectangle((int)Math.Round((double)(left_margin + 40f)), (int)Math.Round((double)v), (int)Math.Round((double)w), ts.Height));
                                                    AnzahlMeldetexteAct += 1;
                                                    notificationsOnPage += 1;
                                                    // Example: 25 alarm texts with 20 per page print as
                                                    // 20 on the first text page and 5 on the next, after
                                                    // which the offsets are reset and the chapter ends.
                                                    if (AnzahlMeldetexteAct >= AnzahlMeldetexte)
                                                    {
                                                        break;
                                                    }
                                                    else if (notificationsOnPage >= MaxAnzahlMeldetexteSeite)
                                                    {
                                                        e.HasMorePages = true;
                                                        notificationsOnPage = 0;
                                                        return;
                                                    }
                                                }
                                                // Clears the text offset and count for the next job.
                                                MeldungenNrOffset = 0;
                                                AnzahlMeldetexteAct = 0;
                                                done = true;
                                                break;
                                            }
                                    }
                                }
                                break;
                            }

                        case 11:
                            {
                                // Step 11: info texts, paginated like the field texts in step 5,
                                // with their own offset, counter and per-page limit.
                                if (chkInfotexte.Checked)
                                {
                                    v = (float)((double)top_margin + (double)(2 * ZeileAbstand) * 1.2d);
                                    ModPrintHelper.centerText(e.Graphics, GlobalFile.Language.GetString("*frmInfoTexte"), ts, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ts.Height));

                                    v = (float)((double)top_margin + (double)(3 * ZeileAbstand) * 1.2d);
                                    // Total taken from InfoTextList; the loop walks
                                    // tmpKeyListInfotexte.
                                    AnzahlInfotexte = GlobalFile.glbProject.InfoTextList.Count;

                                    int lastInfoText = tmpKeyListInfotexte.Count - 1;
                                    for (int infoIndex = InfotextNrOffset; infoIndex <= lastInfoText; infoIndex++)
                                    {
                                        TextKey textKey = tmpKeyListInfotexte[infoIndex];
                                        v = (float)((double)v + (double)(ZeileAbstand) * 1.2d);
                                        // Resume point set before drawing, so the next page starts
                                        // after this entry.
                                        InfotextNrOffset = infoIndex + 1;
                                        ModPrintHelper.leftText(e.Graphics, Strings.Format(textKey.TextNr, "0000"), ts, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ts.Height));
                                        ModPrintHelper.leftText(e.Graphics, Conversions.ToString(Operators.ConcatenateObject(textKey.LangNr.ToString() + "  ", GlobalFile.glbProject.InfoTextList[textKey])), ts, blackBrush, new Rectangle((int)Math.Round((double)(left_margin + 40f)), (int)Math.Round((double)v), (int)Math.Round((double)w), ts.Height));
                                        AnzahlInfotexteAct = AnzahlInfotexteAct + 1;
                                        infoTextsOnPage = infoTextsOnPage + 1;
                                        // All info texts printed: the loop ends and the cursors
                                        // are reset below.
                                        if (AnzahlInfotexteAct >= AnzahlInfotexte)
                                        {
                                            break;
                                        }
                                        else if (infoTextsOnPage >= MaxAnzahlInfotexteSeite)
                                        {
                                            e.HasMorePages = true;
                                            infoTextsOnPage = 0;
                                            return;
                                        }
                                    }
                                    // Both resume values go back to 0 when the chapter ends.
                                    InfotextNrOffset = 0;
                                    AnzahlInfotexteAct = 0;
                                    done = true;
                                }
                                break;
                            }

                        case 12:
                            {
                                // Step 12: web remote settings on one page: language, start
                                // picture, server, ports, input permission and the list of web
                                // pictures.
                                if (chkHTML.Checked)
                                {
                                    v = (float)((double)top_margin + (double)(2 * ZeileAbstand) * 1.2d);
                                    ModPrintHelper.centerText(e.Graphics, GlobalFile.Language.GetString("*frmOption_HTML"), ts, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ts.Height));

                                    v = (float)((double)top_margin + (double)(4 * ZeileAbstand) * 1.2d);
                                    // Value reads as the language label followed by the number,
                                    // e.g. "Language 2".
                                    ModPrintHelper.Draw4(e.Graphics, GlobalFile.Language.GetString("*Language") + ":", tm, GlobalFile.Language.GetString("*Language") + " " + GlobalFile.glbProject.webRemoteSettings.language.ToString(), ts, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ts.Height);
                                    v = (float)((double)top_margin + (double)(5 * ZeileAbstand) * 1.2d);
                                    // initialPicture is one-based, hence the -1 on the name
                                    // lookup. Values outside 1..Length - 1 print nothing on this
                                    // row.
                                    if (GlobalFile.glbProject.webRemoteSettings.initialPicture > 0 && GlobalFile.glbProject.webRemoteSettings.initialPicture < GlobalFile.glbProject.BildNamen.Length)
                                    {
                                        // Example: initialPicture 5 prints "0005" followed by
                                        // BildNamen[4].
                                        ModPrintHelper.Draw4(e.Graphics, GlobalFile.Language.GetString("*Project_Properties_Startbild") + ":", tm, Strings.Format(GlobalFile.glbProject.webRemoteSettings.initialPicture, "0000") + skip + GlobalFile.glbProject.BildNamen[GlobalFile.glbProject.webRemoteSettings.initialPicture - 1], ts, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ts.Height);
                                    }
                                    v = (float)((double)top_margin + (double)(7 * ZeileAbstand) * 1.2d);
                                    // The server and port labels are printed without a colon,
                                    // unlike the other rows.
                                    ModPrintHelper.Draw4(e.Graphics, GlobalFile.Language.GetString("*frmOption_HTML_lblWSServer"), tm, GlobalFile.glbProject.webRemoteSettings.wsServer, ts, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ts.Height);
                                    v = (float)((double)top_margin + (double)(8 * ZeileAbstand) * 1.2d);
                                    ModPrintHelper.Draw4(e.Graphics, GlobalFile.Language.GetString("*frmOption_HTML_lblWSPort"), tm, Conversions.ToString(GlobalFile.glbProject.webRemoteSettings.wsPort), ts, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ts.Height);
                                    v = (float)((double)top_margin + (double)(9 * ZeileAbstand) * 1.2d);
                                    ModPrintHelper.Draw4(e.Graphics, GlobalFile.Language.GetString("*frmOption_HTML_lblHTTPPort"), tm, Conversions.ToString(GlobalFile.glbProject.webRemoteSettings.httpPort), ts, blackBrush, (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ts.Height);
                                    v = (float)((double)top_margin + (double)(11 * ZeileAbstand) * 1.2d);
                                    // DrawBool receives -1 for true and 0 for false.
                                    ModPrintHelper.DrawBool(e.Graphics, GlobalFile.Language.GetString("*frmOption_HTML_chkServer"), tl, -((GlobalFile.glbProject.webRemoteSettings.allowInput ? 1 : 0)), (int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w / (double)4), ZeileAbstand);
                                    AnzahlBilderHTML = 0;
                                    // A null picture list counts as zero pictures.
                                    if (GlobalFile.glbProject.webRemoteSettings.pictures != null)
                                        AnzahlBilderHTML = GlobalFile.glbProject.webRemoteSettings.pictures.Count;
                                    // The web picture list is printed only when it has 20 entries
                                    // or fewer. Longer lists print none, and the count is only
                                    // reduced by 20.
                                    if (AnzahlBilderHTML <= 20)
                                    {
                                        int lastPicture = AnzahlBilderHTML - 1;
                                        // An empty list gives lastPicture -1, so the loop does not
                                        // run.
                                        for (int pictureIndex = 0; pictureIndex <= lastPicture; pictureIndex++)
                                        {
                                            htmlRow = htmlRow + 1;
                                            // Picture rows start at 14 * 1.2 lines, below the
                                            // input checkbox at row 11.
                                            v = (float)((double)top_margin + (double)((13 + htmlRow) * ZeileAbstand) * 1.2d);

                                            // The picture number is printed with four digits; the
                                            // name starts 40 px further right.
                                            ModPrintHelper.leftText(e.Graphics, Strings.Format(GlobalFile.glbProject.webRemoteSettings.pictures[pictureIndex], "0000"), ts, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ts.Height));
                                            // Entries are one-based picture numbers. Out-of-range
                                            // numbers print without a name instead of failing.
                                            if (GlobalFile.glbProject.webRemoteSettings.pictures[pictureIndex] > 0 && GlobalFile.glbProject.webRemoteSettings.pictures[pictureIndex] < GlobalFile.glbProject.BildNamen.Length)
                                            {
                                                ModPrintHelper.leftText(e.Graphics, GlobalFile.glbProject.BildNamen[GlobalFile.glbProject.webRemoteSettings.pictures[pictureIndex] - 1].Trim(), ts, blackBrush, new Rectangle((int)Math.Round((double)(left_margin + 40f)), (int)Math.Round((double)v), (int)Math.Round((double)w), ts.Height));
                                            }
                                        }
                                    }
                                    else
                                    {
                                        AnzahlBilderHTML -= 20;
                                    }
                                    // Ends the chapter on this page in both branches.
                                    done = true;
                                }
                                break;
                            }

                        case 13:
                            {
                                // Step 13: the name list, one row per entry with its variable
                                // address and name, paginated by AnfangNameList.
                                if (chkNamelist.Checked)
                                {
                                    v = (float)((double)top_margin + (double)(2 * ZeileAbstand) * 1.2d);
                                    ModPrintHelper.centerText(e.Graphics, GlobalFile.Language.GetString("*frmVDFGruppe_NameList"), ts, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ts.Height));
                                    // "VDF" heading 30 px in from the margin on the same row as
                                    // the centred title.
                                    ModPrintHelper.leftText(e.Graphics, "VDF", ts, blackBrush, new Rectangle((int)Math.Round((double)(left_margin + 30f)), (int)Math.Round((double)v), (int)Math.Round((double)w), ts.Height));

                                    v = (float)((double)top_margin + (double)(3 * ZeileAbstand) * 1.2d);
                                    int lastName = NameList.Count - 1;
                                    // AnfangNameList is the resume index, moved past each entry
                                    // once it has been drawn.
                                    for (int nameIndex = 0 + AnfangNameList; nameIndex <= lastName; nameIndex++)
                                    {
                                        // Advances before drawing, so the first entry sits 4.8
                                        // lines down.
                                        v = (float)((double)v + (double)(ZeileAbstand) * 1.2d);
                                        object nameEntry = NameList[nameIndex];
                                        NamelistvdfStruct nameItem;
                                        // A null entry prints as a default (all-zero) struct.
                                        if (ReferenceEquals(nameEntry, null))
                                        {
                                            nameItem = emptyName;
                                        }
                                        else
                                        {
                                            nameItem = (NamelistvdfStruct)nameEntry;
                                        }
                                        // The address is printed as group/PV/offset/count with
                                        // fixed widths. For example 1, 5, 0, 16 gives
                                        // "001/005/00/16".
                                        string vdfText = Strings.Format(nameItem.VDF.Gruppe, "000");
                                        vdfText = vdfText + "/" + Strings.Format(nameItem.VDF.PV, "000");
                                        vdfText = vdfText + "/" + Strings.Format(nameItem.VDF.Offset, "00");
                                        vdfText = vdfText + "/" + Strings.Format(nameItem.VDF.anzahl, "00");
                                        ModPrintHelper.leftText(e.Graphics, vdfText, ts, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ts.Height));
                                        // The name starts 100 px in from the margin, next to the
                                        // 13-character address.
                                        ModPrintHelper.leftText(e.Graphics, nameItem.Name, ts, blackBrush, new Rectangle((int)Math.Round((double)(left_margin + 100f)), (int)Math.Round((double)v), (int)Math.Round((double)w), ts.Height));

                                        namesOnPage = namesOnPage + 1;
                                        // Resume point for the next page: the entry after the one
                                        // just drawn.
                                        AnfangNameList = nameIndex + 1;
                                        // Breaks the page as soon as it holds
                                        // MaxAnzahlNamelistSeite entries, whether or not more
                                        // entries follow.
                                        if (namesOnPage >= MaxAnzahlNamelistSeite)
                                        {
                                            e.HasMorePages = true;
                                            return;
                                        }
                                    }

                                    done = true;
                                }
                                break;
                            }

                        case 14:
                            {
                                // Step 14: each script file in the project folder with its trigger
                                // and timeout, read from the file's numbered lines.
                                if (chkScript.Checked)
                                {
                                    v = (float)((double)top_margin + (double)(2 * ZeileAbstand) * 1.2d);
                                    ModPrintHelper.centerText(e.Graphics, "Script", ts, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ts.Height));

                                    // Lists every *.sci file in the project folder on a single
                                    // page. There is no page break, so a long list runs past the
                                    // footer.
                                    DirectoryInfo projectDirectory = new DirectoryInfo(GlobalFile.glbProject.Path);
                                    // GetFiles with the *.sci pattern lists only files directly in
                                    // the project folder, not in subfolders.
                                    FileInfo[] scriptFiles = projectDirectory.GetFiles("*.sci");
                                    for (int fileIndex = 0; fileIndex < scriptFiles.Length; fileIndex++)
                                    {
                                        FileInfo scriptFile = scriptFiles[fileIndex];
                                        scriptRow = scriptRow + 1;
                                        // Script rows use a 1.25 factor instead of the usual 1.2.
                                        v = (float)((double)top_margin + (double)((3 + scriptRow) * ZeileAbstand) * 1.25d);
                                        string scriptLine = scriptFile.Name;
                                        // A dotted rule 1 px above each script row separates it
                                        // from the one before.
                                        e.Graphics.DrawLine(DashedPen, left_margin, v - 1f, left_margin + w, v - 1f);
                                        ModPrintHelper.leftText(e.Graphics, scriptLine, ts, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ts.Height));
                                        // Opened per script file and closed after the whole file
                                        // has been read.
                                        StreamReader reader = new StreamReader(scriptFile.FullName);
                                        int lineNr = 0;
                                        string triggerText = "";
                                        string triggerAddress = "";
                                        string timeoutText = "";
                                        // Expected file layout, by line number: 2 = timeout in ms,
                                        // 3 to 5 = the three parts of the trigger address, 6 = "0"
                                        // for address-triggered, anything else for cyclic. Blank
                                        // lines are skipped but still counted, so they do not
                                        // shift later lines.
                                        while (!reader.EndOfStream)
                                        {
                                            scriptLine = reader.ReadLine();
                                            lineNr = lineNr + 1;
                                            // Blank lines are skipped before the switch but were
                                            // already counted above.
                                            if (Operators.CompareString(scriptLine.Trim(), "", false) != 0)
                                            {
                                                switch (lineNr)
                                                {
                                                    case 2:
                                                        {
                                                            // Converts milliseconds to seconds with two
                                                            // decimals: "2500" prints as "TO=2.50 sec". A
                                                            // non-numeric line throws and ends the page through
                                                            // the outer catch.
                                                            timeoutText = "TO=" + Strings.Format(Conversions.ToInteger(scriptLine) / (double)1000, "0.00") + " sec";
                                                            break;
                                                        }

                                                    case 3:
                                                        {
                                                            triggerAddress = scriptLine;
                                                            break;
                                                        }

                                                    case 4:
                                                        {
                                                            triggerAddress = triggerAddress + "/" + scriptLine;
                                                            break;
                                                        }

                                                    case 5:
                                                        {
                                                            // "/1" is appended as a fixed fourth part of the
                                                            // trigger address.
                                                            triggerAddress = triggerAddress + "/" + scriptLine + "/1";
                                                            break;
                                                        }

                                                    case 6:
                                                        {
                                                            // Exact comparison with "0": a line such as " 0"
                                                            // counts as cyclic because the text is not trimmed
                                                            // here.
                                                            if (Operators.CompareString(scriptLine, "0", false) == 0)
                                                            {
                                                                triggerText = triggerText + triggerAddress;
                                                            }
                                                            else
                                                            {
                                                                triggerText = triggerText + "zyklisch";
                                                            }
                                                            break;
                                                        }
                                                }
                                            }
                                        }
                                        reader.Close();
                                        reader = null;
                                        // Trigger and timeout go into the right half of the row,
                                        // e.g. "1/20/3/1  TO=2.50 sec" next to the file name.
                                        ModPrintHelper.leftText(e.Graphics, triggerText + skip + skip + timeoutText, ts, blackBrush, new Rectangle((int)Math.Round((double)(left_margin + w / 2f)), (int)Math.Round((double)v), (int)Math.Round((double)(w / 2f)), ts.Height));
                                    }
                                    done = true;
                                }
                                break;
                            }

                        case 15:
                            {
                                try
                                {
                                    if (chkFB.Checked)
                                    {
                                        // Prints one function block per page. fbPageIndex is the
                                        // position of the block to print in this call, kept
                                        // between pages; the foreach only walks forward to that
                                        // position.
                                        int fbIndex = 0;
                                        // Walks the list from the start on every page and draws
                                        // only the entry whose position equals fbPageIndex.
                                        foreach (object fbEntry in GlobalFile.GLB_FB_LIST)
                                        {
                                            structFB blk;
                                            // A null entry prints as a default (all-zero) struct.
                                            if (ReferenceEquals(fbEntry, null))
                                            {
                                                blk = emptyFB;
                                            }
                                            else
                                            {
                                                blk = (structFB)fbEntry;
                                            }
                                            if (fbIndex == fbPageIndex)
                                            {
                                                v = (float)((double)top_margin + (double)(2 * ZeileAbstand) * 1.2d);
                                                // Heading "FB-NR <n> , <description>" on the left
                                                // with the block type right-aligned on the same row.
                                                ModPrintHelper.leftText(e.Graphics, "FB-NR " + blk.NR.ToString() + " , " + blk.Description_Private, ts, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), 20));
                                                ModPrintHelper.rightText(e.Graphics, blk.Typ, ts, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)v), (int)Math.Round((double)w), ts.Height));
                                                string triggerText = "";
                                                try
                                                {
                                                    // A Trigger_MUST of -1 means no forced trigger, so
                                                    // the block's own Trigger is shown. Any other value
                                                    // overrides it.
                                                    if (blk.Trigger_MUST == -1)
                                                    {
                                                        triggerText = triggerText + GetTriggerStringforIndex(blk.Trigger);
                                                    }
                                                    else
                                                    {
                                                        triggerText = triggerText + GetTriggerStringforIndex(blk.Trigger_MUST);
                                                    }
                                                    // Only the PV-based trigger kinds add their
                                                    // condition variable and edge or level text. Errors
                                                    // here leave the trigger text incomplete but do not
                                                    // stop the page.
                                                    switch (blk.Trigger)
                                                    {
                                                        case (int)FBTrigger.PV_1:
                                                        case (int)FBTrigger.PV_0_1:
                                                        case (int)FBTrigger.PV_1_0:
                                                            {
                                                                // Example: a PV_1 trigger with condition text X ends
                                                                // as "<trigger name> , X = 1".
                                                                triggerText = triggerText + " , " + blk.Trigger_Bedingung;
                                                                switch (blk.Trigger)
                                                                {
                                                                    case (int)FBTrigger.PV_1:
                                                                        {
                                                                            triggerText = triggerText + " = 1";
                                                                            break;
                                                                        }

                                                                    case (int)FBTrigger.PV_0_1:
                                                                        {
                                                                            triggerText = triggerText + "0 -> 1";
                                                                            break;
                                                                        }

                                                                    case (int)FBTrigger.PV_1_0:
                                                                        {
                                                                            triggerText = triggerText + "1 -> 0";
                                                                            break;
                                                                        }
                                                                }

                                                                break;
                                                            }
                                                    }
                                                }
                                                catch (Exception)
                                                {
                                                }
                                                ModPrintHelper.leftText(e.Graphics, GlobalFile.Language.GetString("*FB_TRIGGER") + ": " + triggerText, ts, blackBrush, new Rectangle((int)Math.Round((double)left_margin), (int)Math.Round((double)(v + 20f)), (int)Math.Round((double)w), 20));

                                                int frameWidth = (int)Math.Round((double)w);
                                                // Frame height runs from the current y to 10 px
                                                // above the end of the printable height.
                                                int frameHeight = (int)Math.Round((double)(pageHeight - v - 10f));

                                                // The block box is tall enough for whichever side
                                                // has more parameters.
                                                int parameterCount = blk.In_ParameterLength;
                                                if (blk.Out_ParameterLength > parameterCount)
                                                {
                                                    parameterCount = blk.Out_ParameterLength;
                                                }
                                                // Vertical space per parameter row; the input and
                                                // output rows use the same pitch so their wires line
                                                // up.
                                                int rowHeight = 45;
                                                int frameLeft = 90;
                                                // The frame position is absolute (x = 90, y = 140)
                                                // rather than relative to the margins.
                                                Rectangle frame = new Rectangle(frameLeft, 140, frameWidth, frameHeight);
                                                int sixth = frame.Width / 6;
                                                // The box starts two sixths into the frame and is
                                                // 2.5 sixths wide, with 45 px per parameter row plus
                                                // 60. Example: a 600 px frame gives sixth 100, box x
                                                // = 290 and width 250; three parameters give height
                                                // 195.
                                                Rectangle box = new Rectangle(frame.Left + sixth * 2, frame.Top + 60, (int)Math.Round(sixth * 2.5d), 60 + parameterCount * rowHeight);

                                                // Black is filled 2 px larger on every side, then
                                                // covered in white, which leaves a 2 px border.
                                                e.Graphics.FillRectangle(Brushes.Black, new Rectangle(box.Left - 2, box.Top - 2, box.Width + 4, box.Height + 4));
                                                e.Graphics.FillRectangle(Brushes.White, new Rectangle(box.Left, box.Top, box.Width, box.Height));
                                                // The block description is centred in a 20 px strip
                                                // 25 px above the box.
                                                ModPrintHelper.centerText(e.Graphics, blk.Description, ts, blackBrush, new Rectangle(box.Left, box.Top - 25, box.Width, 20));

                                                // Parameter rows start 10 px inside the box. Row p
                                                // has its text at rowTop + 20 + 45p and its wire at
                                                // rowTop + 30 + 45p; with box.Top 200, row 1 text is
                                                // at 275.
                                                int rowTop = box.Top + 10;
                                                // Size 14 in the Font constructor's default unit
                                                // (points), unlike the pixel fonts above.
                                                Font italicFont = new Font("Times new Roman", 14f, FontStyle.Italic);

                                                ModPrintHelper.leftText(e.Graphics, "IN:", italicFont, Brushes.Black, new RectangleF(box.Left + 5, box.Top + 2, 50f, 20f));
                                                ModPrintHelper.rightText(e.Graphics, "OUT:", italicFont, Brushes.Black, new RectangleF(box.Left + box.Width - 65, box.Top + 2, 60f, 20f));

                                                for (int parameter = 0; parameter <= blk.In_ParameterLength - 1; parameter++)
                                                {
                                                    ModPrintHelper.leftText(e.Graphics, blk.In_Parameter_Type[parameter], tm, Brushes.Black, new RectangleF(box.Left + 4, rowTop + 20 + parameter * rowHeight, 130f, 20f));
                                                    // The description goes under the type, offset by
                                                    // MaxDruckSchritte pixels.
                                                    ModPrintHelper.leftText(e.Graphics, blk.In_Parameter_Description[parameter], tl, Brushes.Black, new RectangleF(box.Left + 4, rowTop + 20 + parameter * rowHeight + MaxDruckSchritte, 130f, 20f));
                                                    // Input wire: a 20 px line ending at the box's left
                                                    // edge, level with the row.
                                                    e.Graphics.DrawLine(Pens.Black, box.Left - 20, rowTop + 30 + parameter * rowHeight, box.Left, rowTop + 30 + parameter * rowHeight);
                                                    string sourceText = "";
                                                    // An empty but non-null sVorgabe means the input is
                                                    // wired to a process variable, so its address is
                                                    // shown. Otherwise the constant value itself is
                                                    // shown.
                                                    if (blk.In_Parameter[parameter].sVorgabe != null && blk.In_Parameter[parameter].sVorgabe.Length < 1)
                                                    {
                                                        sourceText = GlobalFile.MakeStringFromPV(new PVADR((int)blk.In_Parameter[parameter].GR, (int)blk.In_Parameter[parameter].PV, (int)blk.In_Parameter[parameter].Offset, (int)blk.In_Parameter[parameter].Anzahl, 0));
                                                    }
                                                    else
                                                    {
                                                        sourceText = blk.In_Parameter[parameter].sVorgabe;
                                                    }
                                                    // The source text is right-aligned in a 150 px box
                                                    // that ends 20 px left of the box, where the wire
                                                    // starts.
                                                    ModPrintHelper.rightText(e.Graphics, sourceText, ts, Brushes.Black, new RectangleF(box.Left - 170, rowTop + 20 + parameter * rowHeight, 150f, 20f));
                                                    sourceText = "";
                                                    if (blk.In_Parameter[parameter].sVorgabe != null && blk.In_Parameter[parameter].sVorgabe.Length < 1)
                                                    {
                                                        // The label next to the address comes from the
                                                        // variable table. A word-sized connection (count >
                                                        // 1) shows the variable's global name, and a single
                                                        // bit shows that bit's name at Offset.
                                                        if (blk.In_Parameter[parameter].Anzahl > 1)
                                                        {
                                                            sourceText = GlobalFile.glbProject.VDF[(int)blk.In_Parameter[parameter].GR, (int)blk.In_Parameter[parameter].PV].GlobalName;
                                                        }
                                                        if (blk.In_Parameter[parameter].Anzahl == 1)
                                                        {
                                                            sourceText = GlobalFile.glbProject.VDF[(int)blk.In_Parameter[parameter].GR, (int)blk.In_Parameter[parameter].PV].BitNamen[(int)blk.In_Parameter[parameter].Offset];
                                                        }
                                                    }
                                                    else if (blk.In_Parameter[parameter].sVorgabe != null && blk.In_Parameter[parameter].sVorgabe.Trim().Length > 0)
                                                    {
                                                        sourceText = "CONST";
                                                    }
                                                    else
                                                    {
                                                        sourceText = "";
                                                    }
                                                    // The variable name or "CONST" label is
                                                    // right-aligned in a 200 px box ending 5 px left of
                                                    // the box, placed MaxDruckSchritte px below the
                                                    // source text.
                                                    ModPrintHelper.rightText(e.Graphics, sourceText, tm, Brushes.Black, new RectangleF(box.Left - 205, rowTop + 20 + MaxDruckSchritte + parameter * rowHeight, 200f, 20f));
                                                }
                                                for (int parameter = 0; parameter <= blk.Out_ParameterLength - 1; parameter++)
                                                {
                                                    // Outputs mirror the inputs: the type is
                                                    // right-aligned inside the box ending 5 px before
                                                    // its right edge, with the description below it.
                                                    ModPrintHelper.rightText(e.Graphics, blk.Out_Parameter_Type[parameter], tm, Brushes.Black, new RectangleF(box.Left + box.Width - 155, rowTop + 20 + parameter * rowHeight, 150f, 20f));
                                                    ModPrintHelper.rightText(e.Graphics, blk.Out_Parameter_Description[parameter], tl, Brushes.Black, new RectangleF(box.Left + box.Width - 205, rowTop + 20 + parameter * rowHeight + MaxDruckSchritte, 200f, 20f));
                                                    // Output wire: a 20 px line from the box's right
                                                    // edge outward.
                                                    e.Graphics.DrawLine(Pens.Black, box.Left + box.Width, rowTop + 30 + parameter * rowHeight, box.Left + box.Width + 20, rowTop + 30 + parameter * rowHeight);
                                                    string targetText = "";
                                                    targetText = GlobalFile.MakeStringFromPV(new PVADR((int)blk.Out_Parameter[parameter].GR, (int)blk.Out_Parameter[parameter].PV, (int)blk.Out_Parameter[parameter].Offset, (int)blk.Out_Parameter[parameter].Anzahl, 0));
                                                    // The target address starts where the output wire
                                                    // ends, 20 px right of the box.
                                                    ModPrintHelper.leftText(e.Graphics, targetText, ts, Brushes.Black, new RectangleF(box.Left + box.Width + 20, rowTop + 20 + parameter * rowHeight, 150f, 20f));
                                                    targetText = "";
                                                    // Same name lookup as for the inputs, but without a
                                                    // check on sVorgabe: every output is read as a
                                                    // process-variable connection.
                                                    if (blk.Out_Parameter[parameter].Anzahl > 1)
                                                    {
                                                        targetText = GlobalFile.glbProject.VDF[(int)blk.Out_Parameter[parameter].GR, (int)blk.Out_Parameter[parameter].PV].GlobalName;
                                                    }
                                                    if (blk.Out_Parameter[parameter].Anzahl == 1)
                                                    {
                                                        targetText = GlobalFile.glbProject.VDF[(int)blk.Out_Parameter[parameter].GR, (int)blk.Out_Parameter[parameter].PV].BitNamen[(int)blk.Out_Parameter[parameter].Offset];
                                                    }
                                                    // Outputs with no name found (count 0, or an empty
                                                    // name) get no label line.
                                                    if (targetText.Length > 0)
                                                    {
                                                        ModPrintHelper.leftText(e.Graphics, targetText, tl, Brushes.Black, new RectangleF(box.Left + box.Width + 5, rowTop + 20 + parameter * rowHeight + 12, 250f, 30f));
                                                    }
                                                }
                                                // After the last block, the cursor is reset for the
                                                // next job and printing ends. The return also skips
                                                // the step increment, which is fine because this is
                                                // the final step.
                                                if (fbPageIndex >= GlobalFile.GLB_FB_LIST.Count - 1)
                                                {
                                                    // Example with three blocks: pages show positions 0,
                                                    // 1 and 2. At 2 the test 2 ≥ 2 holds, so the cursor
                                                    // is reset and no further page is asked for.
                                                    fbPageIndex = 0;
                                                    e.HasMorePages = false;
                                                    return;
                                                }
                                                // Not the last block yet: the next call prints the
                                                // following position. DruckSchritt stays at 15
                                                // because the return skips the increment.
                                                fbPageIndex = fbPageIndex + 1;
                                                e.HasMorePages = true;
                                                return;
                                            }
                                            // Counts every entry walked, so fbIndex matches the
                                            // list position of fbPageIndex.
                                            fbIndex = fbIndex + 1;
                                        }
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // Errors are reported and the chapter is abandoned. Printing
                                    // then continues with the step increment below.
                                    Interaction.MsgBox("ERR FB Print " + "\r\n" + ex.ToString(), MsgBoxStyle.OkOnly);
                                }
                                break;
                            }
                    }
                    // Reached only when a chapter did not return early, that is when it finished
                    // or was not selected. Early returns leave DruckSchritt unchanged so the same
                    // chapter resumes on the next page.
                    DruckSchritt = DruckSchritt + 1;
                    // Past the last step the loop ends, and the look-ahead below finds no step to
                    // resume.
                    if (DruckSchritt > MaxDruckSchritte)
                    {
                        done = true;
                    }
                }
                // After a page ends, this checks whether any selected chapter is still to come and
                // requests another page if one is. Without it the job would stop after the current
                // chapter. The cases must list the same steps and checkboxes as the main switch.
                for (int step = DruckSchritt; step <= MaxDruckSchritte; step++)
                {
                    switch (step)
                    {
                        // DruckSchritt is at least 1 here, because the while loop always
                        // increments it before it can exit, so this case is never selected.
                        case 0:
                            {
                                break;
                            }

                        case 1:
                            {
                                // Example: the page ended after step 4 with steps 5 and 6
                                // unchecked and step 7 checked. The loop passes 5 and 6 and sets
                                // HasMorePages at 7, so the next call starts at step 7.
                                if (chkEigenschaften.Checked)
                                {
                                    e.HasMorePages = true;
                                    return;
                                }
                                break;
                            }

                        case 2:
                            {
                                if (chkBildverzeichnis.Checked)
                                {
                                    e.HasMorePages = true;
                                    return;
                                }
                                break;
                            }

                        case 3:
                            {
                                if (chkBild.Checked)
                                {
                                    e.HasMorePages = true;
                                    return;
                                }
                                break;
                            }

                        case 4:
                            {
                                if (chkFeldEigenschaften.Checked)
                                {
                                    e.HasMorePages = true;
                                    return;
                                }
                                break;
                            }

                        case 5:
                            {
                                if (chkFeldTexte.Checked)
                                {
                                    e.HasMorePages = true;
                                    return;
                                }
                                break;
                            }

                        case 6:
                            {
                                if (chkKanäle.Checked)
                                {
                                    e.HasMorePages = true;
                                    return;
                                }
                                break;
                            }

                        case 7:
                            {
                                if (chkVDF.Checked)
                                {
                                    e.HasMorePages = true;
                                    return;
                                }
                                break;
                            }

                        case 8:
                            {
                                if (chkRezeptur.Checked)
                                {
                                    e.HasMorePages = true;
                                    return;
                                }
                                break;
                            }

                        case 9:
                            {
                                if (chkProtokollierung.Checked)
                                {
                                    e.HasMorePages = true;
                                    return;
                                }
                                break;
                            }

                        case 10:
                            {
                                if (chkMeldungen.Checked)
                                {
                                    e.HasMorePages = true;
                                    return;
                                }
                                break;
                            }

                        case 11:
                            {
                                if (chkInfotexte.Checked)
                                {
                                    e.HasMorePages = true;
                                    return;
                                }
                                break;
                            }

                        case 12:
                            {
                                if (chkHTML.Checked)
                                {
                                    e.HasMorePages = true;
                                    return;
                                }
                                break;
                            }

                        case 13:
                            {
                                if (chkNamelist.Checked)
                                {
                                    e.HasMorePages = true;
                                    return;
                                }
                                break;
                            }

                        case 14:
                            {
                                if (chkScript.Checked)
                                {
                                    e.HasMorePages = true;
                                    return;
                                }
                                break;
                            }

                        case 15:
                            {
                                if (chkFB.Checked)
                                {
                                    e.HasMorePages = true;
                                    return;
                                }
                                break;
                            }

                        default:
                            {
                                // Past the last known step, nothing more is printed.
                                return;
                            }
                    }
                }
            }
            catch (Exception ex)
            {
                // Any other drawing error is shown, and HasMorePages keeps the value it had when
                // the error occurred.
                Interaction.MsgBox("Error PRINT Pages " + "\r\n" + ex.ToString(), MsgBoxStyle.OkOnly);
            }
        }
    }
}
