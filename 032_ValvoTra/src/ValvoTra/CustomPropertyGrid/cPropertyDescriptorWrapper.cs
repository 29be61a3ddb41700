/*
 * Builds, once per wrapped object, the property list a property grid shows for it, by implementing
 * ICustomTypeDescriptor over that object. The constructor reads the object's own descriptors and
 * runs each one through name-based rules. These rules look at the object's runtime type and
 * current state, such as AnzeigeAls, SysFeldMode, the DBReportPro mode, Eingabefeld or the project
 * edition. Each descriptor ends up wrapped in cCustomPropertyDescriptor with its flag argument
 * true, dropped, or wrapped plainly unless PictureBox has the same property. ArrayIndexAllowed
 * backs the first rule by resolving and testing the address an array-index property belongs to.
 * The result is sorted by PropertyOrderAttribute and returned unchanged by both GetProperties
 * overloads.
 */
using System.ComponentModel;
using System.Collections;
using System;
using System.Windows.Forms;
using Microsoft.VisualBasic;

namespace ValvoTra.CustomPropertyGrid {
    /// <summary>
    /// The grid talks to this wrapper instead of to the object itself. The list is built only in
    /// the constructor. So a change to the wrapped object that should alter which properties are
    /// flagged or dropped, for example a new AnzeigeAls value, takes effect only in a newly created
    /// wrapper.
    /// </summary>
    public class cPropertyDescriptorWrapper : ICustomTypeDescriptor {

        /// <summary>
        /// The object handed to the constructor. The rules in the constructor read its runtime type
        /// and its current field values, and Unwrap returns it as is.
        /// </summary>
        private object _obj;
        /// <summary>
        /// Starts empty and is filled by the single pass over the object's descriptors. It is then
        /// replaced by the sorted copy. Both GetProperties overloads return this same instance
        /// every time.
        /// </summary>
        private PropertyDescriptorCollection _propsCollection;
        
        /// <summary>
        /// Answers whether the array-index properties tied to one address may stay unflagged in the
        /// constructor. It picks the address that propertyName refers to on this element type. It
        /// returns true only when that address is set, its BitAnzahl is above zero, and the
        /// project's variable table entry at its GR and PV has VariablenTyp 8. Any element type or
        /// property name without a case here yields false, and the constructor then flags that
        /// property.
        /// </summary>
        private bool ArrayIndexAllowed(object element, string propertyName) {

            // Remains null when no type case or no name case matches. The final test then returns
            // false before it reads the project's variable table.
            PVADR adr = null;
            // The cases switch on the runtime type, but the `when element is X` guards decide which
            // case matches, and the first matching case wins. If one element type derives from
            // another, the base-type case must come after it, or the base case takes it. A null
            // element throws at GetType.
            switch (element.GetType()) {
                // Feld_Schalter resolves the main, display, min, max and status addresses. Apart
                // from Feld_Taster, it is the only type with a case for the DarstellungAdresse
                // names, so those names give false on every other type.
                case Type expression when element is Feld_Schalter:
                {
                    // Both names of a pair, the _ArrayIndex one and the
                    // _ArrayIndexOffset_Verwenden one, lead to the same address. So the
                    // constructor always treats the two properties of a pair alike. A name without
                    // a case leaves the inner switch with adr unchanged.
                    switch (propertyName) {
                                case "Hauptadresse_ArrayIndex":
                                case "Hauptadresse_ArrayIndexOffset_Verwenden":
                                {
                                    adr = ((Feld_Schalter)element).Adresse;
                                    break;
                                }

                            case "DarstellungAdresse_ArrayIndex":
                            case "DarstellungAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_Schalter)element).DarstellungAdresse;
                                break;
                            }

                            case "MinWertAdresse_ArrayIndex":
                            case "MinWertAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_Schalter)element).MinWertAdresse;
                                break;
                            }

                            case "MaxWertAdresse_ArrayIndex":
                            case "MaxWertAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_Schalter)element).MaxWertAdresse;
                                break;
                            }

                            case "StatusAdresse_ArrayIndex":
                            case "StatusAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_Schalter)element).StatusAdresse;
                                break;
                            }
                    
                    }

                    // This break ends the outer type switch. The breaks inside the name cases
                    // leave only the inner switch, so control always arrives here afterwards.
                    break;
                }

                    // Feld_Dezimal resolves the main, min, max, MinGW, MaxGW and status addresses
                    // but has no display address. DarstellungAdresse_ArrayIndex on a Feld_Dezimal
                    // therefore returns false and stays flagged.
                    case Type expression1 when element is Feld_Dezimal:
                    {
                        {
                    switch (propertyName) {
                                case "Hauptadresse_ArrayIndex":
                                case "Hauptadresse_ArrayIndexOffset_Verwenden":
                                {
                                    adr = ((Feld_Dezimal)element).Adresse;
                                    break;
                                }

                            case "MinWertAdresse_ArrayIndex":
                            case "MinWertAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_Dezimal)element).MinWertAdresse;
                                break;
                            }

                            case "MaxWertAdresse_ArrayIndex":
                            case "MaxWertAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_Dezimal)element).MaxWertAdresse;
                                break;
                            }

                            case "MinGWAdresse_ArrayIndex":
                            case "MinGWAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_Dezimal)element).MinGWAdresse;
                                break;
                            }

                            case "MaxGWAdresse_ArrayIndex":
                            case "MaxGWAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_Dezimal)element).MaxGWAdresse;
                                break;
                            }

                            case "StatusAdresse_ArrayIndex":
                            case "StatusAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_Dezimal)element).StatusAdresse;
                                break;
                            }
                    }

                    break;
                        }
                                    
                    }

                    // Feld_MeldeText takes the same six address names as Feld_Dezimal: main, min,
                    // max, MinGW, MaxGW and status, each read from the field of the same name.
                    case Type expression2 when element is Feld_MeldeText:
                    {
                        {
                    switch (propertyName) {
                                case "Hauptadresse_ArrayIndex":
                                case "Hauptadresse_ArrayIndexOffset_Verwenden":
                                {
                                    adr = ((Feld_MeldeText)element).Adresse;
                                    break;
                                }

                            case "MinWertAdresse_ArrayIndex":
                            case "MinWertAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_MeldeText)element).MinWertAdresse;
                                break;
                            }

                            case "MaxWertAdresse_ArrayIndex":
                            case "MaxWertAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_MeldeText)element).MaxWertAdresse;
                                break;
                            }

                            case "MinGWAdresse_ArrayIndex":
                            case "MinGWAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_MeldeText)element).MinGWAdresse;
                                break;
                            }

                            case "MaxGWAdresse_ArrayIndex":
                            case "MaxGWAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_MeldeText)element).MaxGWAdresse;
                                break;
                            }

                            case "StatusAdresse_ArrayIndex":
                            case "StatusAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_MeldeText)element).StatusAdresse;
                                break;
                            }
                    }

                    break;
                        }
                                    
                    }

                    // Feld_Menü knows only the main and status addresses. A min, max or GW
                    // array-index property on this type matches no name case and is flagged.
                    case Type expression3 when element is Feld_Menü:
                    {
                        {
                    switch (propertyName) {
                                case "Hauptadresse_ArrayIndex":
                                case "Hauptadresse_ArrayIndexOffset_Verwenden":
                                {
                                    adr = ((Feld_Menü)element).Adresse;
                                    break;
                                }

                            case "StatusAdresse_ArrayIndex":
                            case "StatusAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_Menü)element).StatusAdresse;
                                break;
                            }
                    }

                    break;
                        }
                                    
                    }

                    // Feld_MenüSchalter also resolves only the main and status addresses; every
                    // other array-index name on it gives false.
                    case Type expression4 when element is Feld_MenüSchalter:
                    {
                        {
                    switch (propertyName) {
                                case "Hauptadresse_ArrayIndex":
                                case "Hauptadresse_ArrayIndexOffset_Verwenden":
                                {
                                    adr = ((Feld_MenüSchalter)element).Adresse;
                                    break;
                                }

                            case "StatusAdresse_ArrayIndex":
                            case "StatusAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_MenüSchalter)element).StatusAdresse;
                                break;
                            }
                    }

                    break;
                        }
                                    
                    }

                    // Feld_SymbolAnimation reuses the value and GW names for other addresses.
                    // MinWertAdresse names test XPosition, MaxWertAdresse names test YPosition,
                    // MinGWAdresse names test Breite and MaxGWAdresse names test Höhe. For
                    // example, MaxGWAdresse_ArrayIndex on this type stays unflagged only if Höhe
                    // passes the final test.
                    case Type expression5 when element is Feld_SymbolAnimation:
                    {
                        {
                    switch (propertyName) {
                                case "Hauptadresse_ArrayIndex":
                                case "Hauptadresse_ArrayIndexOffset_Verwenden":
                                {
                                    adr = ((Feld_SymbolAnimation)element).Adresse;
                                    break;
                                }

                            case "MinWertAdresse_ArrayIndex":
                            case "MinWertAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_SymbolAnimation)element).XPosition;
                                break;
                            }

                            case "MaxWertAdresse_ArrayIndex":
                            case "MaxWertAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_SymbolAnimation)element).YPosition;
                                break;
                            }

                            case "MinGWAdresse_ArrayIndex":
                            case "MinGWAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_SymbolAnimation)element).Breite;
                                break;
                            }

                            case "MaxGWAdresse_ArrayIndex":
                            case "MaxGWAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_SymbolAnimation)element).Höhe;
                                break;
                            }

                            case "StatusAdresse_ArrayIndex":
                            case "StatusAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_SymbolAnimation)element).StatusAdresse;
                                break;
                            }
                    }

                    break;
                        }
                                    
                    }

                    // Feld_Tabelle resolves just the main and status addresses.
                    case Type expression6 when element is Feld_Tabelle:
                    {
                        {
                    switch (propertyName) {
                                case "Hauptadresse_ArrayIndex":
                                case "Hauptadresse_ArrayIndexOffset_Verwenden":
                                {
                                    adr = ((Feld_Tabelle)element).Adresse;
                                    break;
                                }

                            case "StatusAdresse_ArrayIndex":
                            case "StatusAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_Tabelle)element).StatusAdresse;
                                break;
                            }
                    }

                    break;
                        }
                                    
                    }

                    // Feld_Tastentransfer resolves just the main and status addresses; every other
                    // listed name gives false for it.
                    case Type expression7 when element is Feld_Tastentransfer:
                    {
                        {
                    switch (propertyName) {
                                case "Hauptadresse_ArrayIndex":
                                case "Hauptadresse_ArrayIndexOffset_Verwenden":
                                {
                                    adr = ((Feld_Tastentransfer)element).Adresse;
                                    break;
                                }

                            case "StatusAdresse_ArrayIndex":
                            case "StatusAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_Tastentransfer)element).StatusAdresse;
                                break;
                            }
                    }

                    break;
                        }
                                    
                    }

                    // Feld_TextReport resolves only its main and status addresses.
                    case Type expression8 when element is Feld_TextReport:
                    {
                        {
                    switch (propertyName) {
                                case "Hauptadresse_ArrayIndex":
                                case "Hauptadresse_ArrayIndexOffset_Verwenden":
                                {
                                    adr = ((Feld_TextReport)element).Adresse;
                                    break;
                                }

                            case "StatusAdresse_ArrayIndex":
                            case "StatusAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_TextReport)element).StatusAdresse;
                                break;
                            }
                    }

                    break;
                        }
                                    
                    }

                    // Feld_Aufruf resolves only its main and status addresses, the same pair as
                    // the report and table types.
                    case Type expression9 when element is Feld_Aufruf:
                    {
                        {
                    switch (propertyName) {
                                case "Hauptadresse_ArrayIndex":
                                case "Hauptadresse_ArrayIndexOffset_Verwenden":
                                {
                                    adr = ((Feld_Aufruf)element).Adresse;
                                    break;
                                }

                            case "StatusAdresse_ArrayIndex":
                            case "StatusAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_Aufruf)element).StatusAdresse;
                                break;
                            }
                    }

                    break;
                        }
                                    
                    }

                    // Feld_DBReport resolves only main and status. The DBReportPro case further
                    // down handles a different type that takes all six address names.
                    case Type expression10 when element is Feld_DBReport:
                    {
                        {
                    switch (propertyName) {
                                case "Hauptadresse_ArrayIndex":
                                case "Hauptadresse_ArrayIndexOffset_Verwenden":
                                {
                                    adr = ((Feld_DBReport)element).Adresse;
                                    break;
                                }

                            case "StatusAdresse_ArrayIndex":
                            case "StatusAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_DBReport)element).StatusAdresse;
                                break;
                            }
                    }

                    break;
                        }
                                    
                    }

                    // Feld_MeldeStatistik resolves only its main and status addresses.
                    case Type expression11 when element is Feld_MeldeStatistik:
                    {
                        {
                    switch (propertyName) {
                                case "Hauptadresse_ArrayIndex":
                                case "Hauptadresse_ArrayIndexOffset_Verwenden":
                                {
                                    adr = ((Feld_MeldeStatistik)element).Adresse;
                                    break;
                                }

                            case "StatusAdresse_ArrayIndex":
                            case "StatusAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_MeldeStatistik)element).StatusAdresse;
                                break;
                            }
                    }

                    break;
                        }
                                    
                    }

                    // Feld_ApplikationEnde resolves only its main and status addresses.
                    case Type expression12 when element is Feld_ApplikationEnde:
                    {
                        {
                    switch (propertyName) {
                                case "Hauptadresse_ArrayIndex":
                                case "Hauptadresse_ArrayIndexOffset_Verwenden":
                                {
                                    adr = ((Feld_ApplikationEnde)element).Adresse;
                                    break;
                                }

                            case "StatusAdresse_ArrayIndex":
                            case "StatusAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_ApplikationEnde)element).StatusAdresse;
                                break;
                            }
                    }

                    break;
                        }
                                    
                    }

                    // Feld_BildFormat resolves only its main and status addresses.
                    case Type expression13 when element is Feld_BildFormat:
                    {
                        {
                    switch (propertyName) {
                                case "Hauptadresse_ArrayIndex":
                                case "Hauptadresse_ArrayIndexOffset_Verwenden":
                                {
                                    adr = ((Feld_BildFormat)element).Adresse;
                                    break;
                                }

                            case "StatusAdresse_ArrayIndex":
                            case "StatusAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_BildFormat)element).StatusAdresse;
                                break;
                            }
                    }

                    break;
                        }
                                    
                    }

                    // Feld_TimeLine resolves main, min, max and status, but not the MinGW or MaxGW
                    // names.
                    case Type expression14 when element is Feld_TimeLine:
                    {
                        {
                    switch (propertyName) {
                                case "Hauptadresse_ArrayIndex":
                                case "Hauptadresse_ArrayIndexOffset_Verwenden":
                                {
                                    adr = ((Feld_TimeLine)element).Adresse;
                                    break;
                                }

                            case "MinWertAdresse_ArrayIndex":
                            case "MinWertAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_TimeLine)element).MinWertAdresse;
                                break;
                            }

                            case "MaxWertAdresse_ArrayIndex":
                            case "MaxWertAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_TimeLine)element).MaxWertAdresse;
                                break;
                            }

                            case "StatusAdresse_ArrayIndex":
                            case "StatusAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_TimeLine)element).StatusAdresse;
                                break;
                            }
                    }

                    break;
                        }
                                    
                    }

                    // Feld_ASCII resolves only its main and status addresses.
                    case Type expression15 when element is Feld_ASCII:
                    {
                        {
                    switch (propertyName) {
                                case "Hauptadresse_ArrayIndex":
                                case "Hauptadresse_ArrayIndexOffset_Verwenden":
                                {
                                    adr = ((Feld_ASCII)element).Adresse;
                                    break;
                                }

                            case "StatusAdresse_ArrayIndex":
                            case "StatusAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_ASCII)element).StatusAdresse;
                                break;
                            }
                    }

                    break;
                        }
                                    
                    }

                    // Feld_KreisZeiger resolves main, min, max and status. The MinGW and MaxGW
                    // names on it give false.
                    case Type expression16 when element is Feld_KreisZeiger:
                    {
                        {
                    switch (propertyName) {
                                case "Hauptadresse_ArrayIndex":
                                case "Hauptadresse_ArrayIndexOffset_Verwenden":
                                {
                                    adr = ((Feld_KreisZeiger)element).Adresse;
                                    break;
                                }

                            case "MinWertAdresse_ArrayIndex":
                            case "MinWertAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_KreisZeiger)element).MinWertAdresse;
                                break;
                            }

                            case "MaxWertAdresse_ArrayIndex":
                            case "MaxWertAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_KreisZeiger)element).MaxWertAdresse;
                                break;
                            }

                            case "StatusAdresse_ArrayIndex":
                            case "StatusAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_KreisZeiger)element).StatusAdresse;
                                break;
                            }
                    }

                    break;
                        }
                                    
                    }

                    // Feld_Chart resolves only its main and status addresses.
                    case Type expression17 when element is Feld_Chart:
                    {
                        {
                    switch (propertyName) {
                                case "Hauptadresse_ArrayIndex":
                                case "Hauptadresse_ArrayIndexOffset_Verwenden":
                                {
                                    adr = ((Feld_Chart)element).Adresse;
                                    break;
                                }

                            case "StatusAdresse_ArrayIndex":
                            case "StatusAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_Chart)element).StatusAdresse;
                                break;
                            }
                    }

                    break;
                        }
                                    
                    }

                    // Feld_Zeit resolves main, min, max and status.
                    case Type expression18 when element is Feld_Zeit:
                    {
                        {
                    switch (propertyName) {
                                case "Hauptadresse_ArrayIndex":
                                case "Hauptadresse_ArrayIndexOffset_Verwenden":
                                {
                                    adr = ((Feld_Zeit)element).Adresse;
                                    break;
                                }

                            case "MinWertAdresse_ArrayIndex":
                            case "MinWertAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_Zeit)element).MinWertAdresse;
                                break;
                            }

                            case "MaxWertAdresse_ArrayIndex":
                            case "MaxWertAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_Zeit)element).MaxWertAdresse;
                                break;
                            }

                            case "StatusAdresse_ArrayIndex":
                            case "StatusAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_Zeit)element).StatusAdresse;
                                break;
                            }
                    }

                    break;
                        }
                                    
                    }

                    // Feld_Datum resolves the same four addresses as Feld_Zeit: main, min, max and
                    // status.
                    case Type expression19 when element is Feld_Datum:
                    {
                        {
                    switch (propertyName) {
                                case "Hauptadresse_ArrayIndex":
                                case "Hauptadresse_ArrayIndexOffset_Verwenden":
                                {
                                    adr = ((Feld_Datum)element).Adresse;
                                    break;
                                }

                            case "MinWertAdresse_ArrayIndex":
                            case "MinWertAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_Datum)element).MinWertAdresse;
                                break;
                            }

                            case "MaxWertAdresse_ArrayIndex":
                            case "MaxWertAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_Datum)element).MaxWertAdresse;
                                break;
                            }

                            case "StatusAdresse_ArrayIndex":
                            case "StatusAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_Datum)element).StatusAdresse;
                                break;
                            }
                    }

                    break;
                        }
                                    
                    }

                    // Feld_AnalogBalken resolves every name except the display ones: main, min,
                    // max, MinGW, MaxGW and status.
                    case Type expression20 when element is Feld_AnalogBalken:
                    {
                        {
                    switch (propertyName) {
                                case "Hauptadresse_ArrayIndex":
                                case "Hauptadresse_ArrayIndexOffset_Verwenden":
                                {
                                    adr = ((Feld_AnalogBalken)element).Adresse;
                                    break;
                                }

                            case "MinWertAdresse_ArrayIndex":
                            case "MinWertAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_AnalogBalken)element).MinWertAdresse;
                                break;
                            }

                            case "MaxWertAdresse_ArrayIndex":
                            case "MaxWertAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_AnalogBalken)element).MaxWertAdresse;
                                break;
                            }

                            case "MinGWAdresse_ArrayIndex":
                            case "MinGWAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_AnalogBalken)element).MinGWAdresse;
                                break;
                            }

                            case "MaxGWAdresse_ArrayIndex":
                            case "MaxGWAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_AnalogBalken)element).MaxGWAdresse;
                                break;
                            }

                            case "StatusAdresse_ArrayIndex":
                            case "StatusAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_AnalogBalken)element).StatusAdresse;
                                break;
                            }
                    }

                    break;
                        }
                                    
                    }

                    // Feld_BitSchalter resolves main, min, max and status. Unlike Feld_Schalter,
                    // it has no DarstellungAdresse case.
                    case Type expression21 when element is Feld_BitSchalter:
                    {
                        {
                    switch (propertyName) {
                                case "Hauptadresse_ArrayIndex":
                                case "Hauptadresse_ArrayIndexOffset_Verwenden":
                                {
                                    adr = ((Feld_BitSchalter)element).Adresse;
                                    break;
                                }

                            case "MinWertAdresse_ArrayIndex":
                            case "MinWertAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_BitSchalter)element).MinWertAdresse;
                                break;
                            }

                            case "MaxWertAdresse_ArrayIndex":
                            case "MaxWertAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_BitSchalter)element).MaxWertAdresse;
                                break;
                            }

                            case "StatusAdresse_ArrayIndex":
                            case "StatusAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_BitSchalter)element).StatusAdresse;
                                break;
                            }
                    }

                    break;
                        }
                                    
                    }

                    // Feld_LinienAnimation resolves only its main and status addresses.
                    case Type expression22 when element is Feld_LinienAnimation:
                    {
                        {
                    switch (propertyName) {
                                case "Hauptadresse_ArrayIndex":
                                case "Hauptadresse_ArrayIndexOffset_Verwenden":
                                {
                                    adr = ((Feld_LinienAnimation)element).Adresse;
                                    break;
                                }

                            case "StatusAdresse_ArrayIndex":
                            case "StatusAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_LinienAnimation)element).StatusAdresse;
                                break;
                            }
                    }

                    break;
                        }
                                    
                    }

                    // Feld_LinienDiagramm is the only type that resolves the AnzahlMesswerte
                    // names, reading its AnzahlMesswerte address; it also resolves main, min, max
                    // and status. On any other type, an AnzahlMesswerte_ArrayIndex property stays
                    // flagged.
                    case Type expression23 when element is Feld_LinienDiagramm:
                    {
                        {
                    switch (propertyName) {
                                case "Hauptadresse_ArrayIndex":
                                case "Hauptadresse_ArrayIndexOffset_Verwenden":
                                {
                                    adr = ((Feld_LinienDiagramm)element).Adresse;
                                    break;
                                }

                            case "MinWertAdresse_ArrayIndex":
                            case "MinWertAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_LinienDiagramm)element).MinWertAdresse;
                                break;
                            }

                            case "MaxWertAdresse_ArrayIndex":
                            case "MaxWertAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_LinienDiagramm)element).MaxWertAdresse;
                                break;
                            }

                            case "AnzahlMesswerte_ArrayIndex":
                            case "AnzahlMesswerte_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_LinienDiagramm)element).AnzahlMesswerte;
                                break;
                            }

                            case "StatusAdresse_ArrayIndex":
                            case "StatusAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_LinienDiagramm)element).StatusAdresse;
                                break;
                            }
                    }

                    break;
                        }
                                    
                    }

                    // Feld_FormFarbSchalter resolves main, min, max and status.
                    case Type expression24 when element is Feld_FormFarbSchalter:
                    {
                        {
                    switch (propertyName) {
                                case "Hauptadresse_ArrayIndex":
                                case "Hauptadresse_ArrayIndexOffset_Verwenden":
                                {
                                    adr = ((Feld_FormFarbSchalter)element).Adresse;
                                    break;
                                }

                            case "MinWertAdresse_ArrayIndex":
                            case "MinWertAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_FormFarbSchalter)element).MinWertAdresse;
                                break;
                            }

                            case "MaxWertAdresse_ArrayIndex":
                            case "MaxWertAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_FormFarbSchalter)element).MaxWertAdresse;
                                break;
                            }

                            case "StatusAdresse_ArrayIndex":
                            case "StatusAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_FormFarbSchalter)element).StatusAdresse;
                                break;
                            }
                    }

                    break;
                        }
                                    
                    }

                    // Feld_Taster resolves main, display and status, but no min, max or GW
                    // addresses.
                    case Type expression25 when element is Feld_Taster:
                    {
                        {
                    switch (propertyName) {
                                case "Hauptadresse_ArrayIndex":
                                case "Hauptadresse_ArrayIndexOffset_Verwenden":
                                {
                                    adr = ((Feld_Taster)element).Adresse;
                                    break;
                                }

                            case "DarstellungAdresse_ArrayIndex":
                            case "DarstellungAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_Taster)element).DarstellungAdresse;
                                break;
                            }

                            case "StatusAdresse_ArrayIndex":
                            case "StatusAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_Taster)element).StatusAdresse;
                                break;
                            }
                    }

                    break;
                        }
                                    
                    }

                    // Feld_Bezeichnung has no main-address case, only status, so even
                    // Hauptadresse_ArrayIndex is flagged on it.
                    case Type expression26 when element is Feld_Bezeichnung:
                    {
                        {
                    switch (propertyName) {
                            case "StatusAdresse_ArrayIndex":
                            case "StatusAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_Bezeichnung)element).StatusAdresse;
                                break;
                            }
                    }

                    break;
                        }
                                    
                    }

                    // Systemfeld resolves main and status. Its Adresse field is read here
                    // directly, independent of the PVDummyDescriptor the constructor may show in
                    // place of the Adresse property.
                    case Type expression27 when element is Systemfeld:
                    {
                        {
                    switch (propertyName) {
                                case "Hauptadresse_ArrayIndex":
                                case "Hauptadresse_ArrayIndexOffset_Verwenden":
                                {
                                    adr = ((Systemfeld)element).Adresse;
                                    break;
                                }

                            case "StatusAdresse_ArrayIndex":
                            case "StatusAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Systemfeld)element).StatusAdresse;
                                break;
                            }
                    }

                    break;
                        }
                                    
                    }

                    // Feld_Media resolves only the status address.
                    case Type expression28 when element is Feld_Media:
                    {
                        {
                    switch (propertyName) {
                            case "StatusAdresse_ArrayIndex":
                            case "StatusAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_Media)element).StatusAdresse;
                                break;
                            }
                    }

                    break;
                        }
                                    
                    }

                    // LogView resolves only the status address.
                    case Type expression29 when element is LogView:
                    {
                        {
                    switch (propertyName) {
                            case "StatusAdresse_ArrayIndex":
                            case "StatusAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((LogView)element).StatusAdresse;
                                break;
                            }
                    }

                    break;
                        }
                                    
                    }

                    // Skala resolves all six names other than the display ones.
                    case Type expression30 when element is Skala:
                    {
                        {
                    switch (propertyName) {
                                case "Hauptadresse_ArrayIndex":
                                case "Hauptadresse_ArrayIndexOffset_Verwenden":
                                {
                                    adr = ((Skala)element).Adresse;
                                    break;
                                }

                            case "MinWertAdresse_ArrayIndex":
                            case "MinWertAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Skala)element).MinWertAdresse;
                                break;
                            }

                            case "MaxWertAdresse_ArrayIndex":
                            case "MaxWertAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Skala)element).MaxWertAdresse;
                                break;
                            }

                            case "MinGWAdresse_ArrayIndex":
                            case "MinGWAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Skala)element).MinGWAdresse;
                                break;
                            }

                            case "MaxGWAdresse_ArrayIndex":
                            case "MaxGWAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Skala)element).MaxGWAdresse;
                                break;
                            }

                            case "StatusAdresse_ArrayIndex":
                            case "StatusAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Skala)element).StatusAdresse;
                                break;
                            }
                    }

                    break;
                        }
                                    
                    }

                    // DBReportPro resolves the same six addresses as Skala, whatever its Mode is.
                    case Type expression31 when element is DBReportPro:
                    {
                        {
                    switch (propertyName) {
                                case "Hauptadresse_ArrayIndex":
                                case "Hauptadresse_ArrayIndexOffset_Verwenden":
                                {
                                    adr = ((DBReportPro)element).Adresse;
                                    break;
                                }

                            case "MinWertAdresse_ArrayIndex":
                            case "MinWertAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((DBReportPro)element).MinWertAdresse;
                                break;
                            }

                            case "MaxWertAdresse_ArrayIndex":
                            case "MaxWertAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((DBReportPro)element).MaxWertAdresse;
                                break;
                            }

                            case "MinGWAdresse_ArrayIndex":
                            case "MinGWAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((DBReportPro)element).MinGWAdresse;
                                break;
                            }

                            case "MaxGWAdresse_ArrayIndex":
                            case "MaxGWAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((DBReportPro)element).MaxGWAdresse;
                                break;
                            }

                            case "StatusAdresse_ArrayIndex":
                            case "StatusAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((DBReportPro)element).StatusAdresse;
                                break;
                            }
                    }

                    break;
                        }
                                    
                    }

                    // DBDataProvider resolves only the status address.
                    case Type expression32 when element is DBDataProvider:
                    {
                        {
                    switch (propertyName) {
                            case "StatusAdresse_ArrayIndex":
                            case "StatusAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((DBDataProvider)element).StatusAdresse;
                                break;
                            }
                    }

                    break;
                        }
                                    
                    }

                    // Feld_RezeptLaden resolves only the status address; the two recipe cases
                    // below follow the same rule.
                    case Type expression33 when element is Feld_RezeptLaden:
                    {
                        {
                    switch (propertyName) {
                            case "StatusAdresse_ArrayIndex":
                            case "StatusAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_RezeptLaden)element).StatusAdresse;
                                break;
                            }
                    }

                    break;
                        }
                                    
                    }

                    // Feld_RezeptSpeichern resolves only the status address.
                    case Type expression34 when element is Feld_RezeptSpeichern:
                    {
                        {
                    switch (propertyName) {
                            case "StatusAdresse_ArrayIndex":
                            case "StatusAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_RezeptSpeichern)element).StatusAdresse;
                                break;
                            }
                    }

                    break;
                        }
                                    
                    }

                    // Feld_RezeptLöschen resolves only the status address.
                    case Type expression35 when element is Feld_RezeptLöschen:
                    {
                        {
                    switch (propertyName) {
                            case "StatusAdresse_ArrayIndex":
                            case "StatusAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_RezeptLöschen)element).StatusAdresse;
                                break;
                            }
                    }

                    break;
                        }
                                    
                    }

                    // Feld_Protokollblock resolves its main and status addresses.
                    case Type expression36 when element is Feld_Protokollblock:
                    {
                        {
                    switch (propertyName) {
                                case "Hauptadresse_ArrayIndex":
                                case "Hauptadresse_ArrayIndexOffset_Verwenden":
                                {
                                    adr = ((Feld_Protokollblock)element).Adresse;
                                    break;
                                }

                            case "StatusAdresse_ArrayIndex":
                            case "StatusAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_Protokollblock)element).StatusAdresse;
                                break;
                            }
                    }

                    break;
                        }
                                    
                    }

                    // Feld_ProFormat, the last case, resolves only the status address. An element
                    // of any type not named in these cases leaves the switch with adr still null.
                    case Type expression37 when element is Feld_ProFormat:
                    {
                        {
                    switch (propertyName) {
                            case "StatusAdresse_ArrayIndex":
                            case "StatusAdresse_ArrayIndexOffset_Verwenden":
                            {
                                adr = ((Feld_ProFormat)element).StatusAdresse;
                                break;
                            }
                    }

                    break;
                        }
                                    
                    }
            }

            // The && operators short-circuit, so the variable table is indexed only for a set
            // address with a positive bit count. Example: an address with BitAnzahl 4 whose entry
            // at [GR, PV] has VariablenTyp 8 returns true. The same address with BitAnzahl 0
            // returns false without any lookup, as does any VariablenTyp other than 8.
            if ((adr != null) && adr.BitAnzahl > 0 && GlobalFile.glbProject.VDF[adr.GR, adr.PV].VariablenTyp == 8) {
                return true;
            } else {
                return false;
            }

        }

        /// <summary>
        /// Classifies every descriptor of obj in one pass, then sorts the result. Each descriptor
        /// has one of three outcomes. It may be wrapped with the flag argument true and followed by
        /// continue. It may be skipped by a bare continue. Or it falls through every rule to the
        /// shared step at the end of the loop. No descriptor is added twice, because each flagged
        /// add is followed by continue. A rule whose condition fails does not drop its property;
        /// the property falls through to that shared step.
        /// </summary>
        public cPropertyDescriptorWrapper(object obj) {
            // Assigned before the loop because the state checks below read _obj; ArrayIndexAllowed
            // receives obj, which is the same reference. The descriptors below are read with
            // noCustomTypeDesc true, so an ICustomTypeDescriptor on obj is not consulted.
            _obj = obj;

            //PropertyDescriptor-Sammlung erstellen
            _propsCollection = new PropertyDescriptorCollection(null);


            //Auslesen der PropertyDescriptorsn des Objektes, sowie der PictureBox um die Verzerrungseffekte zu deaktivieren
            PropertyDescriptorCollection elementProperties = TypeDescriptor.GetProperties(obj, true);
            // Used only by the shared step at the end of the loop, which leaves out a plain
            // property when this collection contains an equal descriptor. Properties flagged
            // earlier bypass that step through continue, so they are kept even when PictureBox has
            // a matching one.
            PropertyDescriptorCollection pictureBoxProperties = TypeDescriptor.GetProperties(typeof(PictureBox));


            //Und diese in PropertyDescriptors umwandeln und an die Sammlung anfügen (GARNICHT Appearance!)
            foreach (PropertyDescriptor p in elementProperties) {


                // Because | binds tighter than &&, this reads as: the name is one of the eighteen
                // listed, and ArrayIndexAllowed returns false. Every comparison is evaluated, but
                // ArrayIndexAllowed runs only once a name has matched. Example:
                // MinWertAdresse_ArrayIndex on a Feld_Menü has no case in ArrayIndexAllowed, so it
                // is flagged. ArrayItem and Hauptadresse_Array_Offset_verwenden have no case there
                // on any type, so they are always flagged. A listed name that is allowed matches
                // none of the later branches and reaches the shared plain step.
                if (p.Name == "ArrayItem" | 
p.Name == "Hauptadresse_Array_Offset_verwenden" |
p.Name == "Hauptadresse_ArrayIndex" |
p.Name == "Hauptadresse_ArrayIndexOffset_Verwenden" |
p.Name == "MinWertAdresse_ArrayIndex" |
p.Name == "MinWertAdresse_ArrayIndexOffset_Verwenden" |
p.Name == "MaxWertAdresse_ArrayIndex" |
p.Name == "MaxWertAdresse_ArrayIndexOffset_Verwenden" |
p.Name == "MinGWAdresse_ArrayIndex" |
p.Name == "MinGWAdresse_ArrayIndexOffset_Verwenden" |
p.Name == "MaxGWAdresse_ArrayIndex" |
p.Name == "MaxGWAdresse_ArrayIndexOffset_Verwenden" |
p.Name == "AnzahlMesswerte_ArrayIndex" |
p.Name == "AnzahlMesswerte_ArrayIndexOffset_Verwenden" |
p.Name == "StatusAdresse_ArrayIndex" |
p.Name == "StatusAdresse_ArrayIndexOffset_Verwenden" |
p.Name == "DarstellungAdresse_ArrayIndex" |
p.Name == "DarstellungAdresse_ArrayIndexOffset_Verwenden" && !ArrayIndexAllowed(obj, p.Name)) {
                    _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                    continue;

                } else if (p.Name == "Ausrichtung") {
                    // Ausrichtung is flagged for the listed field types when their AnzeigeAls is
                    // above zero; at zero or below it falls through and is added plain. The
                    // is-tests run in order and the first matching type decides, so a derived type
                    // has to be tested before its base. Example: a Feld_Schalter with AnzeigeAls 1
                    // gets the flagged wrapper, and with AnzeigeAls 0 it gets the plain one.
                    if (_obj is Feld_Schalter) {
                        if (((Feld_Schalter)_obj).AnzeigeAls > 0) {
                            _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                            continue;
                        }
                    } else if (_obj is Feld_Taster) {
                        if (((Feld_Taster)_obj).AnzeigeAls > 0) {
                            _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                            continue;
                        }
                    } else if (_obj is Feld_BitSchalter) {
                        if (((Feld_BitSchalter)_obj).AnzeigeAls > 0) {
                            _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                            continue;
                        }
                    } else if (_obj is Feld_Menü) {
                        if (((Feld_Menü)_obj).AnzeigeAls > 0) {
                            _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                            continue;
                        }
                    } else if (_obj is Feld_MenüSchalter) {
                        if (((Feld_MenüSchalter)_obj).AnzeigeAls > 0) {
                            _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                            continue;
                        }
                    } else if (_obj is Feld_ApplikationEnde) {
                        if (((Feld_ApplikationEnde)_obj).AnzeigeAls > 0) {
                            _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                            continue;
                        }
                    } else if (_obj is Feld_Aufruf) {
                        if (((Feld_Aufruf)_obj).AnzeigeAls > 0) {
                            _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                            continue;
                        }
                    }  else if (_obj is Feld_RezeptSpeichern) {
                        if (((Feld_RezeptSpeichern)_obj).AnzeigeAls > 0) {
                            _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                            continue;
                        }
                    }  else if (_obj is Feld_RezeptLaden) {
                        if (((Feld_RezeptLaden)_obj).AnzeigeAls > 0) {
                            _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                            continue;
                        }
                    }  else if (_obj is Feld_RezeptLöschen) {
                        if (((Feld_RezeptLöschen)_obj).AnzeigeAls > 0) {
                            _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                            continue;
                        }
                    } else if (_obj is Feld_DBReport) {
                        if (((Feld_DBReport)_obj).AnzeigeAls > 0) {
                            _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                            continue;
                        }
                    } else if (_obj is Feld_TextReport) {
                        if (((Feld_TextReport)_obj).AnzeigeAls > 0) {
                            _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                            continue;
                        }
                    } else if (_obj is Feld_MeldeStatistik) {
                        if (((Feld_MeldeStatistik)_obj).AnzeigeAls > 0) {
                            _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                            continue;
                        }
                    } else if (_obj is Feld_Tastentransfer) {
                        if (((Feld_Tastentransfer)_obj).AnzeigeAls > 0) {
                            _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                            continue;
                        }
                    } else if (_obj is DBDataProvider) {
                        if (((DBDataProvider)_obj).AnzeigeAls > 0) {
                            _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                            continue;
                        }
                    }else if (_obj is Systemfeld) {
                        // For a Systemfeld, the decision depends on SysFeldMode and is collected
                        // in show, so one add at the end serves every mode.
                        Systemfeld sf = (Systemfeld)_obj;

                        bool show = false;

                        // DateTime and Bildname never flag Ausrichtung. The seven modes from
                        // CALROZOInfo to PVMonitor flag it when AnzeigeAls is not zero, so a
                        // negative value counts here, unlike the > 0 test used for the other
                        // types. Analoguhr and Meldeliste always flag it. Any mode not listed,
                        // FeldGruppierung for instance, leaves show false, and the property is
                        // added plain.
                        switch (sf.SysFeldMode) {
                            case Systemfeld_Modus.DateTime:
                            case Systemfeld_Modus.Bildname:
                                break;
                            case Systemfeld_Modus.CALROZOInfo:
                            case Systemfeld_Modus.VKKInfo:
                            case Systemfeld_Modus.Hardcopy:
                            case Systemfeld_Modus.Meldesystem:
                            case Systemfeld_Modus.Benutzerverwaltung:
                            case Systemfeld_Modus.CleanScreen:
                            case Systemfeld_Modus.PVMonitor: {
                                    if (sf.AnzeigeAls != 0) {
                                        show = true;
                                    }
                                    break;

                                }
                            case Systemfeld_Modus.Analoguhr:
                            case Systemfeld_Modus.Meldeliste: {
                                    show = true;
                                    break;
                                }
                        }

                        if (show) {
                            _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                            continue;
                        }
                    }

                   } else if (p.Name == "Auto_Size") {
                    // Auto_Size is the counterpart of Ausrichtung for the same types: it is
                    // flagged when AnzeigeAls is exactly zero. So AnzeigeAls 2 flags Ausrichtung
                    // and leaves Auto_Size plain, 0 does the reverse, and a negative value flags
                    // neither.
                    if (_obj is Feld_Schalter) {
                        if (((Feld_Schalter)_obj).AnzeigeAls == 0) {
                            _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                            continue;
                        }
                    } else if (_obj is Feld_Taster) {
                        if (((Feld_Taster)_obj).AnzeigeAls == 0) {
                            _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                            continue;
                        }
                    } else if (_obj is Feld_BitSchalter) {
                        if (((Feld_BitSchalter)_obj).AnzeigeAls == 0) {
                            _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                            continue;
                        }
                    } else if (_obj is Feld_Menü) {
                        if (((Feld_Menü)_obj).AnzeigeAls == 0) {
                            _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                            continue;
                        }
                    } else if (_obj is Feld_MenüSchalter) {
                        if (((Feld_MenüSchalter)_obj).AnzeigeAls == 0) {
                            _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                            continue;
                        }
                    } else if (_obj is Feld_ApplikationEnde) {
                        if (((Feld_ApplikationEnde)_obj).AnzeigeAls == 0) {
                            _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                            continue;
                        }
                    } else if (_obj is Feld_Aufruf) {
                        if (((Feld_Aufruf)_obj).AnzeigeAls == 0) {
                            _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                            continue;
                        }
                    }  else if (_obj is Feld_RezeptSpeichern) {
                        if (((Feld_RezeptSpeichern)_obj).AnzeigeAls == 0) {
                            _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                            continue;
                        }
                    }  else if (_obj is Feld_RezeptLaden) {
                        if (((Feld_RezeptLaden)_obj).AnzeigeAls == 0) {
                            _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                            continue;
                        }
                    }  else if (_obj is Feld_RezeptLöschen) {
                        if (((Feld_RezeptLöschen)_obj).AnzeigeAls == 0) {
                            _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                            continue;
                        }
                    } else if (_obj is Feld_DBReport) {
                        if (((Feld_DBReport)_obj).AnzeigeAls == 0) {
                            _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                            continue;
                        }
                    } else if (_obj is Feld_TextReport) {
                        if (((Feld_TextReport)_obj).AnzeigeAls == 0) {
                            _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                            continue;
                        }
                    } else if (_obj is Feld_MeldeStatistik) {
                        if (((Feld_MeldeStatistik)_obj).AnzeigeAls == 0) {
                            _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                            continue;
                        }
                    } else if (_obj is Feld_Tastentransfer) {
                        if (((Feld_Tastentransfer)_obj).AnzeigeAls == 0) {
                            _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                            continue;
                        }
                    } else if (_obj is DBDataProvider) {
                        if (((DBDataProvider)_obj).AnzeigeAls == 0) {
                            _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                            continue;
                        }
                    }else if (_obj is Systemfeld) {
                        Systemfeld sf = (Systemfeld)_obj;

                        bool show = false;

                        // AnzeigeAls 0 sets show first. The mode switch below can only set it,
                        // never clear it.
                        if (sf.AnzeigeAls == 0) {
                            show = true;
                        }

                        // DateTime, Bildname, Analoguhr and Meldeliste force Auto_Size to be
                        // flagged whatever AnzeigeAls is. The other listed modes only break and
                        // keep the AnzeigeAls result. Example: Hardcopy with AnzeigeAls 1 stays
                        // plain, while Meldeliste with AnzeigeAls 1 is flagged. Analoguhr and
                        // Meldeliste therefore flag both Ausrichtung and Auto_Size.
                        switch (sf.SysFeldMode) {
                            case Systemfeld_Modus.DateTime:
                            case Systemfeld_Modus.Bildname:
                            case Systemfeld_Modus.Analoguhr:
                            case Systemfeld_Modus.Meldeliste:
                            {
                                show = true;

                                break;
                            }
                            case Systemfeld_Modus.CALROZOInfo: {

                                    break;

                                }
                            case Systemfeld_Modus.VKKInfo: {

                                    break;
                                }
                            case Systemfeld_Modus.Hardcopy: {

                                    break;
                                }
                            case Systemfeld_Modus.Meldesystem: {

                                    break;
                                }
                            case Systemfeld_Modus.Benutzerverwaltung: {

                                    break;
                                }
                            case Systemfeld_Modus.CleanScreen: {

                                    break;
                                }
                            case Systemfeld_Modus.PVMonitor: {

                                    break;
                                }
                        }

                        if (show) {
                            _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                            continue;
                        }
                    }

                } else if (p.Name == "AnzeigeAls") {
                    // AnzeigeAls itself is flagged only for a Systemfeld in DateTime, Bildname,
                    // Analoguhr or Meldeliste mode, the same four modes that force Auto_Size
                    // above. In every other mode, and on every other type, it falls through and is
                    // added plain.
                    if (_obj is Systemfeld ) {
                        switch (((Systemfeld)_obj).SysFeldMode) {
                            case Systemfeld_Modus.DateTime:
                            case Systemfeld_Modus.Bildname:
                            case Systemfeld_Modus.Analoguhr:
                            case Systemfeld_Modus.Meldeliste:
                            {
                                _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                                // A continue inside a switch applies to the enclosing foreach, so
                                // this skips the shared step. The break statements in the other
                                // cases only leave the switch.
                                continue;
                            }
                            case Systemfeld_Modus.CALROZOInfo: {

                                    break;

                                }
                            case Systemfeld_Modus.VKKInfo: {

                                    break;
                                }
                            case Systemfeld_Modus.Hardcopy: {

                                    break;
                                }
                            case Systemfeld_Modus.Meldesystem: {

                                    break;
                                }
                            case Systemfeld_Modus.Benutzerverwaltung: {

                                    break;
                                }
                            case Systemfeld_Modus.CleanScreen: {

                                    break;
                                }
                            case Systemfeld_Modus.PVMonitor: {

                                    break;
                                }
                        }
                    }
                } else if (p.Name == "DatenTypAnzeige") {
                    // DatenTypAnzeige on a DBReportPro is flagged in every Mode except VDF. In VDF
                    // mode, and on other types, it is added plain.
                    if (_obj is DBReportPro) {
                        DBReportPro db = (DBReportPro)_obj;

                        if (db.Mode != DBReportMode.VDF) {
                            _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                            continue;
                        }
                    }
                } else if (p.Name == "Datentyp") {
                    // Datentyp is flagged on every Feld_LinienDiagramm regardless of its state; on
                    // other types it is added plain.
                    if (_obj is Feld_LinienDiagramm) {
                        _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                        continue;
                    }
                } else if (p.Name == "Winkel") {
                    if (_obj is Feld_Chart) {
                        // Winkel on a Feld_Chart is flagged when CHART_TYP, compared as an int,
                        // equals one of these five Chart_Type values. Any other chart type matches
                        // no case, and Winkel is added plain.
                        switch (((Feld_Chart)_obj).CHART_TYP) {
                            case (int) Chart_Type.Kreis:
                            case (int) Chart_Type.Balken:
                            case (int) Chart_Type.Punktewolke:
                            case (int) Chart_Type.Punkte_und_Linien:
                            case (int) Chart_Type.Linienzug: {
                                    _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                                    continue;
                                }

                        }
                    }
                } else if (p.Name == "DateTimeFormatString" | p.Name == "DateTimeFormatStringWeb") {
                    // Both format-string properties share one rule. They are flagged on a
                    // Systemfeld in any mode other than DateTime, and added plain in DateTime mode
                    // and on other types.
                    if (_obj is Systemfeld) {
                        if (((Systemfeld)_obj).SysFeldMode != Systemfeld_Modus.DateTime) {
                            _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                            continue;
                        }
                    }

                } else if (p.Name == "FeldGruppierungWriteMode") {
                    // FeldGruppierungWriteMode is flagged on a Systemfeld in every mode except
                    // FeldGruppierung. In that mode, and on other types, it is added plain.
                    if (_obj is Systemfeld) {
                        if (((Systemfeld)_obj).SysFeldMode != Systemfeld_Modus.FeldGruppierung) {
                            _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                            continue;
                        }
                    }

                } else if (p.Name == "FieldgroupableBlocked") {
                    // FieldgroupableBlocked is flagged on the listed types when Eingabefeld is
                    // false, and added plain when it is true. The Feld_Taster branch is empty, so
                    // on a Feld_Taster it is always added plain. Any type not tested here reaches
                    // the final else and is always flagged.
                    if (_obj is Feld_Schalter) {
                        if (!((Feld_Schalter)_obj).Eingabefeld) {
                            _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                            continue;
                        }
                    } else if (_obj is Feld_Taster) {
                    } else if (_obj is Feld_AnalogBalken) {
                        if (!((Feld_AnalogBalken)_obj).Eingabefeld) {
                            _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                            continue;
                        }
                    } else if (_obj is Feld_Dezimal) {
                        if (!((Feld_Dezimal)_obj).Eingabefeld) {
                            _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                            continue;
                        }
                    } else if (_obj is Feld_Datum) {
                        if (!((Feld_Datum)_obj).Eingabefeld) {
                            _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                            continue;
                        }
                    } else if (_obj is Feld_Zeit) {
                        if (!((Feld_Zeit)_obj).Eingabefeld) {
                            _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                            continue;
                        }
                    } else if (_obj is Feld_BitSchalter) {
                        if (!((Feld_BitSchalter)_obj).Eingabefeld) {
                            _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                            continue;
                        }
                    } else {
                        // Catches every other type, for example Systemfeld or Feld_DBReport, so on
                        // those types FieldgroupableBlocked is flagged regardless of their state.
                        _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                        continue;
                    }
               }else if(p.Name == "Segment") {
                } else if (p.Name == "DBName") {
                    // DBName on a DBReportPro is flagged unless Mode is ByName, the one mode in
                    // which it is added plain.
                    if (_obj is DBReportPro) {
                        DBReportPro db = (DBReportPro)_obj;

                        if (db.Mode != DBReportMode.ByName) {
                            _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                            continue;
                        }
                    }
                } else if (p.Name == "Adresse" | p.Name == "AdressInfo") {
                    // Only a Systemfeld outside CleanScreen mode is handled here. In CleanScreen
                    // mode and on other types, both properties fall through and are added plain.
                    if (_obj is Systemfeld) {
                        Systemfeld sf = (Systemfeld)_obj;
                        if(sf.SysFeldMode != Systemfeld_Modus.CleanScreen) {

                            // The real Adresse descriptor is replaced rather than flagged: a
                            // PVDummyDescriptor named Adresse takes its place, so for such a
                            // Systemfeld the original never enters the collection. AdressInfo
                            // keeps its own descriptor and is flagged.
                            if (p.Name == "Adresse") {
                                // The dummy keeps the name Adresse and the original category. It
                                // passes null as its second argument and, as its fourth, whatever
                                // GlobalFile.Language returns for the key *Adresse.
                                _propsCollection.Add(new cCustomPropertyDescriptor(new PVDummyDescriptor("Adresse", null, p.Category, GlobalFile.Language.GetString("*Adresse")), true));
                                continue;
                            } else {
                                _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                                continue;
                            }
                        }
                    }
                } else if (p.Name == "Hauptadresse_Bild_Offset_verwenden" | p.Name == "Hauptadresse_Array_Offset_verwenden") {
                    // In the CALROZO_DotNet_Light edition the offset properties in this and the
                    // following branches are dropped completely, because `continue` skips the
                    // shared step. In other editions they fall through and are added unflagged.
                    if (GlobalFile.glbProject.CALROZOVersion == CALROZO_Version.CALROZO_DotNet_Light) {
                        continue;
                    }
                } else if (p.Name == "MaxWertAdresse_Bild_Offset_verwenden" | p.Name == "MinWertAdresse_Bild_Offset_verwenden") {
                    if (GlobalFile.glbProject.CALROZOVersion == CALROZO_Version.CALROZO_DotNet_Light) {
                        continue;
                    }
                } else if (p.Name == "MaxGWAdresse_Bild_Offset_verwenden" | p.Name == "MinGWAdresse_Bild_Offset_verwenden") {
                    if (GlobalFile.glbProject.CALROZOVersion == CALROZO_Version.CALROZO_DotNet_Light) {
                        continue;
                    }
                } else if (p.Name == "Offset_GR" | p.Name == "Offset_PV" | p.Name == "Offset_Offset") {
                    if (GlobalFile.glbProject.CALROZOVersion == CALROZO_Version.CALROZO_DotNet_Light) {
                        continue;
                    }
                } else if (p.Name == "Offset_Array" | p.Name == "Offset_Datenbereich" | p.Name == "Offset_Station") {
                    if (GlobalFile.glbProject.CALROZOVersion == CALROZO_Version.CALROZO_DotNet_Light) {
                        continue;
                    }
                } else if (p.Name == "DBConnection") {
                    // DBConnection on a DBReportPro is flagged unless Mode is Database. On a
                    // LogView it is flagged while UseProjectDBConnection is true, and added plain
                    // when that is false.
                    if (_obj is DBReportPro) {
                        DBReportPro db = (DBReportPro)_obj;

                        if (db.Mode != DBReportMode.Database) {
                            _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                            continue;
                        }
                    }else if (_obj is LogView) {
                        LogView db = (LogView)_obj;
                        if (db.UseProjectDBConnection) {
                            _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                            continue;
                        }
                    }
                } else if (p.Name == "GWFactor") {
                    // GWFactor is flagged only in the CALROZO_DotNetCompactPlus edition. Otherwise it
                    // is added unflagged.
                    if (GlobalFile.glbProject.CALROZOVersion == CALROZO_Version.CALROZO_DotNetCompactPlus) {
                        _propsCollection.Add(new cCustomPropertyDescriptor(p, true));
                        continue;
                    }
                }

                // The shared step for every descriptor that no rule flagged or skipped, including
                // those whose rule condition failed. It wraps the descriptor with the
                // single-argument constructor. If PictureBox's collection contains an equal
                // descriptor, the property is left out entirely.
                if(!pictureBoxProperties.Contains(p)) {
                    _propsCollection.Add(new cCustomPropertyDescriptor(p));
                }
            }
            
            //
            // PropertyOrderAttribute - Basierte Sortierung sollte sein...
            //
            //Collection soll nach den PropertyOrderAttribs sortiert werden
            ArrayList objs = new ArrayList();

            //Liste der Properties erstellen
            foreach (PropertyDescriptor pd in _propsCollection) {
                //Attributsammlung durchforsten
                Attribute attrib = pd.Attributes[typeof(PropertyOrderAttribute)];

                // The order is read from the wrapper descriptors' attributes. A property without
                // PropertyOrderAttribute gets 0. Where it lands relative to the ordered properties
                // depends on how PropertyOrderPair compares, which is what objs.Sort relies on.
                if (attrib != null) {
                    //wurde das Attribut gefunden, wird es an die Liste der IComparables angehängt
                    PropertyOrderAttribute da = (PropertyOrderAttribute)attrib;
                    objs.Add(new PropertyOrderPair(pd.Name, da.Order));
                } else {
                    //Ansonsten wird es mit 0 angehängt
                    objs.Add(new PropertyOrderPair(pd.Name, 0));
                }
            }

            //Sortieren
            objs.Sort();

            // Holds only names, because PropertyDescriptorCollection.Sort takes the wanted order
            // as a string array. That Sort returns a new collection and leaves the original as it
            // was, which is why its result is assigned back to _propsCollection.
            ArrayList sorted = new ArrayList();

            //Sortierte Liste der Properties erstellen (nur die Pd.Namen angehängt)
            foreach (PropertyOrderPair pda in objs) {
                //und in die Liste anhängen
                sorted.Add(pda.Name);
            }

            //Endlich! aktuelle Sammlung sortieren
            _propsCollection = _propsCollection.Sort((string[])sorted.ToArray(typeof(string)));
        }


        /// <summary>
        /// Gives callers that hold the wrapper, such as the owner reported by GetPropertyOwner, the
        /// object that was passed to the constructor.
        /// </summary>
        public object Unwrap {
            get { return _obj; }
        }

        /// <summary>
        /// An empty collection, so no class-level attributes of the wrapped object are reported
        /// through the wrapper.
        /// </summary>
        public AttributeCollection GetAttributes() {
            return new AttributeCollection(null);
        }

        /// <summary>
        /// Returns null, as do GetComponentName, GetConverter, GetDefaultEvent, GetDefaultProperty
        /// and GetEditor below. The wrapper describes nothing but its property list.
        /// </summary>
        public string GetClassName() {
            return null;
        }

        public string GetComponentName() {
            return null;
        }

        public TypeConverter GetConverter() {
            return null;
        }

        public EventDescriptor GetDefaultEvent() {
            return null;
        }

        public PropertyDescriptor GetDefaultProperty() {
            return null;
        }

        public object GetEditor(Type editorBaseType) {
            //Editor
            return null;
        }

        /// <summary>
        /// Both overloads report no events, whatever events the wrapped object has.
        /// </summary>
        public EventDescriptorCollection GetEvents() {
            return new EventDescriptorCollection(null);
        }
        public EventDescriptorCollection GetEvents(Attribute[] attributes) {
            return new EventDescriptorCollection(null);
        }

        /// <summary>
        /// Returns the collection built and sorted in the constructor. It is not rebuilt here, so
        /// later changes to the wrapped object do not show up.
        /// </summary>
        public PropertyDescriptorCollection GetProperties() {
            //Hier wird die Collection für das aktuelle Object zurückgegeben!
            return _propsCollection;
        }

        /// <summary>
        /// The attribute filter is ignored. A caller asking for, say, only browsable properties
        /// still receives every entry of the same precomputed collection, flagged ones included.
        /// </summary>
        public PropertyDescriptorCollection GetProperties(Attribute[] attributes) {
            //Hier wird die Collection für das aktuelle Object zurückgegeben!
            return _propsCollection;
        }

        /// <summary>
        /// Reports the wrapper itself, not the wrapped object, as the owner of every descriptor.
        /// The object is reachable through Unwrap.
        /// </summary>
        public Object GetPropertyOwner(PropertyDescriptor pd) {
            return this;
        }
    }
}
