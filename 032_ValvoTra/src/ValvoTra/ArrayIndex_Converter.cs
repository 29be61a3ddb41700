/*
 * Lets a property grid show and edit an integer array index as a named element when the selected
 * field's variable has type code 8 and its address belongs to one of two known function block
 * types. ConvertTo and GetStandardValues follow the same path. Each takes the first selected grid
 * object and unwraps it to a switch, decimal or analog bar field. It reads the group and variable
 * numbers from Adresse, checks the variable type in the project's VDF table, and asks
 * Check_4_FB_in_VDF for the block type. Element names come from the language table and carry their
 * index as "index=N" plus one closing character, which ConvertFrom parses back into the integer.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.Text;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public class ArrayIndex_Converter : TypeConverter
    {

        public ArrayIndex_Converter()
        {
        }

        /// <summary>
        /// Returning true lets the grid offer the GetStandardValues entries as a drop-down list.
        /// </summary>
        public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
        {
            return true;
        }

        public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
        {

            // Only int to string is translated. Every path that finds no matching named element
            // ends at the base converter, which shows the plain number.
            if (destinationType == typeof(string) && value is int)
            {
                int WertText = Conversions.ToInteger(value);

                object Auswahl;
                // Feld stays null, and GR and PV stay 0, unless the first selected object is a
                // wrapper around one of the three field types.
                Feld Feld = null;
                int GR=0, PV=0;
                if (GlobalFile.frmProperties0.PropertyGrid.SelectedObjects.Length > 0)
                {
                    Auswahl = GlobalFile.frmProperties0.PropertyGrid.SelectedObjects[0];
                    // The wrapper is unwrapped through late binding, which resolves member names
                    // without regard to case, so "unwrap" and "Unwrap" reach the same member. Each
                    // type test unwraps again, and a later matching test would overwrite Feld, GR
                    // and PV.
                    if (Auswahl is ValvoTra.CustomPropertyGrid.cPropertyDescriptorWrapper)
                    {
                        if (NewLateBinding.LateGet(Auswahl, null, "unwrap", new object[0], null, null, null) is Feld_Schalter)
                        {
                            Feld = (Feld_Schalter)NewLateBinding.LateGet(Auswahl, null, "Unwrap", new object[0], null, null, null);
                            GR = ((Feld_Schalter)Feld).Adresse.GR;
                            PV = ((Feld_Schalter)Feld).Adresse.PV;
                        }
                        if (NewLateBinding.LateGet(Auswahl, null, "unwrap", new object[0], null, null, null) is Feld_Dezimal)
                        {
                            Feld = (Feld_Dezimal)NewLateBinding.LateGet(Auswahl, null, "Unwrap", new object[0], null, null, null);
                            GR = ((Feld_Dezimal)Feld).Adresse.GR;
                            PV = ((Feld_Dezimal)Feld).Adresse.PV;
                        }
                        if (NewLateBinding.LateGet(Auswahl, null, "unwrap", new object[0], null, null, null) is Feld_AnalogBalken)
                        {
                            Feld = (Feld_AnalogBalken)NewLateBinding.LateGet(Auswahl, null, "Unwrap", new object[0], null, null, null);
                            GR = ((Feld_AnalogBalken)Feld).Adresse.GR;
                            PV = ((Feld_AnalogBalken)Feld).Adresse.PV;
                        }
                    }
                }

                if (Feld != null)
                {
                    // GR and PV index the two-dimensional VDF table. VariablenTyp 8 is the only
                    // type for which named elements are looked up; any other type falls back to
                    // the plain number.
                    byte vartype = GlobalFile.glbProject.VDF[GR, PV].VariablenTyp;
                    bool isBool_Arr = false;
                    if (vartype == 8)
                        isBool_Arr = true;

                    if (isBool_Arr)
                    {
                        // check FB
                        string FB_TYP = Check_4_FB_in_VDF(GR, PV);
                        // Check_4_FB_in_VDF returns an empty string when no block uses this
                        // address, so the length test skips the lookup in that case.
                        if (FB_TYP != null)
                            if (FB_TYP.Length > 0)
                            {
                                // The block type is lowered before a binary comparison, so any
                                // casing of the two known type names matches.
                                string tmp = FB_TYP.ToLower();
                                if (Operators.CompareString(tmp, "daysumarray.fb", false) == 0)
                                {
                                    // The daysum block has 172 named elements, with keys suffixed
                                    // 0 to 171 inclusive.
                                    int maxs = 171;
                                    int idx;
                                    //    'FB_Daysum
                                    for (idx = 0; idx <= maxs; idx++)
                                    {
                                        string name = GlobalFile.Language.GetString("*daysumarray.fb_array_" + idx);
                                        // InStr is 1-based and returns 0 when "index=" is absent,
                                        // and such names are skipped.
                                        int pos = Strings.InStr(1, name.ToLower(), "index=", Constants.vbBinaryCompare);
                                        if (pos > 0)
                                        {
                                            // Right keeps everything after "index=", which is the
                                            // length minus the pos - 1 leading characters minus
                                            // the 6 of "index=". For "Tag (index=12)", length 14
                                            // and pos 6 leave 3 characters, "12)". Left then drops
                                            // the closing character, leaving "12", which must
                                            // parse as an integer or ToInteger throws.
                                            string tmpstr = Strings.Right(name, name.Length - pos - 5);
                                            tmpstr = Strings.Left(tmpstr, tmpstr.Length - 1);
                                            if (Conversions.ToInteger(tmpstr) == WertText)
                                            {
                                                // The first element whose parsed index equals the
                                                // value is returned as its full localized name.
                                                return name;
                                            }
                                        }
                                    }
                                }
                                else if (Operators.CompareString(tmp, "counterstatsay.fb", false) == 0)
                                {
                                    // The counter block has 122 named elements, with keys suffixed
                                    // 0 to 121 inclusive.
                                    int maxs = 121;
                                    int idx;
                                    //    'FB_Count
                                    for (idx = 0; idx <= maxs; idx++)
                                    {
                                        string name = GlobalFile.Language.GetString("*counterstatsay.fb_array_" + idx);
                                        int pos = Strings.InStr(1, name.ToLower(), "index=", Constants.vbBinaryCompare);
                                        if (pos > 0)
                                        {
                                            string tmpstr = Strings.Right(name, name.Length - pos - 5);
                                            tmpstr = Strings.Left(tmpstr, tmpstr.Length - 1);
                                            if (Conversions.ToInteger(tmpstr) == WertText)
                                            {
                                                return name;
                                            }
                                        }
                                    }
                                }
                            }
                    }
                }
            }

            return base.ConvertTo(context, culture, value, destinationType);
        }

        public override bool CanConvertFrom(ITypeDescriptorContext context, System.Type sourceType)
        {
            if (sourceType == typeof(string))
            {
                return true;
            }
            return base.CanConvertFrom(context, sourceType);
        }

        public override object ConvertFrom(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
        {
            if (value is string)
            {
                // Any text carrying an "index=N" tag is parsed the same way as in ConvertTo.
                // Whatever stands before the tag, such as the "FB " prefix added in
                // GetStandardValues, is ignored.
                int pos = Strings.InStr(1, value.ToString().ToLower(), "index=", Constants.vbBinaryCompare);
                if (pos > 0)
                {
                    string idx = Strings.Right(value.ToString(), value.ToString().Length - pos - 5);
                    idx = Strings.Left(idx, idx.Length - 1);
                    return Conversions.ToInteger(idx);
                }
                else
                {
                    // Blank or whitespace-only text becomes index 0. Other text without a tag must
                    // be a plain integer, otherwise ToInteger throws.
                    if(value.ToString().Trim().Length < 1)
                        return 0;
                    else
                        return Conversions.ToInteger(value);
                }
            }
            return base.ConvertFrom(context, culture, value);
        }

        public override System.ComponentModel.TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            // Any exception while reading the selection or building the list is caught, and the
            // method then returns a null collection.
            try
                {
                    object Auswahl;
                Feld Feld = null;
                int GR =0, PV =0;
                if (GlobalFile.frmProperties0.PropertyGrid.SelectedObjects.Length > 0)
                {
                    Auswahl = GlobalFile.frmProperties0.PropertyGrid.SelectedObjects[0];
                    if (Auswahl is ValvoTra.CustomPropertyGrid.cPropertyDescriptorWrapper)
                    {
                        if (NewLateBinding.LateGet(Auswahl, null, "unwrap", new object[0], null, null, null) is Feld_Schalter)
                        {
                            Feld = (Feld_Schalter)NewLateBinding.LateGet(Auswahl, null, "Unwrap", new object[0], null, null, null);
                            GR = ((Feld_Schalter)Feld).Adresse.GR;
                            PV = ((Feld_Schalter)Feld).Adresse.PV;
                        }
                        if (NewLateBinding.LateGet(Auswahl, null, "unwrap", new object[0], null, null, null) is Feld_Dezimal)
                        {
                            Feld = (Feld_Dezimal)NewLateBinding.LateGet(Auswahl, null, "Unwrap", new object[0], null, null, null);
                            GR = ((Feld_Dezimal)Feld).Adresse.GR;
                            PV = ((Feld_Dezimal)Feld).Adresse.PV;
                        }
                        if (NewLateBinding.LateGet(Auswahl, null, "unwrap", new object[0], null, null, null) is Feld_AnalogBalken)
                        {
                            Feld = (Feld_AnalogBalken)NewLateBinding.LateGet(Auswahl, null, "Unwrap", new object[0], null, null, null);
                            GR = ((Feld_AnalogBalken)Feld).Adresse.GR;
                            PV = ((Feld_AnalogBalken)Feld).Adresse.PV;
                        }
                    }
                }

                // The selection and address steps repeat ConvertTo's, so both methods agree on
                // which block's element names apply.
                if (Feld != null)
                    {
                        byte vartype = GlobalFile.glbProject.VDF[GR, PV].VariablenTyp;
                        bool isBool_Arr = false;
                        if (vartype == 8)
                            isBool_Arr = true;

                        if (isBool_Arr)
                        {
                            // check FB
                            string FB_TYP = Check_4_FB_in_VDF(GR, PV);
                            if (FB_TYP != null)
                                if (FB_TYP.Length > 0)
                                {
                                    string tmp = FB_TYP.ToLower();
                                    if (Operators.CompareString(tmp, "daysumarray.fb", false) == 0)
                                    {
                                        int maxs = 171;
                                        int idx;
                                        System.Collections.Generic.List<string> mylist = new System.Collections.Generic.List<string>();
                                        //    'FB_Daysum
                                        for (idx = 0; idx <= maxs; idx++)
                                        {
                                            // Each entry is the localized name prefixed with "FB
                                            // ". List position equals the key suffix, 0 to 171.
                                            mylist.Add("FB " + GlobalFile.Language.GetString( "*daysumarray.fb_array_" + idx));
                                        }
                                        return new System.ComponentModel.TypeConverter.StandardValuesCollection(mylist);
                                    }
                                    else if (Operators.CompareString(tmp, "counterstatsay.fb", false) == 0)
                                    {
                                        int maxs = 121;
                                        int idx;
                                        System.Collections.Generic.List<string> mylist = new System.Collections.Generic.List<string>();
                                        //    'FB_Count
                                        for (idx = 0; idx <= maxs; idx++)
                                        {

                                            // Same scheme as the daysum list, with positions 0 to
                                            // 121.
                                            mylist.Add("FB " + GlobalFile.Language.GetString("*counterstatsay.fb_array_" + idx));
                                        }
                                        return new System.ComponentModel.TypeConverter.StandardValuesCollection(mylist);
                                    }
                                }
                        }
                    }
                    // Reached when no field is selected, the variable type is not 8, or the
                    // address belongs to no recognised block type.
                    return null;
                }
            catch (Exception Exc) {
                    // SetProjectError and ClearProjectError set and then reset the Visual Basic
                    // Err object before the default null is returned.
                    ProjectData.SetProjectError(Exc);
                    var result = default(System.ComponentModel.TypeConverter.StandardValuesCollection);
                    ProjectData.ClearProjectError();
                    return result;
                }
           }
        /// <summary>
        /// Searches the global function block list for the first block that uses address gr/pv in
        /// an input or output parameter, and returns that block's Typ. Within each block, inputs
        /// are checked before outputs, and blocks are checked in list order, so the earliest match
        /// wins. Returns an empty string if the list is null or empty, or if nothing matches.
        /// </summary>
        private string Check_4_FB_in_VDF(int gr, int pv)
        {
            if (GlobalFile.GLB_FB_LIST != null && GlobalFile.GLB_FB_LIST.Count > 0)
            {
                foreach (structFB tmpFB in GlobalFile.GLB_FB_LIST)
                {
                    // The loops stop at In_ParameterLength - 1 and Out_ParameterLength - 1, so
                    // those length fields, not the array sizes, bound the search.
                    for (int myIndex = 0, loopTo = tmpFB.In_ParameterLength - 1; myIndex <= loopTo; myIndex++)
                    {
                        if (gr == tmpFB.In_Parameter[myIndex].GR && pv == tmpFB.In_Parameter[myIndex].PV)
                        {
                            return tmpFB.Typ;
                        }
                    }
                    for (int myIndex = 0, loopTo1 = tmpFB.Out_ParameterLength - 1; myIndex <= loopTo1; myIndex++)
                    {
                        if (gr == tmpFB.Out_Parameter[myIndex].GR && pv == tmpFB.Out_Parameter[myIndex].PV)
                        {
                            return tmpFB.Typ;
                        }
                    }
                }
            }

            return "";
        }
    }
}
