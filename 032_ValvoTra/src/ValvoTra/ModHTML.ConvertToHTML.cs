/*
 * Exports the project as a static web client under the project's DotNet/HTML folder. It empties
 * and recreates that folder, writes fixed pages, scripts, styles and images, copies the background
 * of each configured picture and the symbol folder, then writes one bild_ page per configured
 * picture number holding the HTML of every field on that picture. Pages and fields are matched in
 * a single forward walk: the field list is sorted, the picture numbers are sorted ascending, and a
 * shared index carries over from one page to the next. Shape fields of type Feld_FormFarbSchalter
 * also get one transparent PNG per state, drawn by DrawFFSImages into the ffs folder. Most
 * failures are caught per step or per picture and either logged or ignored, so the export goes on.
 * At the end, every generated page and field_definitions.js pass through cleanup routines.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using Microsoft.VisualBasic;

namespace ValvoTra
{
    static partial class ModHTML
    {
        #region "Public Functions"
        /// <summary>
        /// Reads everything from GlobalFile.glbProject and returns nothing; problems reach the
        /// caller mostly as entries in the error log rather than as exceptions.
        /// </summary>
        public static void ConvertToHTML()
        {
            // All locals are declared before the try so the outer finally can reset them and close
            // the writer whichever step failed.
            string path = null, bildPath = null, greySymbolPath = null, imagesPath = null, ffsPath = null;
            string picFile = null;
            string htmlFileName = null, picName = null, htmlString = null, initialPicNr = null;
            // j is the resume position in the sorted field list and survives across pages, while
            // fileFieldCount is reset for each page; picWidth and picHeight also survive, which is
            // why a failed image read reuses the previous picture's size.
            int i = 0, j = 0, fileFieldCount = 0, picNr = 0, picWidth = 0, picHeight = 0;
            // One writer variable serves every page in turn; it is closed in the per-picture
            // finally, and again in the outer finally if it is still open.
            System.IO.StreamWriter lauf = null;

            try
            {
                // Runs before any folder work; if it throws, the outer catch logs it and the whole
                // export is skipped, but the cleanup in the outer finally still runs.
                GetHTMLFieldCount();

                // Holds the picture numbers that get a page. It drives the page loop and the menu
                // visibility checks, which ask whether a menu's target picture is in this list.
                List<int> picNumbers = new List<int>();

                // The cleanup in the outer finally builds this same path again, so both places
                // have to change together.
                path = System.IO.Path.Combine(GlobalFile.glbProject.Path, "DotNet", "HTML");
                bildPath = System.IO.Path.Combine(path, "bilder");
                greySymbolPath = System.IO.Path.Combine(path, "Symbols");
                imagesPath = System.IO.Path.Combine(path, "images");
                // ffs receives the per-state PNG images that DrawFFSImages writes for shape
                // fields.
                ffsPath = System.IO.Path.Combine(path, "ffs");

                //delete existing path and create new one
                if (System.IO.Directory.Exists(path))
                {
                    try
                    {
                        // If deletion fails, for example because a file is locked, the error is
                        // only logged. Old files may then remain next to the new ones.
                        System.IO.Directory.Delete(path, true);
                    }
                    catch (Exception ex)
                    {
                        // After a logged delete failure the method continues and writes into the
                        // partly deleted tree.
                        GlobalFile.WriteToErrorLog(ex.ToString());
                    }
                }

                // Symbols is not created here; copyDir receives it as the target.
                if (!System.IO.Directory.Exists(path)) { System.IO.Directory.CreateDirectory(path); }
                // Each subfolder is created only if missing, which also covers a tree left in
                // place by a failed delete.
                if (!System.IO.Directory.Exists(bildPath)) { System.IO.Directory.CreateDirectory(bildPath); }
                if (!System.IO.Directory.Exists(imagesPath)) { System.IO.Directory.CreateDirectory(imagesPath); }
                if (!System.IO.Directory.Exists(ffsPath)) { System.IO.Directory.CreateDirectory(ffsPath); }

                //create initial html file
                if (GlobalFile.glbProject.webRemoteSettings.initialPicture < 1000) { initialPicNr = Strings.Format(GlobalFile.glbProject.webRemoteSettings.initialPicture, "000"); }
                else { initialPicNr = GlobalFile.glbProject.webRemoteSettings.initialPicture.ToString(); }

                // CreateIndexHTML and CreateClientErrorHTML, shown below, check that the folder
                // exists and swallow their own errors, so a failure in one of them does not stop
                // the calls that follow.
                CreateIndexHTML(path);
                CreateClientErrorHTML(path);
                CreateConnectionErrorHTML(path);
                CreateLogoutHTML(path);
                CreateSessionInvalidHTML(path);
                CreateWSErrorHTML(path);

                // The alarm table page exists only when Melde is nonzero.
                if (GlobalFile.glbProject.Melde != 0) { Create_AlarmTable(path); }

                // Receives the start picture number padded the same way as the page file names,
                // for example 7 as "007" and 1234 as "1234".
                CreateLoginJS(path, initialPicNr);
                CreateCryptoJS(path);
                CreateStyleCSS(path);
                CreateNormalizeCSS(path);
                CreateLoadingCSS(path);
                CreateJQueryJS(path);
                CreateMomentJS(path);
                CreateFavicon(path);
                // The outer finally later passes field_definitions.js in this folder to
                // RemoveUnneededStuffJavaScript.
                CreateFieldDefinitions(path);

                // Input dialogs are generated only when input is allowed. Authorization dialogs
                // are added only when a password scheme is configured.
                if (GlobalFile.glbProject.webRemoteSettings.allowInput)
                {
                    // These dialog files are generated only when input is allowed, but every page
                    // below still writes the matching hidden divs.
                    CreateNumPad(path);
                    CreateASCII(path);
                    CreateSwitchInputTxt(path);
                    CreateSwitchInputImg(path);
                    
                    // With the password scheme set to Keine, no authorization dialogs are written
                    // even when input is allowed.
                    if (GlobalFile.glbProject.PasswortVerwaltung != VisuPasswortVerwaltung.Keine)
                    {
                        // Both authorization dialogs are created together or not at all.
                        CreateAuthorizationDialog(path);
                        CreateAuthorizationErrorDialog(path);
                    }
                }

                //sort fields according to hirarchie
                GlobalFile.glbProject.fieldProperties.Sort((IComparer<Feld>)new cFieldPropertiesComparer());


                //copy required lannetec pictures
                if (GlobalFile.glbProject.webRemoteSettings.pictures != null && GlobalFile.glbProject.webRemoteSettings.pictures.Count > 0)
                {
                    // Picture numbers are one-based, so number n reads BildBackgroundPicture[n-1].
                    for (i = 0; i <= GlobalFile.glbProject.webRemoteSettings.pictures.Count - 1; i++)
                    {
                        try
                        {
                            // A number listed twice is added to picNumbers twice, and its second
                            // File.Copy throws because the target already exists; that is logged.
                            picNr = GlobalFile.glbProject.webRemoteSettings.pictures[i];
                            // The number is added before the copy, so a picture whose background
                            // is missing still gets a page.
                            picNumbers.Add(picNr);
                            // Picture numbers below 1000 are zero-padded to three digits. For
                            // example, 7 becomes "007" and 1234 stays "1234". This must match the
                            // source file names.
                            if (picNr < 1000) { picName = Strings.Format(picNr, "000"); }
                            else    {  picName = picNr.ToString();   }

                            // A number of 0 or above the array length throws here and is logged,
                            // and so does an existing target file, since File.Copy without the
                            // overwrite flag does not replace one.
                            System.IO.File.Copy(GlobalFile.glbProject.BildBackgroundPicture[picNr - 1],
                                                             System.IO.Path.Combine(bildPath, "bild_" + picName + ".png"));
                        }
                        catch (Exception ex)
                        {
                            // A failed copy is logged and the loop goes on with the next
                            // configured number.
                            GlobalFile.WriteToErrorLog(ex.ToString());
                        }
                    }
                }
                //copy vissymbo pictures
                GlobalFile.copyDir(GlobalFile.SymbolPath, greySymbolPath);


                // The HTML directory is deleted and rebuilt each run, so the output holds only
                // this export.
                if (picNumbers != null && picNumbers.Count > 0)
                {
                    // Sorting is required by the resume-by-index walk over the sorted fields
                    // below.
                    picNumbers.Sort();
                    // j starts at the top of the sorted field list once, before the first page,
                    // and is never reset between pages.
                    j = 0;
                    for (i = 0; i <= picNumbers.Count - 1; i++)
                    {
                        // Errors inside one page are caught here, so one broken picture does not
                        // stop the remaining pages.
                        try
                        {
                            // Each page numbers its emitted fields from 0; this count is the first
                            // argument of every GetHTML call on the page.
                            fileFieldCount = 0;
                            picNr = picNumbers[i];
                            // Uses the same padding rule as the copy loop, so page bild_007.html
                            // and background bild_007.png share the string "007".
                            if (picNr < 1000) { picName = Strings.Format(picNr, "000"); }
                            else { picName = picNr.ToString(); }

                            // BildNamen is zero-based, so picture n uses entry n-1. Numbers
                            // outside the array get a generated title instead.
                            if (picNr > 0 && picNr <= GlobalFile.glbProject.BildNamen.Length)
                            {
                                // For example, picture 3 takes its display name from BildNamen[2].
                                picFile = GlobalFile.glbProject.BildNamen[picNr - 1];
                            }
                            else
                            {
                                // For example, picture 12 without a name entry is titled "Bild
                                // 012".
                                picFile = "Bild " + picName;
                            }

                            //get picture size
                            Image imgResultPicture = null;
                            // If the background image cannot be read, the width and height from
                            // the previous picture are reused. On the first picture they stay 0.
                            try
                            {
                                // The size is read from the source background rather than from the
                                // copy in bilder, so it is found even when the copy failed.
                                imgResultPicture = Image.FromFile(GlobalFile.glbProject.BildBackgroundPicture[picNr - 1]);
                                // These pixel sizes go to the page header and to the background
                                // div.
                                picWidth = imgResultPicture.Size.Width;
                                picHeight = imgResultPicture.Size.Height;
                            }
                            catch (Exception ex)
                            { }
                            finally
                            {
                                if (imgResultPicture != null)
                                {
                                    // Disposing releases the lock that Image.FromFile keeps on the
                                    // source file.
                                    imgResultPicture.Dispose();
                                }
                                imgResultPicture = null;
                            }

                            // The file is overwritten if it exists. Its name uses the padded
                            // picture number.
                            lauf = new System.IO.StreamWriter(System.IO.Path.Combine(path, "bild_" + picName + ".html"), false, Encoding.UTF8);
                            // The page is assembled in a fixed order: header, style, script, body
                            // with hidden divs, the picName script, the background div, the field
                            // HTML, and finally the timer script.
                            lauf.WriteLine("<html>");

                            // Passes the last size read; after a read failure this is the previous
                            // picture's size, or 0 on the first picture.
                            WriteHeader(lauf, GlobalFile.glbProject.Projectname, picFile, picWidth, picHeight);
                            // WriteStyle receives picName, the same padded string that appears in
                            // the copied background's file name.
                            WriteStyle(lauf, picName);
                            WriteScript(lauf);

                            // Returning false from oncontextmenu suppresses the browser's
                            // right-click menu on the page.
                            lauf.WriteLine("<body oncontextmenu=\"return false;\">");
                            lauf.WriteLine();
                            // The hidden dialog divs are written on every page, whether or not the
                            // dialog files were generated above.
                            lauf.WriteLine("<div style=\"display:none; overflow:hidden;\" id=\"divNumpad\"></div>");
                            lauf.WriteLine("<div style=\"display:none; overflow:hidden;\" id=\"divASCII\"></div>");
                            lauf.WriteLine("<div style=\"display:none; overflow:hidden;\" id=\"divAuth\"></div>");
                            lauf.WriteLine("<div style=\"display:none; overflow:hidden;\" id=\"divAuthError\"></div>");
                            lauf.WriteLine("<div style=\"display:none; overflow:hidden;\" id=\"divSwitchInputTxt\"></div>");
                            lauf.WriteLine("<div style=\"display:none; overflow:hidden;\" id=\"divSwitchInputImg\"></div>");
                            lauf.WriteLine("<div id=\"testDiv\" style =\"position:absolute; width: auto; height: auto; visibility: hidden; white-space: nowrap;\"></div>");
                            lauf.WriteLine();

                            lauf.WriteLine("<script>");
                            // picFile goes into a single-quoted script literal without escaping,
                            // so a picture name containing a quote breaks that script.
                            lauf.WriteLine("  picName = '" + picFile + "';");
                            lauf.WriteLine("</script>");
                            lauf.WriteLine();

                            // The background div is sized to the background image and kept behind
                            // all fields.
                            lauf.WriteLine("<div id=\"backgroundDiv\" class=\"bgimg\" style =\"position:absolute; left:0px; top:0px; width:" + picWidth.ToString() + "px; height:" + picHeight.ToString() + "px; z-index:-99999\"></div>");

                            // Fields are sorted by picture number, and both j and this loop carry
                            // over from one picture to the next. Each picture therefore resumes
                            // where the previous one stopped. This only works because picNumbers
                            // is sorted ascending as well. If either sort is removed, fields for
                            // later pictures are skipped.
                            for (int fieldIndex = j; fieldIndex <= GlobalFile.glbProject.fieldProperties.Count - 1; fieldIndex++)
                            {        
                                // Keeping j in step with fieldIndex preserves the resume position
                                // after the break. Without it, the next picture would rescan from
                                // the last field written.
                                j = fieldIndex;
                                // Example: with sorted BildNr values 1, 1, 2, 5 and pages 1 and 2,
                                // page 1 writes fields 0 and 1 and breaks at index 2, and page 2
                                // writes index 2 and breaks at index 3. A field whose picture has
                                // no page, such as BildNr 3 here, is passed over on the next page.
                                // A number listed twice starts its second pass at a field beyond
                                // it, so the rewritten page gets no fields. Null entries are
                                // skipped but still advance j.
                                if (GlobalFile.glbProject.fieldProperties[j] != null)
                                {
                                    //field hirarchie says, field is not available above this picture (MM or RM)
                                    if (GlobalFile.glbProject.fieldProperties[j].BildNr > picNr) { break; }
                                    //draw fields on this picture
                                    if (GlobalFile.glbProject.fieldProperties[j].BildNr == picNr)
                                    {
                                        //multi fields
                                        if (GlobalFile.glbProject.fieldProperties[j] is Container)
                                        {
                                            // Container children are collected in hStr and written
                                            // as one block after the whole child loop. The empty
                                            // catch below drops that block if any child throws.
                                            StringBuilder hStr = null;
                                            ContainerData hCont = null;
                                            List<Feld> hFeldListe = null;
                                            try
                                            {
                                                hStr = new StringBuilder();
                                                // A null result from getData, or an empty or null
                                                // child list, writes nothing for this container.
                                                hCont = ((Container)GlobalFile.glbProject.fieldProperties[j]).getData();
                                                if (hCont != null)
                                                {
                                                    hFeldListe = hCont.FieldList;
                                                    if(hFeldListe != null && hFeldListe.Count > 0)
                                                    {
                                                        // The three container offsets are read once and
                                                        // passed to every child's HTML.
                                                        int offsetGR    = ((Container)GlobalFile.glbProject.fieldProperties[j]).Offset_GR;
                                                        int offsetPV    = ((Container)GlobalFile.glbProject.fieldProperties[j]).Offset_PV;
                                                        int offsetArray = ((Container)GlobalFile.glbProject.fieldProperties[j]).Offset_Array;

                                                        // Children are handled in list order, and k also
                                                        // feeds the FeldNummer generated for shape children.
                                                        for (int k = 0; k <= hFeldListe.Count - 1; k++)
                                                        {
                                                            // Null or disposed children are skipped and do not
                                                            // use up a field index.
                                                            if (hFeldListe[k] != null && hFeldListe[k].IsDisposed == false)
                                                            {
                                                                //Touch-Menü
                                                                if (hFeldListe[k] is Feld_Menü || hFeldListe[k] is Feld_MenüSchalter)
                                                                {
                                                                    // aBild holds the menu's target picture text, and
                                                                    // show stays false unless one of the rules below
                                                                    // matches.
                                                                    string aBild = null;
                                                                    int val = 0;
                                                                    bool show = false;
                                                                    if (hFeldListe[k] is Feld_Menü)
                                                                    {
                                                                        aBild = ((Feld_Menü)hFeldListe[k]).Bildaufruf;
                                                                    }
                                                                    else if (hFeldListe[k] is Feld_MenüSchalter)
                                                                    {
                                                                        aBild = ((Feld_MenüSchalter)hFeldListe[k]).Bildaufruf;
                                                                    }

                                                                    // A null or empty target leaves show false. The
                                                                    // literal "-1" is the only target shown without
                                                                    // checking picNumbers.
                                                                    if (aBild != null && string.Compare(aBild, string.Empty, false) != 0)
                                                                    {
                                                                        // Negative numbers other than -1 fall through with
                                                                        // show left false.
                                                                        if (int.TryParse(aBild, out val) == true && val >= 0)
                                                                        {
                                                                            // Bildaufruf holds a zero-based picture index, while
                                                                            // picture numbers are one-based, hence val+1. The
                                                                            // menu entry is shown only if its target picture is
                                                                            // also exported.
                                                                            if (picNumbers.Contains(val + 1)) { show = true; }
                                                                        }
                                                                        else if (aBild.StartsWith("bib", System.StringComparison.InvariantCultureIgnoreCase) == true && aBild.Length > 3)
                                                                        {
                                                                            // The prefix test ignores case, so "BIB4" parses to
                                                                            // 4 and is shown only if picture 5 is exported. A
                                                                            // suffix that is not a number, such as "bibX",
                                                                            // leaves show false.
                                                                            if (int.TryParse(aBild.Substring(3), out val))
                                                                            {
                                                                                if (picNumbers.Contains(val + 1)) { show = true; }
                                                                            }
                                                                        }
                                                                        else if (string.Compare(aBild, "-1", true) == 0)
                                                                        { show = true; }
                                                                    }
                                                                    
                                                                    // Both menu types get the same show flag, container
                                                                    // origin and offsets; they differ only in which
                                                                    // GetHTML overload the cast selects.
                                                                    if (hFeldListe[k] is Feld_Menü)
                                                                    {
                                                                        // Menu fields inside a container are positioned
                                                                        // relative to the container's origin, which is
                                                                        // passed in along with the container offsets.
                                                                        int cLeft = ((Container)GlobalFile.glbProject.fieldProperties[j]).Left;
                                                                        int cTop = ((Container)GlobalFile.glbProject.fieldProperties[j]).Top;
                                                                        htmlString = ((Feld_Menü)hFeldListe[k]).GetHTML(fileFieldCount, show, cLeft, cTop, 
                                                                                                                        offsetGR, offsetPV, offsetArray);
                                                                    }
                                                                    else if (hFeldListe[k] is Feld_MenüSchalter)
                                                                    {
                                                                        int cLeft = ((Container)GlobalFile.glbProject.fieldProperties[j]).Left;
                                                                        int cTop = ((Container)GlobalFile.glbProject.fieldProperties[j]).Top;
                                                                        htmlString = ((Feld_MenüSchalter)hFeldListe[k]).GetHTML(fileFieldCount, show, cLeft, cTop,
                                                                                                                                offsetGR, offsetPV, offsetArray);
                                                                    }

                                                                    // htmlString cannot keep the previous field's value
                                                                    // here, because the outer type test guarantees that
                                                                    // one of the two GetHTML branches ran.
                                                                    if (htmlString != null && string.Compare(htmlString, string.Empty, false) != 0)
                                                                    {
                                                                        hStr.AppendLine(htmlString);
                                                                        hStr.AppendLine();
                                                                        // fileFieldCount is the running index of emitted
                                                                        // fields on this page. It advances only when HTML
                                                                        // was actually produced, so indexes stay contiguous.
                                                                        fileFieldCount++;
                                                                    }
                                                                }
                                                                //FormFarbSchalter
                                                                else if (hFeldListe[k] is Feld_FormFarbSchalter)
                                                                {
                                                                    // The fill rectangle starts at zero, and
                                                                    // DrawFFSImages overwrites it only when the shape
                                                                    // has both a nonzero width and a nonzero height.
                                                                    int fillLeft = 0, fillTop = 0, fillWidth=0, fillHeight=0;
                                                                    // A separate object carries the container-specific
                                                                    // FeldNummer and the page's BildNr, while the child
                                                                    // keeps its own values.
                                                                    Feld_FormFarbSchalter hFFS = new Feld_FormFarbSchalter();
                                                                    // Fields inside a container carry negative BildNr
                                                                    // values, so this gives 20000 plus ten times the
                                                                    // magnitude plus the child index. For example, BildNr -3
                                                                    // gives FeldNummer 20030 for the first child. Any value of 20000 or more makes
                                                                    // DrawFFSImages use the file name without the
                                                                    // picture number.
                                                                    hFFS.FeldNummer = (20000 + (hFeldListe[k].BildNr * -1 * 10) + k); //negative pictures are used for objects inside containers (*10 for index)
                                                                    // Only these members are copied; DrawFFSImages and
                                                                    // GetHTML below work on the copy, not on the child.
                                                                    hFFS.Left = hFeldListe[k].Left;
                                                                    hFFS.Top = hFeldListe[k].Top;
                                                                    hFFS.Width = hFeldListe[k].Width;
                                                                    hFFS.Füllfarbe = ((Feld_FormFarbSchalter)hFeldListe[k]).Füllfarbe;
                                                                    hFFS.Adresse = ((Feld_FormFarbSchalter)hFeldListe[k]).Adresse;
                                                                    hFFS.MinWertAdresse = ((Feld_FormFarbSchalter)hFeldListe[k]).MinWertAdresse;
                                                                    hFFS.MaxWertAdresse = ((Feld_FormFarbSchalter)hFeldListe[k]).MaxWertAdresse;
                                                                    // The copy takes the page's picture number, while
                                                                    // the child keeps its negative container BildNr.
                                                                    hFFS.BildNr = picNr;

                                                                    // IsContainer true and the container origin are
                                                                    // passed through to GetLines; the bounding box of
                                                                    // the shape comes back in the four ref values.
                                                                    DrawFFSImages(ffsPath, hFFS, true, picNr, ref fillLeft, ref fillTop, ref fillWidth, ref fillHeight, 
                                                                                    ((Container)GlobalFile.glbProject.fieldProperties[j]).Left, ((Container)GlobalFile.glbProject.fieldProperties[j]).Top);

                                                                    // The returned box and the container offsets go into
                                                                    // the shape's HTML, which places the state images at
                                                                    // that box.
                                                                    htmlString = hFFS.GetHTML(fileFieldCount, fillLeft, fillTop, fillWidth, fillHeight, offsetGR, offsetPV, offsetArray);
                                                                    
                                                                    hFFS = null;
                                                                    if (htmlString != null && string.Compare(htmlString, string.Empty, false) != 0)
                                                                    {
                                                                        hStr.AppendLine(htmlString);
                                                                        hStr.AppendLine();
                                                                        fileFieldCount++;
                                                                    }
                                                                }
                                                                //standard field
                                                                else
                                                                {
                                                                    // Container children pass the container origin and
                                                                    // offsets, while top-level fields below pass zeros.
                                                                    htmlString = hFeldListe[k].GetHTML(fileFieldCount,  ((Container)GlobalFile.glbProject.fieldProperties[j]).Left, 
                                                                                                                        ((Container)GlobalFile.glbProject.fieldProperties[j]).Top,
                                                                                                                        0, 0, offsetGR, offsetPV, offsetArray);
                                                                    if (htmlString != null && string.Compare(htmlString, string.Empty, false) != 0)
                                                                    {
                                                                        hStr.AppendLine(htmlString);
                                                                        hStr.AppendLine();
                                                                        fileFieldCount++;
                                                                    }
                                                                }
                                                            }
                                                        }
                                                    }
                                                }

                                                // hStr is assigned at the start of the try, so it is
                                                // not null here; an empty string means no child
                                                // produced HTML, and then nothing is written.
                                                if (hStr != null)
                                                {   
                                                    htmlString = hStr.ToString();
                                                    if (htmlString != null && string.Compare(htmlString, string.Empty, false) != 0)
                                                    {
                                                        lauf.WriteLine(htmlString);
                                                        lauf.WriteLine();
                                                    }
                                                }
                                            }
                                            catch
                                            {
                                            }
                                            finally
                                            {
                                                hStr = null;
                                                hCont = null;
                                                hFeldListe = null;
                                            }
                                        }
                                        //FormFarbSchalter
                                        else if (GlobalFile.glbProject.fieldProperties[j] is Feld_FormFarbSchalter)
                                        {
                                            // A top-level shape is passed as is, with IsContainer
                                            // false and the default container origin of 0, 0.
                                            int fillLeft = 0, fillTop = 0, fillWidth=0, fillHeight=0;

                                            DrawFFSImages(ffsPath, (Feld_FormFarbSchalter)GlobalFile.glbProject.fieldProperties[j], false, picNr, ref fillLeft, ref fillTop, ref fillWidth, ref fillHeight);
                                            // The HTML uses the returned box with zero container
                                            // offsets. If the shape was flat, the box stays at
                                            // zeros.
                                            htmlString = GlobalFile.glbProject.fieldProperties[j].GetHTML(fileFieldCount, fillLeft, fillTop, fillWidth, fillHeight, 0, 0, 0);
                                            if (htmlString != null && string.Compare(htmlString, string.Empty, false) != 0)
                                            {
                                                lauf.WriteLine(htmlString);
                                                lauf.WriteLine();
                                                fileFieldCount++;
                                            }
                                        }
                                        //Touch-Menü
                                        else if (GlobalFile.glbProject.fieldProperties[j] is Feld_Menü || GlobalFile.glbProject.fieldProperties[j] is Feld_MenüSchalter)
                                        {
                                            string aBild = null;
                                            int val = 0;
                                            bool show = false;
                                            if (GlobalFile.glbProject.fieldProperties[j] is Feld_Menü)
                                            {
                                                aBild = ((Feld_Menü)GlobalFile.glbProject.fieldProperties[j]).Bildaufruf;
                                            }
                                            else if (GlobalFile.glbProject.fieldProperties[j] is Feld_MenüSchalter)
                                            {
                                                aBild = ((Feld_MenüSchalter)GlobalFile.glbProject.fieldProperties[j]).Bildaufruf;
                                            }

                                            // For example, Bildaufruf "0" is shown only if picture
                                            // 1 is exported, and "bib2" only if picture 3 is.
                                            if (aBild != null && string.Compare(aBild, string.Empty, false) != 0)
                                            {
                                                if (int.TryParse(aBild, out val) == true && val >= 0)
                                                {
                                                    // This uses the same visibility rule as for menus
                                                    // inside containers: a zero-based index shifted to
                                                    // the one-based picture number.
                                                    if (picNumbers.Contains(val + 1)) { show = true; }
                                                }
                                                else if (aBild.StartsWith("bib", System.StringComparison.InvariantCultureIgnoreCase) == true && aBild.Length > 3)
                                                {
                                                    if (int.TryParse(aBild.Substring(3), out val))
                                                    {
                                                        if (picNumbers.Contains(val + 1)) { show = true; }
                                                    }
                                                }
                                                else if (string.Compare(aBild, "-1", true) == 0)
                                                { show = true; }
                                            }

                                            // Top-level menus pass zero for the container origin
                                            // and all three offsets.
                                            if (GlobalFile.glbProject.fieldProperties[j] is Feld_Menü)
                                            {
                                                htmlString = ((Feld_Menü)GlobalFile.glbProject.fieldProperties[j]).GetHTML(fileFieldCount, show, 0, 0, 0, 0, 0);
                                            }
                                            else if (GlobalFile.glbProject.fieldProperties[j] is Feld_MenüSchalter)
                                            {
                                                htmlString = ((Feld_MenüSchalter)GlobalFile.glbProject.fieldProperties[j]).GetHTML(fileFieldCount, show, 0, 0, 0, 0, 0);
                                            }

                                            if (htmlString != null && string.Compare(htmlString, string.Empty, false) != 0)
                                            {
                                                lauf.WriteLine(htmlString);
                                                lauf.WriteLine();
                                                fileFieldCount++;
                                            }
                                        }
                                        //standard fields
                                        else
                                        {
                                            // Standard top-level fields get zeros for the
                                            // container origin, the fill rectangle and all three
                                            // offsets.
                                            htmlString = GlobalFile.glbProject.fieldProperties[j].GetHTML(fileFieldCount, 0, 0,    0,  0,  0, 0, 0);
                                            if (htmlString != null && string.Compare(htmlString, string.Empty, false) != 0)
                                            {
                                                lauf.WriteLine(htmlString);
                                                lauf.WriteLine();
                                                fileFieldCount++;
                                            }
                                        }
                                    }

                                }
                            }

                            // This script comes after all field HTML and only reads
                            // blinkFieldCount, sysFieldCount and their lists without defining
                            // them, so scripts earlier on the page have to define them.
                            lauf.WriteLine("<script>");
                            lauf.WriteLine("  if (blinkFieldCount > 0)");
                            // The blink timer runs at 500 ms and system fields refresh every 250
                            // ms. Timers start only when the field scripts registered such fields.
                            lauf.WriteLine("      window.setInterval(function(){updateBlinkFields();}, 500);");
                            lauf.WriteLine();
                            lauf.WriteLine("  if (sysFieldCount > 0)");
                            lauf.WriteLine("      window.setInterval(function(){updateSysFields();}, 250);");
                            lauf.WriteLine();
                            lauf.WriteLine("  function updateBlinkFields(){");
                            lauf.WriteLine("      if (blinkFieldList != null && blinkFieldList.length > 0){");
                            lauf.WriteLine("          for (var i=0; i<blinkFieldList.length; i++){");
                            lauf.WriteLine("              var blinkFieldIndex = blinkFieldList[i];");
                            // The bounds check skips entries that do not point into fieldList, so
                            // a stale index does not stop the loop with a script error.
                            lauf.WriteLine("              if (blinkFieldIndex >= 0 && blinkFieldIndex < fieldList.length)");
                            lauf.WriteLine("                  fieldList[blinkFieldIndex].blink();");
                            lauf.WriteLine("          }");
                            lauf.WriteLine("      }");
                            lauf.WriteLine("  }");
                            lauf.WriteLine();
                            lauf.WriteLine("  function updateSysFields(){");
                            lauf.WriteLine("      if (sysFieldList != null && sysFieldList.length > 0){");
                            lauf.WriteLine("          for (var i=0; i<sysFieldList.length; i++){");
                            lauf.WriteLine("              var sysFieldIndex = sysFieldList[i];");
                            // Uses the same bounds check as the blink loop, but calls refresh
                            // instead of blink.
                            lauf.WriteLine("              if (sysFieldIndex >= 0 && sysFieldIndex < fieldList.length)");
                            lauf.WriteLine("                  fieldList[sysFieldIndex].refresh();");
                            lauf.WriteLine("          }");
                            lauf.WriteLine("      }");
                            lauf.WriteLine("  }");
                            lauf.WriteLine("</script>");
                            lauf.WriteLine();
                            lauf.WriteLine("</body>");
                            lauf.WriteLine("</html>");
                        }
                        catch (Exception ex)
                        {
                            // An error on one page is logged, the partly written file stays on
                            // disk, and the loop moves to the next picture.
                            GlobalFile.WriteToErrorLog(ex.ToString());
                        }
                        finally
                        {
                            // The writer is closed per picture, even after an error, so the next
                            // picture can reuse lauf.
                            htmlString = null;
                            //schließen der aktuellen html Datei
                            if (lauf != null)
                            {
                                // Close flushes the buffered text to the file, and resetting lauf
                                // to null keeps the outer finally from closing it a second time.
                                lauf.Close();
                                lauf.Dispose();
                                lauf = null;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Errors outside the page loop end the export early, but the cleanup in the
                // finally still runs.
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
            finally
            {
                path = null;
                bildPath = null;
                greySymbolPath = null;
                imagesPath = null;
                ffsPath = null;
                htmlFileName = null;
                picName = null;
                htmlString = null;
                initialPicNr = null;
                picFile = null;

                //schließen der aktuellen html Datei
                if (lauf != null)
                {
                    // Closes the writer if it is still open when the method exits.
                    lauf.Close();
                    lauf.Dispose();
                    lauf = null;
                }

                //Javascript Fehler in html Datei korrigieren/aufräumen!
                string htmlPath = System.IO.Path.Combine(GlobalFile.glbProject.Path, "DotNet", "HTML");
                
                int htmlCount = 0;
                // The cleanup matches every bild_*.html in the folder, including leftovers from an
                // earlier export if the delete at the start failed.
                string[] htmlFileList = Directory.GetFiles(htmlPath, "bild_*.html");
                foreach (var htmlFile in htmlFileList)
                {
                    // The pages are post-processed here, after every writer is closed, so each
                    // file is complete when it is read.
                    htmlCount = RemoveUnneededStuffHTML(htmlFile);
                }

                //aktualisieren feld zu div zuweisung (Startbild!)
                htmlCount = RemoveUnneededStuffJavaScript(System.IO.Path.Combine(htmlPath, "field_definitions.js"));
            }
        }

        public static void ConvertToHTML_ENDE()
        {
        }

        /// <summary>
        /// Finds the bounding box of the shape's line points, returns it through the four ref
        /// values, and saves one transparent PNG per state into path, with the lines drawn in that
        /// state's fill colour. If path is missing, the field is null or disposed, there are no
        /// points, or the box is flat, nothing is drawn and the ref values keep the caller's input.
        /// ContainerX and ContainerY default to 0 for top-level shapes.
        /// </summary>
        private static void DrawFFSImages(string path, Feld_FormFarbSchalter ffs, bool IsContainer, int BildNR, ref int xPos, ref int yPos, ref int fillWidth, ref int fillHeight, int ContainerX=0, int ContainerY=0)
        {
            // img and g are declared outside the try so the finally can dispose them after any
            // failure.
            Bitmap img = null;
            System.Drawing.Graphics g = null;
            int minX = 0, minY = 0, maxX = 0, maxY = 0;

            try
            {
                if (path != null && System.IO.Directory.Exists(path) && ffs != null && ffs.IsDisposed == false)
                {
                    // Starting from the extreme values means the first point always sets all four
                    // bounds.
                    minX = int.MaxValue;
                    minY = int.MaxValue;
                    maxX = int.MinValue;
                    maxY = int.MinValue;

                    // The same points define both the box returned to the caller and the lines
                    // drawn in every state image.
                    var linePoints = ffs.GetLines(IsContainer, BildNR, ContainerX, ContainerY);
                    if (linePoints != null && linePoints.Length > 0)
                    {
                        for(int pti = 0; pti <= linePoints.Length - 1; pti++)
                        {
                            // Example: the points (10,5), (19,5), (10,8) and (19,8) give minX 10,
                            // maxX 19, minY 5 and maxY 8.
                            if (linePoints[pti].X < minX) { minX = linePoints[pti].X; }
                            if (linePoints[pti].X > maxX) { maxX = linePoints[pti].X; }
                            if (linePoints[pti].Y < minY) { minY = linePoints[pti].Y; }
                            if (linePoints[pti].Y > maxY) { maxY = linePoints[pti].Y; }
                        }
                        // A shape that is a single horizontal or vertical line has zero width or
                        // height. It gets no images, and the fill rectangle keeps the caller's
                        // zeros.
                        if (maxX > minX && maxY > minY)
                        {
                            // Continuing the example, the caller receives xPos 10 and yPos 5, and
                            // the next lines give a 10 by 4 bitmap.
                            xPos = minX;
                            yPos = minY;
                            // The +1 makes both end pixels fit. Points spanning x 10 to 19 give a
                            // 10-pixel-wide bitmap.
                            fillWidth = maxX - minX + 1;
                            fillHeight = maxY - minY + 1;

                            // The 32-bit ARGB format keeps the cleared background transparent in
                            // the saved PNG.
                            img = new System.Drawing.Bitmap(fillWidth, fillHeight, System.Drawing.Imaging.PixelFormat.Format32bppArgb);
                            // One bitmap and one Graphics object are reused for all states.
                            g = System.Drawing.Graphics.FromImage((Image)img);

                            // The state count is capped at 16 images, states 0 to 15. Without an
                            // address bit count, all 16 states are drawn. With 2 bits, max becomes
                            // 4, so states 0 to 4 are drawn, five images in all.
                            int max = 15; 
                            if (ffs.Adresse.BitAnzahl > 0)
                            {
                                // One bit gives max 2, so states 0 to 2 are drawn; three bits give
                                // 8, and four or more bits are capped to 15 below.
                                max = (int)System.Math.Round(System.Math.Pow(2.0, (double)ffs.Adresse.BitAnzahl));
                            }
                            if (max > 15) { max = 15; }

                            // The loop bound is inclusive, so Füllfarbe must have at least max+1
                            // entries. A shorter array throws here and lands in the catch, which
                            // can leave only some state images written.
                            for (int state = 0; state <= max; state++)
                            {
                                // Clearing removes the previous state's lines; without it, earlier
                                // colours would stay visible in later images.
                                g.Clear(Color.Transparent);
                                // Points come in pairs, each pair one line segment. An odd
                                // trailing point is ignored.
                                for (int pti=0; pti <= linePoints.Length - 2; pti = pti + 2)
                                {
                                    // Coordinates are shifted by the bounding box minimum, so the
                                    // bitmap starts at the shape's top-left. The HTML then places
                                    // it at xPos/yPos.
                                    g.DrawLine( new Pen(ffs.Füllfarbe[state].ToColor(false)),
                                                linePoints[pti].X   - minX, linePoints[pti].Y   - minY, 
                                                linePoints[pti+1].X - minX, linePoints[pti+1].Y - minY);
                                }

                                // Top-level shape fields are named per picture, for example
                                // ffs_5_12_0.png. Container copies use numbers of 20000 and up,
                                // which already identify them, for example ffs_20030_0.png.
                                if (ffs.FeldNummer < 20000)
                                {
                                    img.Save(System.IO.Path.Combine(path, "ffs_" + BildNR.ToString() + "_" + ffs.FeldNummer.ToString() + "_" + state.ToString() + ".png"), ImageFormat.Png);
                                }
                                else
                                {
                                    img.Save(System.IO.Path.Combine(path, "ffs_" + ffs.FeldNummer.ToString() + "_" + state.ToString() + ".png"), ImageFormat.Png);
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // A failure, such as a short Füllfarbe array or a failed save, is logged, and
                // images already saved stay on disk. The ref values may already be set by then, so
                // the caller still gets the box.
                GlobalFile.WriteToErrorLog(ex.ToString());
            }
            finally
            {
                if (img != null)
                {
                    img.Dispose();
                    img = null;
                }
                if (g != null)
                {
                    g.Dispose();
                    g = null;
                }
            }
        }

        /// <summary>
        /// Writes index.html from the index resource and saves the images that page uses into the
        /// images subfolder. It needs path and path/images to exist, which ConvertToHTML creates
        /// beforehand, and any error is swallowed without logging.
        /// </summary>
        private static void CreateIndexHTML(string path)
        {
            System.IO.StreamWriter lauf = null;
            string fileName = null;

            try
            {
                if (path != null && System.IO.Directory.Exists(path))
                {
                    
                    fileName = System.IO.Path.Combine(path, "index.html");
                    // The writer does not append, so an existing index.html is replaced.
                    lauf = new System.IO.StreamWriter(fileName, false, Encoding.UTF8);
                    // The page body comes from embedded resources, and the images referenced by
                    // the page are written next to it into images.
                    lauf.Write(My.Resources.Resources.index);

                    //images
                    ValvoTra.My.Resources.Resources.callaro_background_blue1.Save(System.IO.Path.Combine(path, "images/callaro-background-blue1.jpg"));
                    // If one Save throws, the later images are skipped, and the index text already
                    // written is still flushed by the finally.
                    ValvoTra.My.Resources.Resources.callaro_logo_trans.Save(System.IO.Path.Combine(path, "images/callaro-logo-trans.png"));
                    ValvoTra.My.Resources.Resources.form_bg_password.Save(System.IO.Path.Combine(path, "images/form-bg-password.png"));
                    ValvoTra.My.Resources.Resources.form_bg_username.Save(System.IO.Path.Combine(path, "images/form-bg-username.png"));
                    ValvoTra.My.Resources.Resources.error_bubble.Save(System.IO.Path.Combine(path, "images/error-bubble.png"));
                    ValvoTra.My.Resources.Resources.connecting_bubble.Save(System.IO.Path.Combine(path, "images/connecting-bubble.png"));
                    ValvoTra.My.Resources.Resources.login_key.Save(System.IO.Path.Combine(path, "images/login-key.png"));
                }
            }
            catch(Exception ex)
            { }
            finally
            {
                fileName = null;

                // Closing in the finally flushes the page text even when an image save threw after
                // the Write.
                if (lauf != null)
                {
                    lauf.Close();
                    lauf.Dispose();
                    lauf = null;
                }
            }
        }

        /// <summary>
        /// Writes client_error.html from its resource and saves its single image into images,
        /// following the same pattern as CreateIndexHTML; errors are swallowed without logging.
        /// </summary>
        private static void CreateClientErrorHTML(string path)
        {
            System.IO.StreamWriter lauf = null;
            string fileName = null;

            try
            {
                if (path != null && System.IO.Directory.Exists(path))
                {

                    fileName = System.IO.Path.Combine(path, "client_error.html");
                    lauf = new System.IO.StreamWriter(fileName, false, Encoding.UTF8);
                    lauf.Write(My.Resources.Resources.client_error);

                    //images
                    ValvoTra.My.Resources.Resources.error_client_limit.Save(System.IO.Path.Combine(path, "images/error-client-limit.png"));
                }
            }
            catch (Exception ex)
            { }
            finally
            {
                fileName = null;

                if (lauf != null)
                {
                    lauf.Close();
                    lauf.Dispose();
                    lauf = null;
                }
            }
        }

        /// <summary>
        /// Writes alarms_table.html and its two alarm icons; ConvertToHTML calls it only when Melde
        /// is nonzero, and errors are swallowed without logging.
        /// </summary>
        private static void Create_AlarmTable(string path)
        {
            System.IO.StreamWriter lauf = null;
            string fileName = null;

            try
            {
                if (path != null && System.IO.Directory.Exists(path))
                {

                    fileName = System.IO.Path.Combine(path, "alarms_table.html");
                    lauf = new System.IO.StreamWriter(fileName, false, Encoding.UTF8);
                    // The table page text is written before the icons, so a failed icon save still
                    // leaves a complete alarms_table.html once the finally closes the writer.
                    lauf.Write(My.Resources.Resources.alarms_table);

                    //images
                    ValvoTra.My.Resources.Resources.alarm_new.Save(System.IO.Path.Combine(path, "images/alarm_new.png"));
                    ValvoTra.My.Resources.Resources.alarm_ack.Save(System.IO.Path.Combine(path, "images/alarm_ack.png"));
                }
            }
            catch (Exception ex)
            { }
            finally
            {
                fileName = null;

                if (lauf != null)
                {
                    lauf.Close();
                    lauf.Dispose();
                    lauf = null;
                }
            }
        }
        #endregion
    }
}
