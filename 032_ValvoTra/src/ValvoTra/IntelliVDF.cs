/*
 * Marks fields of the global project whose "Adresse" property holds a PVADR address matching that
 * of a given field, so that matching fields can be highlighted. getMatches reads the address
 * through reflection and compares it with either the other fields on the same picture or all other
 * fields in the project. Each match sets IsIntelliVDFMarked on both fields and refreshes them.
 * PV_Addresses_Match decides which address parts must be equal from
 * GlobalFile.IntelliVDFSensitivity, and reset clears all marks in the project and in the picture
 * list window.
 */
using System.Data;
using System.Reflection;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public class IntelliVDF
    {
        public enum IntelliVDFMode
        {
            Project,
            Picture
        }

        public IntelliVDF()
        {
        }

        /// <summary>
        /// Returns without marking anything when f has no properties, has no property named exactly
        /// "Adresse", holds a null address, or has a BitAnzahl of 0 or less. Other fields are
        /// skipped by the same rules.
        /// </summary>
        public static void getMatches(Feld f, IntelliVDFMode scope)
        {
            PropertyInfo pInfo = null;

            PropertyInfo[] props = Feld.getTypeProperties(f);
            if (props == null)
                return;

            for (int j = 0; j <= props.Length - 1; j++)
            {
                // Passing false for TextCompare makes this a binary, case-sensitive comparison, so
                // "adresse" is not found.
                if (Operators.CompareString(props[j].Name, "Adresse", false) == 0)
                {
                    pInfo = props[j];
                    break;
                }
            }

            if (pInfo == null)
                return;

            // The property value is cast directly, so an "Adresse" of another type throws
            // InvalidCastException.
            PVADR pv = (PVADR)pInfo.GetValue(f, null);
            if (pv != null)
            {
                if (pv.BitAnzahl <= 0)
                    return;

                if (scope == IntelliVDFMode.Picture)
                {
                    // Loop trough all Feld objects (fieldProperties) plus check for Bildnr == aktuelle Bildnr
                    
                    foreach (Feld f2 in GlobalFile.glbProject.fieldProperties)
                    {
                        // Picture scope excludes the source field by FeldNummer, not by reference,
                        // so any field on the same picture with the same FeldNummer is skipped
                        // too.
                        if (f2.BildNr == f.BildNr && f2.FeldNummer != f.FeldNummer)
                        {
                            // ok read the properties of this object
                            props = Feld.getTypeProperties(f2);
                            pInfo = null;

                            if (props != null)
                            {
                                for (int j = 0; j <= props.Length - 1; j++)
                                {
                                    if (Operators.CompareString(props[j].Name, "Adresse", false) == 0)
                                    {
                                        pInfo = props[j];
                                        break;
                                    }
                                }

                                // Read Properties
                                if (pInfo != null)
                                {
                                    PVADR pv2 = (PVADR)pInfo.GetValue(f2, null);
                                    if (pv2 != null)
                                    {
                                        if (pv2.BitAnzahl > 0)
                                        {

                                            if (PV_Addresses_Match(pv, pv2))
                                            {
                                                f2.IsIntelliVDFMarked = true;
                                                f.IsIntelliVDFMarked = true;

                                                f.Refresh();
                                                f2.Refresh();
                                            }
                                        }
                                        pv2 = null;
                                    }
                                }
                            }
                        }
                    }
                }
                else
                {
                    bool marked = false;
                    foreach (Feld f2 in GlobalFile.glbProject.fieldProperties)
                    {
                        // Project scope excludes only the same object, so fields on every picture
                        // are compared.
                        if ((object)f2 != (object)f)
                        {
                            props = Feld.getTypeProperties(f2);
                            pInfo = null;

                            if (props != null)
                            {
                                for (int j = 0; j <= props.Length - 1; j++)
                                {
                                    if (Operators.CompareString(props[j].Name, "Adresse", false) == 0)
                                    {
                                        pInfo = props[j];
                                        break;
                                    }
                                }

                                // Read Properties
                                if (pInfo != null)
                                {
                                    PVADR pv2 = (PVADR)pInfo.GetValue(f2, null);
                                    if (pv2 != null)
                                    {
                                        if (pv2.BitAnzahl > 0)
                                        {
                                            if (PV_Addresses_Match(pv, pv2))
                                            {
                                                f2.IsIntelliVDFMarked = true;
                                                f.IsIntelliVDFMarked = true;
                                                f.Refresh();
                                                f2.Refresh();
                                                marked = true;
                                            }

                                            // The flag is cleared right away, so the picture list
                                            // is told about f2's BildNr once per match. A picture
                                            // with several matches is reported several times.
                                            if (marked)
                                            {
                                                marked = false;
                                                if (GlobalFile.frmPictureListe0 != null)
                                                    GlobalFile.frmPictureListe0.SetIntelliVDFMarking(f2.BildNr);
                                            }
                                        }
                                        pv2 = null;
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Each check runs only when IsBit16 reports the given position, 0 to 3, of
        /// IntelliVDFSensitivity: GR, PV, Offset and BitAnzahl in that order. When none of them is
        /// reported, any two addresses match.
        /// </summary>
        private static bool PV_Addresses_Match(PVADR pv1, PVADR pv2)
        {
            if (GlobalFile.IsBit16(GlobalFile.IntelliVDFSensitivity, 0))
            {
                if (pv1.GR != pv2.GR)
                    return false;
            }

            if (GlobalFile.IsBit16(GlobalFile.IntelliVDFSensitivity, 1))
            {
                if (pv1.PV != pv2.PV)
                    return false;
            }

            if (GlobalFile.IsBit16(GlobalFile.IntelliVDFSensitivity, 2))
            {
                if (pv1.Offset != pv2.Offset)
                    return false;
            }

            if (GlobalFile.IsBit16(GlobalFile.IntelliVDFSensitivity, 3))
            {
                if (pv1.BitAnzahl != pv2.BitAnzahl)
                    return false;
            }
            return true;
        }

        /// <summary>
        /// Clears marks on every field in fieldProperties, whatever picture it belongs to, then on
        /// the picture list window if one exists.
        /// </summary>
        public static void reset(int picNr)
        {
            // Reset all elements inside the project
            foreach (Feld f2 in GlobalFile.glbProject.fieldProperties)
            {
                f2.IsIntelliVDFMarked = false;
                f2.Refresh();
            }

            if (GlobalFile.frmPictureListe0 != null)
                GlobalFile.frmPictureListe0.ResetIntelliVDFMarking();
        }
    }
}
