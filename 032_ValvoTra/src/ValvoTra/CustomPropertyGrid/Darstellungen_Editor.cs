/*
 * Supplies four modal property-grid editors that open settings dialogs for field objects.
 * ViewEditor and ExtendedViewEditor unwrap the selected cPropertyDescriptorWrapper objects into
 * Feld instances. When several fields are selected, they check that all of them fall in one
 * compatible type group before opening frmDarstellung or frmDarstellungV9, and they hand back the
 * string "..." as the edited value. InfoTextSelector and BezeichnungTextSelector turn a one-based
 * text number into a preselected dialog row. They then map the dialog's result to a new number,
 * zero, or the unchanged value. The editors share no state, and each call builds its own dialog.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.ComponentModel;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using System.Drawing.Design;

namespace ValvoTra.CustomPropertyGrid
{
    /// <summary>
    /// Opens frmDarstellung for one field or for a multi-selection whose fields all belong to one
    /// of the type groups tested below.
    /// </summary>
    public class ViewEditor : UITypeEditor
    {

        public ViewEditor() : base()
        {
        }


        /// <summary>
        /// Modal makes the property grid show an ellipsis button, and pressing it calls EditValue.
        /// </summary>
        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.Modal;
        }


        public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
        {
            // With several objects selected the grid passes an array as Instance; otherwise
            // Instance is a single wrapper, handled after this block.
            if (Information.IsArray(RuntimeHelpers.GetObjectValue(context.Instance)))
            {
                var Lst = new List<Feld>();
                // Every element is cast to cPropertyDescriptorWrapper and its Unwrap to Feld, so
                // an element of another type throws InvalidCastException.
                foreach (cPropertyDescriptorWrapper W in (IEnumerable)context.Instance)
                    Lst.Add((Feld)W.Unwrap);
                bool Bln = true;
                bool BlnValue;
                BlnValue = true;
                // Because is binds tighter than ==, each test compares true with whether the first
                // field has the type, so the first field picks the group. The loop then clears Bln
                // at the first field outside that group. If the first field fits no group, no loop
                // runs and Bln stays true.
                if (BlnValue == (object)Lst[0] is Feld_Dezimal)
                {
                    foreach (Feld F in Lst)
                    {
                        if (!(F is Feld_Dezimal))
                        {
                            Bln = false;
                            break;
                        }
                    }
                }
                else if (BlnValue == (object)Lst[0] is Feld_MeldeText)
                {
                    foreach (Feld F in Lst)
                    {
                        if (!(F is Feld_MeldeText))
                        {
                            Bln = false;
                            break;
                        }
                    }
                }
                else if (BlnValue == (object)Lst[0] is Feld_AnalogBalken)
                {
                    foreach (Feld F in Lst)
                    {
                        if (!(F is Feld_AnalogBalken))
                        {
                            Bln = false;
                            break;
                        }
                    }
                }
                else if (BlnValue == (object)Lst[0] is Feld_Tabelle)
                {
                    foreach (Feld F in Lst)
                    {
                        if (!(F is Feld_Tabelle))
                        {
                            Bln = false;
                            break;
                        }
                    }
                }
                else if (BlnValue == (object)Lst[0] is Feld_SymbolAnimation)
                {
                    foreach (Feld F in Lst)
                    {
                        if (!(F is Feld_SymbolAnimation))
                        {
                            Bln = false;
                            break;
                        }
                    }
                }
                else if (BlnValue == (object)Lst[0] is Feld_Schalter | BlnValue == (object)Lst[0] is Feld_BitSchalter | BlnValue == (object)Lst[0] is Feld_MenüSchalter | BlnValue == (object)Lst[0] is Feld_Taster)
                {
                    foreach (Feld F in Lst)
                    {
                        if (!(F is Feld_Schalter | F is Feld_BitSchalter | F is Feld_MenüSchalter | F is Feld_Taster))
                        {
                            Bln = false;
                            break;
                        }
                    }
                }
                else if (BlnValue == (object)Lst[0] is Feld_Menü | BlnValue == (object)Lst[0] is Feld_ApplikationEnde | BlnValue == (object)Lst[0] is Feld_Aufruf | BlnValue == (object)Lst[0] is Feld_RezeptSpeichern | BlnValue == (object)Lst[0] is Feld_RezeptLaden | BlnValue == (object)Lst[0] is Feld_RezeptLöschen | BlnValue == (object)Lst[0] is Feld_DBReport | BlnValue == (object)Lst[0] is Feld_TextReport | BlnValue == (object)Lst[0] is Feld_MeldeStatistik | BlnValue == (object)Lst[0] is Feld_Tastentransfer | BlnValue == (object)Lst[0] is DBDataProvider)
                {
                    foreach (Feld F in Lst)
                    {
                        if (!(F is Feld_Menü | F is Feld_ApplikationEnde | F is Feld_Aufruf | F is Feld_RezeptSpeichern | F is Feld_RezeptLaden | F is Feld_RezeptLöschen | F is Feld_DBReport | F is Feld_TextReport | F is Feld_MeldeStatistik | F is Feld_Tastentransfer | F is DBDataProvider))
                        {
                            Bln = false;
                            break;
                        }
                    }
                }
                else if (BlnValue == (object)Lst[0] is Systemfeld)
                {
                    foreach (Feld F in Lst)
                    {
                        if (!(F is Systemfeld))
                        {
                            Bln = false;
                            break;
                        }
                    }
                }
                else if (BlnValue == (object)Lst[0] is Feld_TimeLine)
                {
                    foreach (Feld F in Lst)
                    {
                        if (!(F is Feld_TimeLine))
                        {
                            Bln = false;
                            break;
                        }
                    }
                }
                // Example: a Feld_Dezimal selected together with a Feld_MeldeText sets Bln to
                // false, so no dialog opens, yet the method still returns "...".
                if (Bln)
                {
                    var Dlg = new frmDarstellung(Lst);
                    Dlg.ShowDialog();
                }
                // The same string is returned whether or not the dialog was shown or what it
                // returned.
                return "...";
            }

            // For a single selection the one unwrapped field goes to the frmDarstellung
            // constructor that takes a single Feld, not a list.
            var Dlg1 = new frmDarstellung((Feld)((cPropertyDescriptorWrapper)context.Instance).Unwrap);
            Dlg1.ShowDialog();
            return "...";
        }

    }

    /// <summary>
    /// Opens frmDarstellungV9 for one field or a multi-selection, disposing the dialog after it
    /// closes.
    /// </summary>
    public class ExtendedViewEditor : UITypeEditor
    {

        public ExtendedViewEditor() : base()
        {
        }


        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.Modal;
        }


        public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
        {
            if (Information.IsArray(RuntimeHelpers.GetObjectValue(context.Instance)))
            {
                var Lst = new List<Feld>();
                foreach (cPropertyDescriptorWrapper W in (IEnumerable)context.Instance)
                    Lst.Add((Feld)W.Unwrap);
                bool Bln = true;
                bool BlnValue;
                BlnValue = true;
                // Only the Feld_Schalter_V9 group is checked, so when the first field has another
                // type Bln stays true and the dialog opens for any mix of fields.
                if (BlnValue == (object)Lst[0] is Feld_Schalter_V9)
                {
                    foreach (Feld F in Lst)
                    {
                        if (!(F is Feld_Schalter_V9))
                        {
                            Bln = false;
                            break;
                        }
                    }
                }
                if (Bln)
                {
                    var Dlg = new frmDarstellungV9(Lst);
                    Dlg.ShowDialog();
                    Dlg.Dispose();
                }
            }
            else
            {
                var Lst = new List<Feld>();
                // The single field is wrapped in a one-element list so both cases use the same
                // frmDarstellungV9 constructor.
                Lst.Add((Feld)((cPropertyDescriptorWrapper)context.Instance).Unwrap);
                var Dlg = new frmDarstellungV9(Lst);
                Dlg.ShowDialog();
                Dlg.Dispose();
            }
            return "...";
        }

    }

    /// <summary>
    /// Lets the user pick an entry in frmInfotexte and stores its one-based row number.
    /// </summary>
    public class InfoTextSelector : UITypeEditor
    {

        public InfoTextSelector() : base()
        {
        }

        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.Modal;
        }

            
        public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
        {
            int Index = 0;

            // Only a boxed int from 1 to 4096 is taken as a preset and made zero-based. For
            // example, 5 becomes row 4, while null, 0 or 5000 leave row 0.
            if (value is int && Conversions.ToInteger(value) >= 1 && Conversions.ToInteger(value) <= 4096)
                Index = Conversions.ToInteger(value) - 1;
            var Dlg = new frmInfotexte(1, Index);
            // The DialogResult is cast to MsgBoxResult; Ok and No have the same numeric values (1
            // and 7) in both enums, so the cases match the dialog's OK and No results.
            switch ((MsgBoxResult)Dlg.ShowDialog())
            {
                case MsgBoxResult.Ok   // OK/Übernehmen
             :
                    {
                        // Converts the selected zero-based row back to a one-based number, so row
                        // 9 is stored as 10.
                        return (object)(Dlg.dgvInfoTexte.CurrentRow.Index + 1);
                    }

                case MsgBoxResult.No   // Löschen
             :
                    {
                        // Zero lies outside the accepted 1 to 4096 range, so the next edit opens
                        // the dialog at row 0.
                        return (object)0;
                    }

                default:
                    {
                        // Cancel or any other result leaves the property value as it was.
                        return value;
                    }
            }
        }
    }

    /// <summary>
    /// Same selection protocol as InfoTextSelector, but with frmFeldTexte and its dgvFeldTexte
    /// grid.
    /// </summary>
    public class BezeichnungTextSelector : UITypeEditor
    {

        public BezeichnungTextSelector() : base()
        {
        }

        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.Modal;
        }

        
        public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
        {
            int Index = 0;

            // An int outside 1 to 4096, or a non-int value, leaves the preselected row at 0.
            if (value is int && Conversions.ToInteger(value) >= 1 && Conversions.ToInteger(value) <= 4096)
                Index = Conversions.ToInteger(value) - 1;
            var Dlg = new frmFeldTexte(1, Index);
            switch ((MsgBoxResult)Dlg.ShowDialog())
            {
                case MsgBoxResult.Ok   // OK/Übernehmen
             :
                    {
                        // The current row's zero-based index plus one becomes the stored number.
                        return (object)(Dlg.dgvFeldTexte.CurrentRow.Index + 1);
                    }

                case MsgBoxResult.No   // Löschen
             :
                    {
                        // Returning 0 takes the number out of the accepted range.
                        return (object)0;
                    }

                default:
                    {
                        return value;
                    }
            }
        }
    }

}
