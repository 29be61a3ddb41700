/*
 * Counts, per field type, the project's fields that sit on pictures listed in the project's web
 * remote settings, keeping the totals in static counters shared across the partial ModHTML class.
 * GetHTMLFieldCount walks the global field list once, skips fields whose picture number is not in
 * that list, and raises the counter of the first type test each remaining field passes. Container
 * fields are not counted themselves; their child field list is walked with the same chain of tests
 * instead. A failure inside one container is swallowed and counting goes on, while any other
 * failure is written to the error log and ends the pass.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace ValvoTra
{
    internal static partial class ModHTML
    {
        private const string quot = "\"";

        /// <summary>
        /// Running totals, one per field type, filled only by GetHTMLFieldCount in this file; they
        /// start at zero and that method never resets them, so a second call adds onto the totals
        /// left by the first.
        /// </summary>
        private static int _dezimalCount = 0;

        private static int _schalterCount = 0;

        private static int _bitschalterCount = 0;

        private static int _menuCount = 0;

        private static int _appEndeCount = 0;

        private static int _asciiCount = 0;

        private static int _tasterCount = 0;

        private static int _bezeichnungCount = 0;

        private static int _rezeptLadenCount = 0;

        private static int _rezeptSpeichernCount = 0;

        private static int _rezeptLöschenCount = 0;

        private static int _aufrufCount = 0;

        /// <summary>
        /// Feld_MenüSchalter is tested after Feld_Menü in the chain, so a field that passes both
        /// tests is added to _menuCount, not here.
        /// </summary>
        private static int _menuSchalterCount = 0;

        private static int _analogCount = 0;

        private static int _ffsCount = 0;

        private static int _symbAniCount = 0;

        private static int _skalaCount = 0;

        private static int _sysFeldCount = 0;

        private static int _zeitCount = 0;

        private static int _datumCount = 0;

        private static int _meldeTextCount = 0;

        private static int _mediaCount = 0;

        private static int _chartCount = 0;

        private static int _linienDiagrammCount = 0;

        /// <summary>
        /// Last counter in the chain; a field that passes none of the type tests adds to no counter
        /// at all.
        /// </summary>
        private static int _logviewCount = 0;

        /// <summary>
        /// Fills the static counters from the global project, reading fieldProperties and
        /// webRemoteSettings.pictures and changing nothing but the counters; it takes no arguments
        /// and returns nothing, so callers read the results from the fields afterwards.
        /// </summary>
        private static void GetHTMLFieldCount()
        {
            try
            {
                // Both lists must exist and be non-empty; otherwise the method does nothing and
                // the counters keep whatever values they already held. The null checks come before
                // the Count reads, so a missing list is skipped rather than throwing.
                if (GlobalFile.glbProject.fieldProperties != null && GlobalFile.glbProject.fieldProperties.Count > 0 &&
                    GlobalFile.glbProject.webRemoteSettings.pictures != null && GlobalFile.glbProject.webRemoteSettings.pictures.Count > 0)
                {
                    // In a checked block an overflowing counter or index sum throws
                    // OverflowException instead of wrapping; that lands in the outer catch, so it
                    // is logged and the counts stay as far as they got.
                    checked
                    {
                        // The bound is read once before the loop, and the Count > 0 guard above
                        // makes it at least 0, so the inclusive loop visits every index from 0 to
                        // Count - 1.
                        int lastIndex = GlobalFile.glbProject.fieldProperties.Count - 1;
                        for (int i = 0; i <= lastIndex; i++)
                        {
                            // Only fields on a listed picture are counted. Example: pictures {1,
                            // 3}; a Feld_Dezimal on picture 1, another on picture 2, and a
                            // Container on picture 3 holding a Feld_Taster and a Feld_Dezimal give
                            // _dezimalCount +2 and _tasterCount +1, while the picture-2 field is
                            // skipped.
                            if (!GlobalFile.glbProject.webRemoteSettings.pictures.Contains(GlobalFile.glbProject.fieldProperties[i].BildNr))
                                continue;

                            // IsInstanceOfType is also true for subclasses, and the else-if chain
                            // stops at the first match, so each field raises at most one counter
                            // and the order of the tests decides which one.
                            if (typeof(Feld_Dezimal).IsInstanceOfType(GlobalFile.glbProject.fieldProperties[i]))
                                _dezimalCount++;
                            else if (typeof(Feld_Schalter).IsInstanceOfType(GlobalFile.glbProject.fieldProperties[i]))
                                _schalterCount++;
                            else if (typeof(Feld_BitSchalter).IsInstanceOfType(GlobalFile.glbProject.fieldProperties[i]))
                                _bitschalterCount++;
                            else if (typeof(Feld_Menü).IsInstanceOfType(GlobalFile.glbProject.fieldProperties[i]))
                                _menuCount++;
                            else if (typeof(Feld_ApplikationEnde).IsInstanceOfType(GlobalFile.glbProject.fieldProperties[i]))
                                _appEndeCount++;
                            else if (typeof(Feld_ASCII).IsInstanceOfType(GlobalFile.glbProject.fieldProperties[i]))
                                _asciiCount++;
                            else if (typeof(Feld_Taster).IsInstanceOfType(GlobalFile.glbProject.fieldProperties[i]))
                                _tasterCount++;
                            else if (typeof(Feld_Bezeichnung).IsInstanceOfType(GlobalFile.glbProject.fieldProperties[i]))
                                _bezeichnungCount++;
                            else if (typeof(Feld_RezeptLaden).IsInstanceOfType(GlobalFile.glbProject.fieldProperties[i]))
                                _rezeptLadenCount++;
                            else if (typeof(Feld_RezeptSpeichern).IsInstanceOfType(GlobalFile.glbProject.fieldProperties[i]))
                                _rezeptSpeichernCount++;
                            else if (typeof(Feld_RezeptLöschen).IsInstanceOfType(GlobalFile.glbProject.fieldProperties[i]))
                                _rezeptLöschenCount++;
                            else if (typeof(Feld_Aufruf).IsInstanceOfType(GlobalFile.glbProject.fieldProperties[i]))
                                _aufrufCount++;
                            else if (typeof(Feld_MenüSchalter).IsInstanceOfType(GlobalFile.glbProject.fieldProperties[i]))
                                _menuSchalterCount++;
                            else if (typeof(Feld_AnalogBalken).IsInstanceOfType(GlobalFile.glbProject.fieldProperties[i]))
                                _analogCount++;
                            else if (typeof(Feld_FormFarbSchalter).IsInstanceOfType(GlobalFile.glbProject.fieldProperties[i]))
                                _ffsCount++;
                            else if (typeof(Feld_SymbolAnimation).IsInstanceOfType(GlobalFile.glbProject.fieldProperties[i]))
                                _symbAniCount++;
                            else if (typeof(Feld_Zeit).IsInstanceOfType(GlobalFile.glbProject.fieldProperties[i]))
                                _zeitCount++;
                            else if (typeof(Feld_Datum).IsInstanceOfType(GlobalFile.glbProject.fieldProperties[i]))
                                _datumCount++;
                            else if (typeof(Feld_MeldeText).IsInstanceOfType(GlobalFile.glbProject.fieldProperties[i]))
                                _meldeTextCount++;
                            else if (typeof(Skala).IsInstanceOfType(GlobalFile.glbProject.fieldProperties[i]))
                                _skalaCount++;
                            else if (typeof(Systemfeld).IsInstanceOfType(GlobalFile.glbProject.fieldProperties[i]))
                                _sysFeldCount++;
                            else if (typeof(Feld_Media).IsInstanceOfType(GlobalFile.glbProject.fieldProperties[i]))
                                _mediaCount++;
                            else if (typeof(Feld_Chart).IsInstanceOfType(GlobalFile.glbProject.fieldProperties[i]))
                                _chartCount++;
                            else if (typeof(Feld_LinienDiagramm).IsInstanceOfType(GlobalFile.glbProject.fieldProperties[i]))
                                _linienDiagrammCount++;
                            else if (typeof(LogView).IsInstanceOfType(GlobalFile.glbProject.fieldProperties[i]))
                                _logviewCount++;
                            else if (typeof(Container).IsInstanceOfType(GlobalFile.glbProject.fieldProperties[i]))
                            {
                                // Declared outside the try so the finally block can clear them
                                // whether or not the container's data could be read.
                                Container container = null;
                                ContainerData containerData = null;
                                try
                                {
                                    container = (Container)GlobalFile.glbProject.fieldProperties[i];
                                    // The child list comes from the container's data object, which
                                    // is checked for null and emptiness before use.
                                    containerData = container.getData();
                                    // A container with no data, no list or an empty list adds
                                    // nothing to any counter.
                                    if (containerData != null && containerData.FieldList != null &&
                                        containerData.FieldList.Count > 0)
                                    {
                                        int firstFieldIndex = 0;
                                        int lastFieldIndex = containerData.FieldList.Count - 1;
                                        // Children are not filtered by picture number; the
                                        // container's own BildNr, checked above, decides for all
                                        // of them.
                                        for (int j = firstFieldIndex; j <= lastFieldIndex; j++)
                                        {
                                            // Same chain as the top level but with no Container
                                            // branch, so a container nested inside a container is
                                            // not counted and its own children are not visited.
                                            if (typeof(Feld_Dezimal).IsInstanceOfType(containerData.FieldList[j]))
                                                _dezimalCount++;
                                            else if (typeof(Feld_Schalter).IsInstanceOfType(containerData.FieldList[j]))
                                                _schalterCount++;
                                            else if (typeof(Feld_BitSchalter).IsInstanceOfType(containerData.FieldList[j]))
                                                _bitschalterCount++;
                                            else if (typeof(Feld_Menü).IsInstanceOfType(containerData.FieldList[j]))
                                                _menuCount++;
                                            else if (typeof(Feld_ApplikationEnde).IsInstanceOfType(containerData.FieldList[j]))
                                                _appEndeCount++;
                                            else if (typeof(Feld_ASCII).IsInstanceOfType(containerData.FieldList[j]))
                                                _asciiCount++;
                                            else if (typeof(Feld_Taster).IsInstanceOfType(containerData.FieldList[j]))
                                                _tasterCount++;
                                            else if (typeof(Feld_Bezeichnung).IsInstanceOfType(containerData.FieldList[j]))
                                                _bezeichnungCount++;
                                            else if (typeof(Feld_RezeptLaden).IsInstanceOfType(containerData.FieldList[j]))
                                                _rezeptLadenCount++;
                                            else if (typeof(Feld_RezeptSpeichern).IsInstanceOfType(containerData.FieldList[j]))
                                                _rezeptSpeichernCount++;
                                            else if (typeof(Feld_RezeptLöschen).IsInstanceOfType(containerData.FieldList[j]))
                                                _rezeptLöschenCount++;
                                            else if (typeof(Feld_Aufruf).IsInstanceOfType(containerData.FieldList[j]))
                                                _aufrufCount++;
                                            else if (typeof(Feld_MenüSchalter).IsInstanceOfType(containerData.FieldList[j]))
                                                _menuSchalterCount++;
                                            else if (typeof(Feld_AnalogBalken).IsInstanceOfType(containerData.FieldList[j]))
                                                _analogCount++;
                                            else if (typeof(Feld_FormFarbSchalter).IsInstanceOfType(containerData.FieldList[j]))
                                                _ffsCount++;
                                            else if (typeof(Feld_SymbolAnimation).IsInstanceOfType(containerData.FieldList[j]))
                                                _symbAniCount++;
                                            else if (typeof(Feld_Zeit).IsInstanceOfType(containerData.FieldList[j]))
                                                _zeitCount++;
                                            else if (typeof(Feld_Datum).IsInstanceOfType(containerData.FieldList[j]))
                                                _datumCount++;
                                            else if (typeof(Feld_MeldeText).IsInstanceOfType(containerData.FieldList[j]))
                                                _meldeTextCount++;
                                            else if (typeof(Skala).IsInstanceOfType(containerData.FieldList[j]))
                                                _skalaCount++;
                                            else if (typeof(Systemfeld).IsInstanceOfType(containerData.FieldList[j]))
                                                _sysFeldCount++;
                                            else if (typeof(Feld_Media).IsInstanceOfType(containerData.FieldList[j]))
                                                _mediaCount++;
                                            else if (typeof(Feld_Chart).IsInstanceOfType(containerData.FieldList[j]))
                                                _chartCount++;
                                            else if (typeof(Feld_LinienDiagramm).IsInstanceOfType(containerData.FieldList[j]))
                                                _linienDiagrammCount++;
                                            else if (typeof(LogView).IsInstanceOfType(containerData.FieldList[j]))
                                                _logviewCount++;
                                        }
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // The exception is recorded in the Visual Basic Err state and
                                    // cleared at once, so nothing is logged and the outer loop
                                    // goes on with the next field; counts already added for
                                    // earlier children of this container stay.
                                    ProjectData.SetProjectError(ex);
                                    ProjectData.ClearProjectError();
                                }
                                finally
                                {
                                    // Drops both references after each container, whether its
                                    // children were counted or an exception was swallowed.
                                    container = null;
                                    containerData = null;
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Reached by any failure outside a container's own try block, such as an overflow
                // in the checked arithmetic or an exception while reading a field's BildNr;
                // counting stops at that field.
                ProjectData.SetProjectError(ex);
                Exception exception = ex;
                // The full exception text, stack trace included, goes to the project's error log,
                // and the counters keep what was added before the failure.
                GlobalFile.WriteToErrorLog(exception.ToString());
                // Clears the Err state so no error stays pending; the method then returns
                // normally.
                ProjectData.ClearProjectError();
            }
        }
    }
}
