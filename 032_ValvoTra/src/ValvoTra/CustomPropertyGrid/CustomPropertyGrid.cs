/*
 * Supplies Windows Forms PropertyGrid support for field objects: a property descriptor that
 * forwards to another descriptor, localized attributes for names, categories, descriptions,
 * read-only state and ordering, and modal type editors that open dialogs for editing. The
 * descriptor and the editors expect the grid's selected object to be a cPropertyDescriptorWrapper,
 * or an array of them for a multi-selection, and reach the real object through its Unwrap
 * property. Translated texts come from GlobalFile.Language. The editors also read the main
 * window's active document and the project's database connections from GlobalFile. Most editors
 * return either the new value or the unchanged input. The AdressInfo and INI editors return the
 * input unchanged, because they apply their changes through reflection or through an external file
 * instead.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.ComponentModel;
using System.Windows.Forms;
using System.Reflection;
using Microsoft.VisualBasic;
using System.Linq;


namespace ValvoTra.CustomPropertyGrid
{
    using System.Collections;
    using System.Drawing.Design;
    using System.Windows.Forms.Design;
    using System.Collections.Generic;
    using Microsoft.VisualBasic.CompilerServices;

    /// <summary>
    /// Forwards nearly every member to the wrapped descriptor, but first converts the component
    /// argument from a cPropertyDescriptorWrapper to the underlying object, so the grid can show
    /// wrapper objects while values are read and written on the wrapped instance.
    /// </summary>
    public class cCustomPropertyDescriptor : PropertyDescriptor
    {
        /// <summary>
        /// The descriptor that does the real work; every override except ReadOnly and DisplayName
        /// only passes through to it.
        /// </summary>
        private PropertyDescriptor _PropDesc;
        private Boolean _ReadOnly;
        /// <summary>
        /// Starts editable; only a ReadOnlyAttribute on the wrapped descriptor can change that
        /// later (see IsReadOnly).
        /// </summary>
        public cCustomPropertyDescriptor(PropertyDescriptor PropDesc)
            : base(PropDesc)
        {
            this._ReadOnly = false;
            this._PropDesc = PropDesc;
        }

        /// <summary>
        /// Takes the initial read-only flag from the caller, which a ReadOnlyAttribute on the
        /// wrapped descriptor still overrides when IsReadOnly is read.
        /// </summary>
        public cCustomPropertyDescriptor(PropertyDescriptor PropDesc, bool isReadOnly)
            : base(PropDesc)
        {
            this._ReadOnly = false;
            this._PropDesc = PropDesc;
            this.ReadOnly = isReadOnly;
        }

        /// <summary>
        /// Settable flag behind IsReadOnly; a later read of IsReadOnly may overwrite it with the
        /// attribute's value.
        /// </summary>
        public bool ReadOnly
        {
            get { return _ReadOnly; }
            set { _ReadOnly = value; }
        }

        public override string Category
        {
            get { return _PropDesc.Category; }
        }

        public override string DisplayName
        {
            get
            {
                // Resolves to this namespace's own DisplayNameAttribute, not the
                // System.ComponentModel one, because types in the enclosing namespace win name
                // lookup. The order is the translated attribute text, then a non-empty DisplayName
                // from the wrapped descriptor, then the raw property Name. For example, a property
                // "Breite" with no attribute and an empty DisplayName shows as "Breite".
                DisplayNameAttribute attr = (DisplayNameAttribute)_PropDesc.Attributes[typeof(DisplayNameAttribute)];
                if (!Information.IsNothing(attr))
                {
                    return attr.ToString();
                }
                else if (!(_PropDesc.DisplayName ==null) && _PropDesc.DisplayName.CompareTo(string.Empty) != 0)
                {
                    return _PropDesc.DisplayName;
                }
                else
                {
                    return _PropDesc.Name;
                }
            }
        }

        public override System.Type ComponentType
        {
            get { return _PropDesc.ComponentType; }
        }

        public override bool IsReadOnly
        {
            get
            {
                // Also resolves to this namespace's ReadOnlyAttribute. When it is present its
                // value is written into _ReadOnly, so the attribute beats both the constructor
                // argument and the ReadOnly setter from then on.
                ReadOnlyAttribute attr = (ReadOnlyAttribute)_PropDesc.Attributes[typeof(ReadOnlyAttribute)];
                if (!Information.IsNothing(attr))
                {
                    _ReadOnly = attr.isReadOnly;
                }
                return _ReadOnly;
            }
        }

        public override System.Type PropertyType
        {
            get { return _PropDesc.PropertyType; }
        }

        /// <summary>
        /// The component must be a cPropertyDescriptorWrapper; the direct cast throws
        /// InvalidCastException for anything else, and it also applies to ResetValue, SetValue and
        /// ShouldSerializeValue.
        /// </summary>
        public override bool CanResetValue(object component)
        {
            return _PropDesc.CanResetValue(((cPropertyDescriptorWrapper)component).Unwrap);
        }

        /// <summary>
        /// Only GetValue checks for null; a null component yields null without touching the wrapped
        /// descriptor.
        /// </summary>
        public override object GetValue(object component)
        {
            if (component != null)
            {
                return _PropDesc.GetValue(((cPropertyDescriptorWrapper)component).Unwrap);
            }
            else
            {
                return null;
            }
        }

        public override void ResetValue(object component)
        {
            _PropDesc.ResetValue(((cPropertyDescriptorWrapper)component).Unwrap);
        }

        /// <summary>
        /// Any exception thrown by the wrapped setter is caught and recorded and then cleared
        /// through VB ProjectData, so the grid receives no error and the old value stays in place.
        /// </summary>
        public override void SetValue(object component, object value)
        {
            try
            {
                _PropDesc.SetValue(((cPropertyDescriptorWrapper)component).Unwrap, value);

            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception ex1 = ex;
                ProjectData.ClearProjectError();

            }
 
        }

        public override bool ShouldSerializeValue(object component)
        {
            return _PropDesc.ShouldSerializeValue(((cPropertyDescriptorWrapper)component).Unwrap);
        }
    }


    /// <summary>
    /// Holds an already-translated display name; the lookup in the constructor runs whenever the
    /// attribute is instantiated through reflection, so it uses the language active at that moment.
    /// </summary>
    [AttributeUsage(AttributeTargets.Field | AttributeTargets.Property), Serializable]
    public class DisplayNameAttribute : Attribute
    {
        private string _sText;
        public DisplayNameAttribute(string Text)
        {
            this._sText = GlobalFile.Language.GetString(Text);
        }

        /// <summary>
        /// cCustomPropertyDescriptor.DisplayName reads the translated text through ToString.
        /// </summary>
        public override string ToString()
        {
            return this._sText;
        }


    }

    /// <summary>
    /// A simple carrier for a bool; cCustomPropertyDescriptor.IsReadOnly looks for it by type and
    /// copies isReadOnly into its own flag.
    /// </summary>
    [AttributeUsage(AttributeTargets.Property)]
    public class ReadOnlyAttribute : Attribute
    {

        private bool _readOnly;

       public ReadOnlyAttribute(bool read_only)
           : base()
        {
             this._readOnly = read_only;
        }

        public bool isReadOnly
        {
            get { return _readOnly; }
        }

    }



    /// <summary>
    /// Stores the translated category text in the constructor; the base CategoryAttribute asks
    /// GetLocalizedString when its Category is first read.
    /// </summary>
    [AttributeUsage(AttributeTargets.Field | AttributeTargets.Property), Serializable]
    public class customCategoryAttribute : CategoryAttribute
    {
        private string myCategory;

        public customCategoryAttribute(string Text)
        {
            myCategory = GlobalFile.Language.GetString(Text);
        }

        /// <summary>
        /// Ignores the value argument and passes the stored, already-translated text to GetString
        /// again.
        /// </summary>
        protected override string GetLocalizedString(string value)
        {
            return GlobalFile.Language.GetString(myCategory);
        }
    }

    /// <summary>
    /// Translates the text at construction, and the Description getter passes that stored result
    /// through GetString once more on every read.
    /// </summary>
    [AttributeUsage(AttributeTargets.Field | AttributeTargets.Property), Serializable]
    public class customDescriptionAttribute : DescriptionAttribute
    {
        private string _desc;

        public customDescriptionAttribute(string Text)
        {
            this._desc = GlobalFile.Language.GetString(Text);
        }

        public override string Description
        {
            get
            {
                return GlobalFile.Language.GetString(_desc);
            }
        }
    }


    /// <summary>
    /// Carries a sort key for a property; lower numbers are meant to sort first when compared
    /// through PropertyOrderPair.
    /// </summary>
    [AttributeUsage(AttributeTargets.Property)]
    public class PropertyOrderAttribute : Attribute
    {

        private int m_order;

        public PropertyOrderAttribute(int order)
        {
            m_order = order;
        }

        public int Order
        {
            get { return m_order; }
        }

    }

    /// <summary>
    /// Pairs a property name with its order key so that a list of pairs can be sorted with
    /// IComparable.
    /// </summary>
    public class PropertyOrderPair : IComparable
    {

        private int m_order;
        private string m_name;

        public string Name
        {
            get { return m_name; }
        }


        public PropertyOrderPair(string name, int order)
        {
            m_order = order;
            m_name = name;
        }

        /// <summary>
        /// Sorts by order ascending, then by name for equal orders. For example, ("Zeta", 1) before
        /// ("Alpha", 2), because the other order 2 &gt; 1 gives -1; ("Alpha", 3) before ("Beta", 3)
        /// through string.Compare. The argument must be a PropertyOrderPair, or the cast throws.
        /// </summary>
        public int CompareTo(object obj)
        {
            int otherOrder = ((PropertyOrderPair)obj).m_order;
            if (otherOrder == m_order)
            {
                string otherName = ((PropertyOrderPair)obj).m_name;
                return string.Compare(m_name, otherName);
            }
            else if (otherOrder > m_order)
            {
                return -1;
            }
            else
            {
                return 1;
            }
        }

    }

    /// <summary>
    /// Modal editor for a PVADR address property: it opens frmVDFGruppe on the selected field and
    /// returns a new PVADR on OK.
    /// </summary>
    public class PVEditor : UITypeEditor
    {
        public PVEditor()
            : base()
        {
            // No implementation.
        }

        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.Modal;
        }

        /// <summary>
        /// Returns the dialog's address on OK, the original value on Cancel or on a mismatched
        /// multi-selection, and null when any exception occurs. The form is disposed in every case.
        /// </summary>
        public override Object EditValue(ITypeDescriptorContext context, IServiceProvider provider, Object value)
        {
            frmVDFGruppe frmVDFGruppe_Instance = null;            
            try
            {
                AdressTyp atyp;

                // The property name picks the address kind: "Adresse" gives Hauptadresse,
                // "StatusAdresse" gives Statusadresse, and any other name gives Nebenadresse.
                if (context.PropertyDescriptor.Name.CompareTo("Adresse") == 0)
                {
                    atyp = AdressTyp.Hauptadresse;
                }
                else if (context.PropertyDescriptor.Name.CompareTo("StatusAdresse") == 0)
                {
                    atyp = AdressTyp.Statusadresse;
                }
                else
                {
                    atyp = AdressTyp.Nebenadresse;
                }


                // A multi-selection arrives as a cPropertyDescriptorWrapper array. The first field
                // seeds the dialog, and every field is checked against it first.
                if (Information.IsArray(context.Instance))
                {
                    Feld firstPropertyOfSelectedObjects = (Feld)((cPropertyDescriptorWrapper[])context.Instance)[0].Unwrap;
                    foreach (cPropertyDescriptorWrapper Wrapper in ((System.Collections.IEnumerable)context.Instance))
                    {
                        // If any selected field's PVRestrictions compare unequal to the first
                        // field's through the type's != operator, the editor returns the value
                        // unchanged without showing a dialog.
                        if (new PVRestrictions((Feld)Wrapper.Unwrap, atyp) != new PVRestrictions(firstPropertyOfSelectedObjects, atyp))
                        {
                            return value;
                        }

                    }



                    frmVDFGruppe_Instance = new frmVDFGruppe(firstPropertyOfSelectedObjects,atyp,1);
                }
                else
                {
                    frmVDFGruppe_Instance = new frmVDFGruppe((Feld)((cPropertyDescriptorWrapper)context.Instance).Unwrap, atyp, 1);
                }


                // BildOffset_Verwenden is not edited in the dialog, so it is kept here and put
                // back onto the result after OK.
                bool BildOffset_Verwenden = false;

                if (value != null)
                {
                    PVADR tempPv = (PVADR)value;

                    // The dialog gets a fresh copy of GR, PV, Offset and BitAnzahl (with 0 as the
                    // fifth argument), so changes made in the dialog do not alter the incoming
                    // value until OK is confirmed. A null value seeds all zeros.
                    frmVDFGruppe_Instance.ActualPV = new PVADR((int)tempPv.GR, (int)tempPv.PV, (int)tempPv.Offset, (int)tempPv.BitAnzahl, 0);
                    BildOffset_Verwenden = tempPv.BildOffset_Verwenden;
                    tempPv = null;
                }
                else
                {
                    frmVDFGruppe_Instance.ActualPV = new PVADR(0, 0, 0, 0, 0);
                }

                // On OK the returned object is the dialog's own ActualPV instance, with the saved
                // BildOffset_Verwenden flag copied back onto it.
                if (frmVDFGruppe_Instance.ShowDialog() == DialogResult.OK)
                {
                    frmVDFGruppe_Instance.ActualPV.BildOffset_Verwenden = BildOffset_Verwenden;
                    return frmVDFGruppe_Instance.ActualPV;

                }
                else
                {   // Cancel
                    return value;
                }
            }
            catch (Exception ex)
            {
                // Exceptions are recorded and then cleared through ProjectData, and execution
                // falls through to the null return after the finally block.
                ProjectData.SetProjectError(ex);
                Exception ex1 = ex;
                string errMessage = ex1.ToString();
                errMessage = errMessage;
                ProjectData.ClearProjectError();
            }
            finally
            {
                // Runs on every exit path, including the early multi-selection return, whenever a
                // form has been created and not yet disposed.
                if (frmVDFGruppe_Instance != null && !frmVDFGruppe_Instance.IsDisposed)
                {
                    frmVDFGruppe_Instance.Dispose();
                    frmVDFGruppe_Instance = null;
                }
            }
            // Reached only through the catch block, so a failure hands null back to the grid as
            // the edited value.
            return null;
        }
    }

    /// <summary>
    /// Opens an INI file editor for a database report field; the file name is built from the
    /// screen, the field and the connection.
    /// </summary>
    public class LineWriter_INI_Editor : UITypeEditor
    {
        public LineWriter_INI_Editor()
            : base()
        {
            // No implementation.
        }

        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.Modal;
        }

        /// <summary>
        /// Returns value unchanged in every path except a null field; the editing happens in the
        /// INI file, not in the property.
        /// </summary>
        public override Object EditValue(ITypeDescriptorContext context, IServiceProvider provider, Object value)
        {
            PVADR tempADR = new PVADR(0, 0, 0, 0, 0);
            // Accepts only a single selection: the cast does not accept the wrapper array that a
            // multi-selection supplies.
            Feld f = (Feld)((cPropertyDescriptorWrapper)context.Instance).Unwrap;
            if (f == null) return null;

            PropertyInfo[] Properties = Feld.getTypeProperties(f);
            if (Properties != null)
            {
                foreach (PropertyInfo CurrentProperty in Properties)
                {
                }
            }

            int feldNr = f.FeldNummer;

            int ecranNo = 0;

            // The screen number comes from the active docking document only when it is an FrmBild
            // with Nr > 0; otherwise it stays 0.
            if (GlobalFile.frmMain0.dockPanel.ActiveDocument != null && GlobalFile.frmMain0.dockPanel.ActiveDocument is FrmBild)
            {
                if (((FrmBild)GlobalFile.frmMain0.dockPanel.ActiveDocument).Nr > 0)
                    ecranNo = ((FrmBild)GlobalFile.frmMain0.dockPanel.ActiveDocument).Nr; //tabeau_number;
            }

            string ini_path = "DBREPORT_";
            string dbConnection = "";
            // The field must also be a DBReportPro, or this cast throws.
            dbConnection = ((DBReportPro)f).DBConnection;

            // A named connection is replaced by its table name when the project has a connection
            // of that name with a non-empty Table. Otherwise the connection name itself is used.
            if (dbConnection != null && dbConnection != String.Empty)
            {
                for (int i = 0; i < (GlobalFile.glbProject.dbConnections.Count); i++)
                {
                    if (dbConnection == GlobalFile.glbProject.dbConnections[i].Name)
                    {
                        if (GlobalFile.glbProject.dbConnections[i].Table != null && GlobalFile.glbProject.dbConnections[i].Table.Length > 0)
                            dbConnection = GlobalFile.glbProject.dbConnections[i].Table.Trim();
                        break;
                    }
                }
                // Example: screen 3, field 12 and connection "Main" with Table "Orders" give
                // "DBREPORT_3_12_Orders.ini"; with no connection the result is
                // "DBREPORT_3_12.ini".
                ini_path = "DBREPORT_" + ecranNo + "_" + feldNr + "_" + dbConnection.Trim() + ".ini";
            }
            else
                ini_path = "DBREPORT_" + ecranNo + "_" + feldNr + ".ini";

            int linewriter_nr = -1;
            // Passes a title made of the translated caption plus the quoted file name, the file
            // name itself, -1 as linewriter_nr, false and an empty string.
            frmEditIniFile frmEditINI = new frmEditIniFile(GlobalFile.Language.GetString("*frmChannels_INIFile") + "  '" + ini_path + "'", ini_path, linewriter_nr, false, "");
            frmEditINI.ShowDialog();
            
            return value;
        }
    }

    /// <summary>
    /// Works the same way as LineWriter_INI_Editor for media fields, except that the file name has
    /// no connection part.
    /// </summary>
    public class Mediafield_INI_Editor : UITypeEditor
    {
        public Mediafield_INI_Editor()
            : base()
        {
            // No implementation.
        }

        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.Modal;
        }

        public override Object EditValue(ITypeDescriptorContext context, IServiceProvider provider, Object value)
        {
            PVADR tempADR = new PVADR(0, 0, 0, 0, 0);
            Feld f = (Feld)((cPropertyDescriptorWrapper)context.Instance).Unwrap;
            if (f == null) return null;

            PropertyInfo[] Properties = Feld.getTypeProperties(f);
            if (Properties != null)
            {
                foreach (PropertyInfo CurrentProperty in Properties)
                {
                }
            }

            int feldNr = f.FeldNummer;

            int ecranNo = 0;

            if (GlobalFile.frmMain0.dockPanel.ActiveDocument != null && GlobalFile.frmMain0.dockPanel.ActiveDocument is FrmBild)
            {
                if (((FrmBild)GlobalFile.frmMain0.dockPanel.ActiveDocument).Nr > 0)
                    ecranNo = ((FrmBild)GlobalFile.frmMain0.dockPanel.ActiveDocument).Nr; //tabeau_number;
            }

            string ini_path = "MEDIAFIELD_";

            // Example: screen 3, field 12 gives "MEDIAFIELD_3_12.ini"; screen 0 is used when no
            // FrmBild with a positive Nr is active.
            ini_path = "MEDIAFIELD_" + ecranNo + "_" + feldNr + ".ini";

            int linewriter_nr = -1;
            // Unlike the report editor, this passes true and "_VBASEMEDIAFIELD_" as the last two
            // arguments of frmEditIniFile.
            frmEditIniFile frmEditINI = new frmEditIniFile(GlobalFile.Language.GetString("*frmChannels_INIFile") + "  '" + ini_path + "'", ini_path, linewriter_nr, true, "_VBASEMEDIAFIELD_");

            frmEditINI.ShowDialog();

            return value;
        }
    }

    /// <summary>
    /// Edits a PVADR address that is stored in a different property of the same field: a read-only
    /// "info" property opens the dialog, and the result is written into the real address property
    /// through reflection.
    /// </summary>
    public class AdressInfoEditor : UITypeEditor
    {
        public AdressInfoEditor()
            : base()
        {
            // No implementation.
        }

        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.Modal;
        }

        /// <summary>
        /// Always returns value unchanged, because on OK the new address is assigned directly to
        /// each selected field's backing property.
        /// </summary>
        public override Object EditValue(ITypeDescriptorContext context, IServiceProvider provider, Object value)
        {
            
            string propertie_name = string.Empty;
            
            string desc_name = context.PropertyDescriptor.Name;

            // Maps the descriptor name to the backing property name; for example "AdressInfoMin"
            // maps to "MinWertAdresse". An unmapped name leaves propertie_name empty, so the
            // dialog opens with zeros and nothing is written afterwards.
            if (desc_name.CompareTo("AdressInfo") == 0)
            {
                propertie_name = "Adresse";
            }
            else if (desc_name.CompareTo("AdressInfoMin") == 0)
            {
                propertie_name = "MinWertAdresse";
            }
            else if (desc_name.CompareTo("AdressInfoMax") == 0)
            {
                propertie_name = "MaxWertAdresse";
            }
            else if (desc_name.CompareTo("AdressInfoMinGW") == 0)
            {
                propertie_name = "MinGWAdresse";
            }
            else if (desc_name.CompareTo("AdressInfoMaxGW") == 0)
            {
                propertie_name = "MaxGWAdresse";
            }
            else if (desc_name.CompareTo("StatusAdressInfo") == 0)
            {
                propertie_name = "StatusAdresse";
            }
            else if (desc_name.CompareTo("DarstAdressInfo") == 0)
            {
                propertie_name = "DarstellungAdresse";
            }
            else if (desc_name.CompareTo("AnzahlMesswerteInfo") == 0)
            {
                propertie_name = "AnzahlMesswerte";
            }
            else if (desc_name.CompareTo("AdressInfoSymbol") == 0)
            {
                propertie_name = "Symbol";
            }
            else if (desc_name.CompareTo("AdressInfoSymbolX") == 0)
            {
                propertie_name = "XPosition";
            }
            else if (desc_name.CompareTo("AdressInfoSymbolY") == 0)
            {
                propertie_name = "YPosition";
            }
            else if (desc_name.CompareTo("AdressInfoSymbolWidth") == 0)
            {
                propertie_name = "Breite";
            }
            else if (desc_name.CompareTo("AdressInfoSymbolHeight") == 0)
            {
                propertie_name = "Höhe";
            }


            AdressTyp atyp;
            // The address kind is chosen from the info name: "AdressInfo" gives Hauptadresse,
            // "StatusAdressInfo" gives Statusadresse, and everything else gives Nebenadresse.
            if (context.PropertyDescriptor.Name.CompareTo("AdressInfo") == 0)
            {
                atyp = AdressTyp.Hauptadresse;
            }
            else if (context.PropertyDescriptor.Name.CompareTo("StatusAdressInfo") == 0)
            {
                atyp = AdressTyp.Statusadresse;
            }
            else
            {
                atyp = AdressTyp.Nebenadresse;
            }

            PVADR tempADR = new PVADR(0, 0, 0, 0, 0);

            frmVDFGruppe frmVDFGruppe_Instance;

            // As in PVEditor, a multi-selection whose PVRestrictions differ from the first field's
            // ends the edit before any dialog opens; the extra true argument differs from
            // PVEditor's form call.
            if (Information.IsArray(context.Instance))
            {
                Feld firstPropertyOfSelectedObjects = (Feld)((cPropertyDescriptorWrapper[])context.Instance)[0].Unwrap;
                foreach (cPropertyDescriptorWrapper Wrapper in ((System.Collections.IEnumerable)context.Instance))
                {
                    if (new PVRestrictions((Feld)Wrapper.Unwrap, atyp) != new PVRestrictions(firstPropertyOfSelectedObjects, atyp))
                    {
                        return value;
                    }

                }

                frmVDFGruppe_Instance = new frmVDFGruppe(firstPropertyOfSelectedObjects, atyp, 1,true);
            }
            else
            {
                Feld firstPropertyOfSelectedObjects = (Feld)((cPropertyDescriptorWrapper)context.Instance).Unwrap;
                frmVDFGruppe_Instance = new frmVDFGruppe(firstPropertyOfSelectedObjects, atyp, 1,true);
            }


            // The current address is read from the first selected field only, and it seeds the
            // dialog for the whole selection.
            Feld tempFeld = null;
            if (Information.IsArray(context.Instance))
            {
                tempFeld = (Feld)((cPropertyDescriptorWrapper[])context.Instance)[0].Unwrap;
            }
            else
            {
                tempFeld = (Feld)((cPropertyDescriptorWrapper)context.Instance).Unwrap;
            }

  
            if (tempFeld != null)
            {
                PropertyInfo[] Properties = Feld.getTypeProperties(tempFeld);
                if (Properties != null)
                {
                    foreach (PropertyInfo CurrentProperty in Properties)
                    {

                        if (CurrentProperty.Name.CompareTo(propertie_name) == 0)
                        {

                            // Only a property that currently holds a PVADR is copied; a null or
                            // differently typed value leaves the seed at zeros. The loop stops at
                            // the first name match.
                            if (CurrentProperty.GetValue(tempFeld,null) is PVADR)
                            {
                                PVADR tempPv = (PVADR)CurrentProperty.GetValue(tempFeld, null);
                                tempADR.GR = tempPv.GR;
                                tempADR.PV = tempPv.PV;
                                tempADR.Offset = tempPv.Offset;
                                tempADR.BitAnzahl = tempPv.BitAnzahl;
                                tempPv = null;
                            }

                            break;
                        }

                    }
                }
            }


            frmVDFGruppe_Instance.ActualPV = tempADR;

            // Cancel writes nothing; OK applies the dialog's address to every selected field in
            // the multi-selection branch.
            if (frmVDFGruppe_Instance.ShowDialog() == DialogResult.OK)
            {

                PVADR tempADR_2  =  frmVDFGruppe_Instance.ActualPV;

                if (Information.IsArray(context.Instance))
                {

                    // Each wrapper whose Unwrap is a Feld is updated separately by looking up the
                    // same backing property by name. Fields whose property is not currently a
                    // PVADR are skipped.
                    foreach (cPropertyDescriptorWrapper Wrapper in ((System.Collections.IEnumerable)context.Instance))
                    {
                        if (Wrapper.Unwrap is Feld)
                        {
                            Feld f = (Feld)Wrapper.Unwrap;

                            PropertyInfo[] Properties = Feld.getTypeProperties(f);
                            if (Properties != null)
                            {
                                foreach (PropertyInfo CurrentProperty in Properties)
                                {

                                    if (CurrentProperty.Name.CompareTo(propertie_name) == 0)
                                    {

                                        if (CurrentProperty.GetValue(f,null) is PVADR)
                                        {

                                            // Each object gets a new PVADR instance, so the
                                            // selected objects do not share one address object.
                                            // Each object keeps its own BildOffset_Verwenden.
                                            PVADR newADR = new PVADR((int)tempADR_2.GR, (int)tempADR_2.PV, (int)tempADR_2.Offset, (int)tempADR_2.BitAnzahl, 0);
                                            newADR.BildOffset_Verwenden = ((PVADR)CurrentProperty.GetValue(f, null)).BildOffset_Verwenden;
                                            CurrentProperty.SetValue(f, newADR, null);

                                        }
                                        break;
                                    }

                                }
                            }
                        }
                    }
                }
                else
                {
                    // The single-selection path repeats the same write on tempFeld, again keeping
                    // that field's own BildOffset_Verwenden.
                    if (tempFeld != null)
                    {
                        PropertyInfo[] Properties = Feld.getTypeProperties(tempFeld);
                        if (Properties != null)
                        {
                            foreach (PropertyInfo CurrentProperty in Properties)
                            {

                                if (CurrentProperty.Name.CompareTo(propertie_name) == 0)
                                {

                                    if (CurrentProperty.GetValue(tempFeld,null) is PVADR)
                                    {

                                        PVADR newADR = new PVADR((int)tempADR_2.GR, (int)tempADR_2.PV, (int)tempADR_2.Offset, (int)tempADR_2.BitAnzahl, 0);
                                        newADR.BildOffset_Verwenden = ((PVADR)CurrentProperty.GetValue(tempFeld, null)).BildOffset_Verwenden;
                                        CurrentProperty.SetValue(tempFeld, newADR, null);

                                    }
                                    break;
                                }

                            }
                        }
                    }
                }

                // The grid gets the original info value back, and the edited address is already
                // stored on the fields themselves.
                return value;
            }
            else
            {   // Cancel
                return value;
            }
        }
    }

    /// <summary>
    /// Lets the user pick an OPC server name from frmOPC_Server_LIST for a string property.
    /// </summary>
    public class OPC_ServerList : UITypeEditor
    {
        public OPC_ServerList()
            : base()
        {
            // No implementation.
        }

        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.Modal;
        }

        public override Object EditValue(ITypeDescriptorContext context, IServiceProvider provider, Object value)
        {
            try
            {
                frmOPC_Server_LIST frmOPC_Server_LIST_instance = new frmOPC_Server_LIST();

                string res = Conversions.ToString(value);
                // The original value, converted to a string, is kept unless the dialog ends with
                // OK and gives a non-empty server name.
                if (frmOPC_Server_LIST_instance.ShowDialog() == DialogResult.OK && frmOPC_Server_LIST_instance.OPCServerName.Length>0)
                {
                    res = frmOPC_Server_LIST_instance.OPCServerName;
                }
                frmOPC_Server_LIST_instance = null;
                return res;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception ex1 = ex;
                     ProjectData.ClearProjectError();
                // Any exception is recorded and cleared, and the property is then set to an empty
                // string.
                return "";
            }
        }
    }


    /// <summary>
    /// Works like PVEditor but for SpecialPVADR values, converting to a PVADR for the dialog and
    /// back to a SpecialPVADR afterwards.
    /// </summary>
    public class SpecialPVEditor : UITypeEditor
    {
        public SpecialPVEditor()
            : base()
        {
            // No implementation.
        }

        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.Modal;
        }

        public override Object EditValue(ITypeDescriptorContext context, IServiceProvider provider, Object value)
        {
            
            AdressTyp atyp;
            // Only two kinds exist here: "Adresse" gives Hauptadresse, and any other property name
            // gives Nebenadresse.
            if (context.PropertyDescriptor.Name.CompareTo("Adresse") == 0)
            {
                atyp = AdressTyp.Hauptadresse;
            }
            else
            {
                atyp = AdressTyp.Nebenadresse;
            }

            frmVDFGruppe frmVDFGruppe_Instance;

            if (Information.IsArray(context.Instance))
            {
                Feld firstPropertyOfSelectedObjects = (Feld)((cPropertyDescriptorWrapper[])context.Instance)[0].Unwrap;
                foreach (cPropertyDescriptorWrapper Wrapper in ((System.Collections.IEnumerable)context.Instance))
                {
                    if (new PVRestrictions((Feld)Wrapper.Unwrap, atyp) != new PVRestrictions(firstPropertyOfSelectedObjects, atyp))
                    {
                        return value;
                    }

                }



                frmVDFGruppe_Instance = new frmVDFGruppe(firstPropertyOfSelectedObjects,atyp,1);
            }
            else
            {
                frmVDFGruppe_Instance = new frmVDFGruppe((Feld)((cPropertyDescriptorWrapper)context.Instance).Unwrap, atyp, 1);
            }


            if (value != null)
            {
                // A non-null value must be a SpecialPVADR, or the cast throws; its four parts are
                // copied into a new PVADR for the dialog.
                SpecialPVADR tempPv = (SpecialPVADR)value;
                frmVDFGruppe_Instance.ActualPV = new PVADR((int)tempPv.GR, (int)tempPv.PV, (int)tempPv.Offset, (int)tempPv.BitAnzahl, 0);
            }
            else
            {
                frmVDFGruppe_Instance.ActualPV = new PVADR(0, 0, 0, 0, 0);
            }

            if (frmVDFGruppe_Instance.ShowDialog() == DialogResult.OK)
            {
                // On OK a new SpecialPVADR is built from the dialog's four parts, so no BildOffset
                // flag is carried over.
                return new SpecialPVADR((int)frmVDFGruppe_Instance.ActualPV.GR, (int)frmVDFGruppe_Instance.ActualPV.PV, (int)frmVDFGruppe_Instance.ActualPV.Offset, (int)frmVDFGruppe_Instance.ActualPV.BitAnzahl);
            }
            else
            {   // Cancel
                return value;
            }
            
        }
    }

    /// <summary>
    /// Opens frmShortcuts to choose a keyboard shortcut, seeded with the current value's text.
    /// </summary>
    public class ShortCutSelector : UITypeEditor
    {
        public ShortCutSelector() : base()
        {
            // No implementation.
        }

        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.Modal;
        }

        public override Object EditValue(ITypeDescriptorContext context, IServiceProvider provider, Object value)
        {
            // A null value skips the dialog and goes to base UITypeEditor.EditValue, which returns
            // the value as given. On Cancel the value comes back as its string form, and on OK the
            // dialog's getShortcut result is returned.
            if (value != null)
            {
                frmShortcuts frmShortcuts_Instance = new frmShortcuts(value.ToString());
                if (frmShortcuts_Instance.ShowDialog() == DialogResult.OK)
                {
                    return frmShortcuts_Instance.getShortcut;
                }
                else
                {   // Cancel
                    return value.ToString();
                }
            }
            else
            {
                return base.EditValue(context, provider, value);
            }
        }
    }


}
