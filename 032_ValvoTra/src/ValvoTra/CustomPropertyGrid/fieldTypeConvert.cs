/*
 * Provides a property-grid drop-down editor that both shows and changes the type of the fields
 * selected in the properties window. The grid calls GetEditStyle and GetPaintValueSupported to
 * learn that it should offer a resizable drop-down and paint a small icon next to the value.
 * PaintValue matches the shown text against localized type names to choose that icon. EditValue
 * fills a list box with the localized type names and opens it through the editor service, which it
 * keeps in a field. When an entry is clicked, convertField replaces every selected field with a
 * converted copy, refreshes the selection and grid, pushes one undo record and closes the
 * drop-down.
 */
using System;
using System.Collections.Generic;
using System.Drawing.Design;
using System.Windows.Forms.Design;
using ValvoTra.My.Resources;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra.CustomPropertyGrid
{
	public class fieldTypeConvert : UITypeEditor
	{
		/// <summary>
		/// Set in EditValue before the list's event handler is attached, and read again in
		/// convertField to close the drop-down, so the two methods share it through this instance.
		/// </summary>
		private IWindowsFormsEditorService editorService;
		
		public fieldTypeConvert()
		{
		}
		
		/// <summary>
		/// DropDown makes the grid show an arrow button for the property; pressing it calls
		/// EditValue, which hosts the list box below.
		/// </summary>
		public override UITypeEditorEditStyle GetEditStyle(System.ComponentModel.ITypeDescriptorContext context)
		{
			return UITypeEditorEditStyle.DropDown;
		}
		
		/// <summary>
		/// Lets the user drag the drop-down's edge, which matters because the list holds many
		/// entries.
		/// </summary>
		public override bool IsDropDownResizable
		{
			get
			{
				return true;
			}
		}
		
		/// <summary>
		/// Returning true makes the grid call PaintValue for every value of this property,
		/// including the one shown in the grid row itself.
		/// </summary>
		public override bool GetPaintValueSupported(System.ComponentModel.ITypeDescriptorContext context)
		{
			return true;
		}
		
		/// <summary>
		/// Chooses the icon with a chain of string comparisons, top to bottom, and draws the first
		/// match scaled into e.Bounds. A value that matches none of the names draws nothing and
		/// leaves the box empty. The names come from GlobalFile.Language, so the chain follows
		/// whatever language is loaded at paint time.
		/// </summary>
		public override void PaintValue(PaintValueEventArgs e)
		{
			// A property with no value yet paints nothing rather than failing on ToString.
			if (e.Value == null)
			{
				return;
			}
			
			// The value is compared as text, so it must be exactly the localized name that
			// EditValue puts into the list, not a Feldtypen value.
			var value = e.Value.ToString();
			
			// Passing false to CompareString makes it a binary comparison, so case and accents
			// must match exactly; 0 means equal.
			if (Operators.CompareString(value, GlobalFile.Language.GetString("*field_type_formfarbschalter"), false) == 0)
			{
				e.Graphics.DrawImage(Resources.Form_Farbschalter, e.Bounds);
			}
			else if (Operators.CompareString(value, GlobalFile.Language.GetString("*field_type_schalter"), false) == 0)
			{
				e.Graphics.DrawImage(Resources.Schalter, e.Bounds);
			}
			else if (Operators.CompareString(value, GlobalFile.Language.GetString("*field_type_dezimal"), false) == 0)
			{
				e.Graphics.DrawImage(Resources.Dezimal, e.Bounds);
			}
			else if (Operators.CompareString(value, GlobalFile.Language.GetString("*field_type_analogbalken"), false) == 0)
			{
				e.Graphics.DrawImage(Resources.Analog_Balken, e.Bounds);
			}
			else if (Operators.CompareString(value, GlobalFile.Language.GetString("*field_type_meldetext"), false) == 0)
			{
				e.Graphics.DrawImage(Resources.Meldetext, e.Bounds);
			}
			else if (Operators.CompareString(value, GlobalFile.Language.GetString("*field_type_menu"), false) == 0)
			{
				e.Graphics.DrawImage(Resources.Menüfeld, e.Bounds);
			}
			else if (Operators.CompareString(value, GlobalFile.Language.GetString("*field_type_aufruf"), false) == 0)
			{
				e.Graphics.DrawImage(Resources.Aufruf, e.Bounds);
			}
			else if (Operators.CompareString(value, GlobalFile.Language.GetString("*field_type_applikationende"), false) == 0)
			{
				e.Graphics.DrawImage(Resources.Applikation_Ende, e.Bounds);
			}
			else if (Operators.CompareString(value, GlobalFile.Language.GetString("*field_report_text"), false) == 0)
			{
				e.Graphics.DrawImage(Resources.Textreport, e.Bounds);
			}
			else if (Operators.CompareString(value, GlobalFile.Language.GetString("*field_rezept_rezeptspeichern"), false) == 0)
			{
				e.Graphics.DrawImage(Resources.Rezept_Speichern, e.Bounds);
			}
			else if (Operators.CompareString(value, GlobalFile.Language.GetString("*field_rezept_rezeptladen"), false) == 0)
			{
				e.Graphics.DrawImage(Resources.Rezept_Laden, e.Bounds);
			}
			else if (Operators.CompareString(value, GlobalFile.Language.GetString("*field_rezept_rezeptlöschen"), false) == 0)
			{
				e.Graphics.DrawImage(Resources.Rezept_Löschen, e.Bounds);
			}
			else if (Operators.CompareString(value, GlobalFile.Language.GetString("*field_type_zeit"), false) == 0)
			{
				e.Graphics.DrawImage(Resources.Zeit, e.Bounds);
			}
			else if (Operators.CompareString(value, GlobalFile.Language.GetString("*field_type_datum"), false) == 0)
			{
				e.Graphics.DrawImage(Resources.Datum, e.Bounds);
			}
			else if (Operators.CompareString(value, GlobalFile.Language.GetString("*field_type_asciistring"), false) == 0)
			{
				e.Graphics.DrawImage(Resources.ASCII_Zeichenkette, e.Bounds);
			}
			else if (Operators.CompareString(value, GlobalFile.Language.GetString("*field_type_linienanimation"), false) == 0)
			{
				e.Graphics.DrawImage(Resources.Linienformat, e.Bounds);
			}
			else if (Operators.CompareString(value, GlobalFile.Language.GetString("*field_type_taster"), false) == 0)
			{
				e.Graphics.DrawImage(Resources.Taster, e.Bounds);
			}
			else if (Operators.CompareString(value, GlobalFile.Language.GetString("*field_type_proformat"), false) == 0)
			{
				e.Graphics.DrawImage(Resources.Pro_Format, e.Bounds);
			}
			else if (Operators.CompareString(value, GlobalFile.Language.GetString("*field_type_liniendiagramm"), false) == 0)
			{
				e.Graphics.DrawImage(Resources.Liniendiagramm, e.Bounds);
			}
			else if (Operators.CompareString(value, GlobalFile.Language.GetString("*field_type_symbolanimation"), false) == 0)
			{
				e.Graphics.DrawImage(Resources.Symbolanimation, e.Bounds);
			}
			else if (Operators.CompareString(value, GlobalFile.Language.GetString("*field_type_bildformat"), false) == 0)
			{
				e.Graphics.DrawImage(Resources.Bildformat, e.Bounds);
			}
			else if (Operators.CompareString(value, GlobalFile.Language.GetString("*field_type_tastentransfer"), false) == 0)
			{
				e.Graphics.DrawImage(Resources.Tastentransfer, e.Bounds);
			}
			else if (Operators.CompareString(value, GlobalFile.Language.GetString("*field_report_db"), false) == 0)
			{
				e.Graphics.DrawImage(Resources.DB_Report, e.Bounds);
			}
			else if (Operators.CompareString(value, GlobalFile.Language.GetString("*field_type_protokollblock"), false) == 0)
			{
				// The protokollblock name is not in the list built by EditValue, so this icon
				// appears only for a value that already holds that text.
				e.Graphics.DrawImage(Resources.Protokoll_Block, e.Bounds);
			}
			else if (Operators.CompareString(value, GlobalFile.Language.GetString("*field_type_kreiszeiger"), false) == 0)
			{
				e.Graphics.DrawImage(Resources.Kreiszeiger, e.Bounds);
			}
			else if (Operators.CompareString(value, GlobalFile.Language.GetString("*field_type_tabelle"), false) == 0)
			{
				e.Graphics.DrawImage(Resources.Tabelle, e.Bounds);
			}
			else if (Operators.CompareString(value, GlobalFile.Language.GetString("*field_type_bezeichnung"), false) == 0)
			{
				e.Graphics.DrawImage(Resources.Bezeichnung, e.Bounds);
			}
			else if (Operators.CompareString(value, GlobalFile.Language.GetString("*field_type_menüschalter"), false) == 0)
			{
				e.Graphics.DrawImage(Resources.Menüschalter, e.Bounds);
			}
			else if (Operators.CompareString(value, GlobalFile.Language.GetString("*field_type_media"), false) == 0)
			{
				e.Graphics.DrawImage(Resources.Mediafeld, e.Bounds);
			}
			else if (Operators.CompareString(value, GlobalFile.Language.GetString("*field_type_bitschalter"), false) == 0)
			{
				e.Graphics.DrawImage(Resources.Bitschalter, e.Bounds);
			}
			else if (Operators.CompareString(value, GlobalFile.Language.GetString("*field_type_meldestatistik"), false) == 0)
			{
				e.Graphics.DrawImage(Resources.Meldestatistik, e.Bounds);
			}
			else if (Operators.CompareString(value, GlobalFile.Language.GetString("*Container_Instanz"), false) == 0)
			{
				// Container_Instanz has an icon here but is neither in the drop-down nor handled
				// in convertField, so it can be displayed but not chosen or converted to.
				e.Graphics.DrawImage(Resources.Container_16_16, e.Bounds);
			}
			else if (Operators.CompareString(value, GlobalFile.Language.GetString("*field_type_linienschreiber"), false) == 0)
			{
				e.Graphics.DrawImage(Resources._16_16_Linienschreiber, e.Bounds);
			}
			else if (Operators.CompareString(value, GlobalFile.Language.GetString("*field_type_skala"), false) == 0)
			{
				e.Graphics.DrawImage(Resources._16_16_Skala, e.Bounds);
			}
			else if (Operators.CompareString(value, GlobalFile.Language.GetString("*field_type_dbdataprovider"), false) == 0)
			{
				e.Graphics.DrawImage(Resources._16_16_DBProvider, e.Bounds);
			}
			else if (Operators.CompareString(value, GlobalFile.Language.GetString("*field_type_systemfeld"), false) == 0)
			{
				e.Graphics.DrawImage(Resources._16_16_Systemfeld, e.Bounds);
			}
			else if (Operators.CompareString(value, GlobalFile.Language.GetString("*field_type_logview"), false) == 0)
			{
				e.Graphics.DrawImage(Resources._16x16_Reportfeld, e.Bounds);
			}
			else if (Operators.CompareString(value, GlobalFile.Language.GetString("*field_type_chart"), false) == 0)
			{
				// The chart type reuses the analog bar image, so in the grid the two types look
				// the same and only the text tells them apart.
				e.Graphics.DrawImage(Resources.Analog_Balken, e.Bounds);
			}
		}
		
		/// <summary>
		/// Builds the list fresh on each call and blocks in DropDownControl until convertField
		/// closes it. It always returns null rather than the chosen name; the change takes effect
		/// in convertField, which replaces the selected fields themselves.
		/// </summary>
		public override object EditValue(System.ComponentModel.ITypeDescriptorContext context, IServiceProvider provider, object value)
		{
			// A new ListBox on each open means the handler attached below is never attached twice
			// to the same control.
			var lb = new System.Windows.Forms.ListBox();
			// A fixed height of 500 pixels; the drop-down can still be resized because
			// IsDropDownResizable is true.
			lb.Height = 500;
			// Items are added in three calls, thirty, then four, then two, giving thirty-six
			// entries. The order is only what the user sees, because convertField matches the
			// chosen item by its text and not by its index.
			lb.Items.AddRange(new[]
			{
				GlobalFile.Language.GetString("*field_type_dezimal"),
				GlobalFile.Language.GetString("*field_type_schalter"),
				GlobalFile.Language.GetString("*field_type_taster"),
				GlobalFile.Language.GetString("*field_type_bitschalter"),
				GlobalFile.Language.GetString("*field_type_meldetext"),
				GlobalFile.Language.GetString("*field_type_analogbalken"),
				GlobalFile.Language.GetString("*field_type_zeit"),
				GlobalFile.Language.GetString("*field_type_datum"),
				GlobalFile.Language.GetString("*field_type_asciistring"),
				GlobalFile.Language.GetString("*field_type_kreiszeiger"),
				GlobalFile.Language.GetString("*field_type_bezeichnung"),
				GlobalFile.Language.GetString("*field_type_menu"),
				GlobalFile.Language.GetString("*field_type_menüschalter"),
				GlobalFile.Language.GetString("*field_type_applikationende"),
				GlobalFile.Language.GetString("*field_type_aufruf"),
				GlobalFile.Language.GetString("*field_rezept_rezeptladen"),
				GlobalFile.Language.GetString("*field_rezept_rezeptspeichern"),
				GlobalFile.Language.GetString("*field_rezept_rezeptlöschen"),
				GlobalFile.Language.GetString("*field_report_text"),
				GlobalFile.Language.GetString("*field_report_db"),
				GlobalFile.Language.GetString("*field_type_meldestatistik"),
				GlobalFile.Language.GetString("*field_type_formfarbschalter"),
				GlobalFile.Language.GetString("*field_type_symbolanimation"),
				GlobalFile.Language.GetString("*field_type_tabelle"),
				GlobalFile.Language.GetString("*field_type_liniendiagramm"),
				GlobalFile.Language.GetString("*field_type_linienanimation"),
				GlobalFile.Language.GetString("*field_type_proformat"),
				GlobalFile.Language.GetString("*field_type_bildformat"),
				GlobalFile.Language.GetString("*field_type_tastentransfer"),
				GlobalFile.Language.GetString("*field_type_media")
			});
			// These four names also have branches in convertField and icons in PaintValue, so a
			// new type has to be added in all three places to work fully.
			lb.Items.AddRange(new[]
			{
				GlobalFile.Language.GetString("*field_type_linienschreiber"),
				GlobalFile.Language.GetString("*field_type_skala"),
				GlobalFile.Language.GetString("*field_type_dbdataprovider"),
				GlobalFile.Language.GetString("*field_type_logview")
			});
			lb.Items.Add(GlobalFile.Language.GetString("*field_type_systemfeld"));
			lb.Items.Add(GlobalFile.Language.GetString("*field_type_chart"));
			// The provider must supply IWindowsFormsEditorService; otherwise DropDownControl below
			// is called on null and throws.
			editorService = (IWindowsFormsEditorService)provider.GetService(typeof(IWindowsFormsEditorService));
			// Attached after all items are added and after editorService is set, so the handler
			// can always close the drop-down. The list opens with no item selected, so the first
			// click raises SelectedIndexChanged and starts the conversion at once.
			lb.SelectedIndexChanged += convertField;
			// Blocks until CloseDropDown is called in convertField or the user dismisses the
			// drop-down without choosing.
			editorService.DropDownControl(lb);
			return null;
		}
		
		/// <summary>
		/// Handles the click in the list. For each object selected in the properties window it
		/// unwraps the field, converts it to the chosen type and swaps the new field into the
		/// current picture. It also collects copies of the old fields for undo. One UndoRedoObject
		/// is then pushed for the whole batch. For example, with two fields selected and Zeit
		/// chosen, if the first converts and the second's ConvertTo returns null, changedList and
		/// the undo list each hold one entry and only the converted field stays selected.
		/// </summary>
		private void convertField(object sender, EventArgs e)
		{
			var changedList = new List<Feld>();
			List<object> undoRedoExchangeList = null;
			object[] exchangeInformations = null;
			UndoRedoObject undo = null;
			Feld exchangeField = null;
			try
			{
				// Any other sender is ignored, but the drop-down is still closed at the end.
				if (sender is System.Windows.Forms.ListBox)
				{
					// Returns through the else branch below without reaching CloseDropDown, so
					// when the properties window is absent the list stays open.
					if (GlobalFile.frmProperties0 != null)
					{
						changedList = new List<Feld>();
						undoRedoExchangeList = new List<object>();
						Feld convertedField = null;
						//Objekttypen im Eigenschaftenfenster konvertieren
						foreach (cPropertyDescriptorWrapper wrapperObject in GlobalFile.frmProperties0.PropertyGrid.SelectedObjects)
						{
							// Unwrap is read again wherever the old field is needed below, so the
							// wrapper's Unwrap value is what is deleted, copied and given to the
							// undo exchange.
							var field = (Feld)wrapperObject.Unwrap;
							// The chosen text is the same on every pass; it is read inside the
							// loop, once for each selected field.
							var selected = ((System.Windows.Forms.ListBox)sender).SelectedItem.ToString();
							// Maps each localized name to a Feldtypen value, mostly by the same
							// name, but the linienschreiber entry converts to
							// Feldtypen.DBReportPro. Any text that matches no branch sets
							// convertedField to null, so that field is left unchanged and does not
							// join the new selection.
							if (Operators.CompareString(selected, GlobalFile.Language.GetString("*field_type_formfarbschalter"), false) == 0)
							{
								//Farbschalter
								convertedField = field.ConvertTo(Feldtypen.FormFarbSchalter);
							}
							else if (Operators.CompareString(selected, GlobalFile.Language.GetString("*field_type_schalter"), false) == 0)
							{
								//Schalter
								convertedField = field.ConvertTo(Feldtypen.Schalter);
							}
							else if (Operators.CompareString(selected, GlobalFile.Language.GetString("*field_type_dezimal"), false) == 0)
							{
								//Dezimalanziege
								convertedField = field.ConvertTo(Feldtypen.Dezimal);
							}
							else if (Operators.CompareString(selected, GlobalFile.Language.GetString("*field_type_analogbalken"), false) == 0)
							{
								//Analoganzeige
								convertedField = field.ConvertTo(Feldtypen.Analog_Balken);
							}
							else if (Operators.CompareString(selected, GlobalFile.Language.GetString("*field_type_meldetext"), false) == 0)
							{
								//Meldetext
								convertedField = field.ConvertTo(Feldtypen.MeldeText);
							}
							else if (Operators.CompareString(selected, GlobalFile.Language.GetString("*field_type_menu"), false) == 0)
							{
								//Menüfeld
								convertedField = field.ConvertTo(Feldtypen.Menü);
							}
							else if (Operators.CompareString(selected, GlobalFile.Language.GetString("*field_type_aufruf"), false) == 0)
							{
								//Aufruffeld
								convertedField = field.ConvertTo(Feldtypen.Aufruf);
							}
							else if (Operators.CompareString(selected, GlobalFile.Language.GetString("*field_type_applikationende"), false) == 0)
							{
								//Applikation Ende-Feld
								convertedField = field.ConvertTo(Feldtypen.Applikation_Ende);
							}
							else if (Operators.CompareString(selected, GlobalFile.Language.GetString("*field_report_text"), false) == 0)
							{
								//Text Report-Feld
								convertedField = field.ConvertTo(Feldtypen.TextReport);
							}
							else if (Operators.CompareString(selected, GlobalFile.Language.GetString("*field_rezept_rezeptspeichern"), false) == 0)
							{
								//Rezept Speichern-Feld
								convertedField = field.ConvertTo(Feldtypen.Rezept_Speichern);
							}
							else if (Operators.CompareString(selected, GlobalFile.Language.GetString("*field_rezept_rezeptladen"), false) == 0)
							{
								//Rezept Laden-Feld
								convertedField = field.ConvertTo(Feldtypen.Rezept_Laden);
							}
							else if (Operators.CompareString(selected, GlobalFile.Language.GetString("*field_rezept_rezeptlöschen"), false) == 0)
							{
								//Rezept Löschen-Feld
								convertedField = field.ConvertTo(Feldtypen.Rezept_Löschen);
							}
							else if (Operators.CompareString(selected, GlobalFile.Language.GetString("*field_type_zeit"), false) == 0)
							{
								//Zeit-Feld
								convertedField = field.ConvertTo(Feldtypen.Zeit);
							}
							else if (Operators.CompareString(selected, GlobalFile.Language.GetString("*field_type_datum"), false) == 0)
							{
								//Datum-Feld
								convertedField = field.ConvertTo(Feldtypen.Datum);
							}
							else if (Operators.CompareString(selected, GlobalFile.Language.GetString("*field_type_asciistring"), false) == 0)
							{
								//ASCII-Zeichenkette-Feld
								convertedField = field.ConvertTo(Feldtypen.Ascii);
							}
							else if (Operators.CompareString(selected, GlobalFile.Language.GetString("*field_type_linienanimation"), false) == 0)
							{
								//Linien-Animation-Feld
								convertedField = field.ConvertTo(Feldtypen.Linien_Animation);
							}
							else if (Operators.CompareString(selected, GlobalFile.Language.GetString("*field_type_taster"), false) == 0)
							{
								//Taster-Feld
								convertedField = field.ConvertTo(Feldtypen.Taster);
							}
							else if (Operators.CompareString(selected, GlobalFile.Language.GetString("*field_type_proformat"), false) == 0)
							{
								//Pro-Format-Feld
								convertedField = field.ConvertTo(Feldtypen.ProFormat);
							}
							else if (Operators.CompareString(selected, GlobalFile.Language.GetString("*field_type_liniendiagramm"), false) == 0)
							{
								//Linien-Diagramm-Feld
								convertedField = field.ConvertTo(Feldtypen.Linien_Diagramm);
							}
							else if (Operators.CompareString(selected, GlobalFile.Language.GetString("*field_type_symbolanimation"), false) == 0)
							{
								//Symbol-Animation-Feld
								convertedField = field.ConvertTo(Feldtypen.Symbol_animation);
							}
							else if (Operators.CompareString(selected, GlobalFile.Language.GetString("*field_type_bildformat"), false) == 0)
							{
								//Bild-Format-Feld
								convertedField = field.ConvertTo(Feldtypen.BildFormat);
							}
							else if (Operators.CompareString(selected, GlobalFile.Language.GetString("*field_type_tastentransfer"), false) == 0)
							{
								//Tastentransfer-Feld
								convertedField = field.ConvertTo(Feldtypen.Tastentransfer);
							}
							else if (Operators.CompareString(selected, GlobalFile.Language.GetString("*field_report_db"), false) == 0)
							{
								//DB-Report-Feld
								convertedField = field.ConvertTo(Feldtypen.DBReport);
							}
							else if (Operators.CompareString(selected, GlobalFile.Language.GetString("*field_type_protokollblock"), false) == 0)
							{
								//Protokoll-Block-Feld
								convertedField = field.ConvertTo(Feldtypen.ProtokollBlock);
							}
							else if (Operators.CompareString(selected, GlobalFile.Language.GetString("*field_type_kreiszeiger"), false) == 0)
							{
								//Kreis-Zeiger-Feld
								convertedField = field.ConvertTo(Feldtypen.KreisZeiger);
							}
							else if (Operators.CompareString(selected, GlobalFile.Language.GetString("*field_type_tabelle"), false) == 0)
							{
								//Tabelle-Feld
								convertedField = field.ConvertTo(Feldtypen.Tabelle);
							}
							else if (Operators.CompareString(selected, GlobalFile.Language.GetString("*field_type_bezeichnung"), false) == 0)
							{
								//Bezeichnung-Feld
								convertedField = field.ConvertTo(Feldtypen.Bezeichnung);
							}
							else if (Operators.CompareString(selected, GlobalFile.Language.GetString("*field_type_menüschalter"), false) == 0)
							{
								//Menüschalter-Feld
								convertedField = field.ConvertTo(Feldtypen.MenüSchalter);
							}
							else if (Operators.CompareString(selected, GlobalFile.Language.GetString("*field_type_media"), false) == 0)
							{
								//Media-Feld
								convertedField = field.ConvertTo(Feldtypen.MediaFeld);
							}
							else if (Operators.CompareString(selected, GlobalFile.Language.GetString("*field_type_bitschalter"), false) == 0)
							{
								//Bit-Schalter-Feld
								convertedField = field.ConvertTo(Feldtypen.BitSchalter);
							}
							else if (Operators.CompareString(selected, GlobalFile.Language.GetString("*field_type_meldestatistik"), false) == 0)
							{
								//Meldestatisik-Feld
								convertedField = field.ConvertTo(Feldtypen.Meldestatistik);
							}
							else if (Operators.CompareString(selected, GlobalFile.Language.GetString("*field_type_linienschreiber"), false) == 0)
							{
								//Linienschreiber-Feld
								convertedField = field.ConvertTo(Feldtypen.DBReportPro);
							}
							else if (Operators.CompareString(selected, GlobalFile.Language.GetString("*field_type_skala"), false) == 0)
							{
								//Skalen-Feld
								convertedField = field.ConvertTo(Feldtypen.Skala);
							}
							else if (Operators.CompareString(selected, GlobalFile.Language.GetString("*field_type_dbdataprovider"), false) == 0)
							{
								//DB-Datenlieferant-Feld
								convertedField = field.ConvertTo(Feldtypen.DBDataProvider);
							}
							else if (Operators.CompareString(selected, GlobalFile.Language.GetString("*field_type_systemfeld"), false) == 0)
							{
								//Systemfeld
								convertedField = field.ConvertTo(Feldtypen.Systemfeld);
							}
							else if (Operators.CompareString(selected, GlobalFile.Language.GetString("*field_type_logview"), false) == 0)
							{
								//Log-View-Feld
								convertedField = field.ConvertTo(Feldtypen.LogView);
							}
							else if (Operators.CompareString(selected, GlobalFile.Language.GetString("*field_type_chart"), false) == 0)
							{
								//Chart-Feld
								convertedField = field.ConvertTo(Feldtypen.Chart);
							}
							else
							{
								//kein Konvertierung
								convertedField = null;
							}
							// A null result skips the swap, the undo copy and the selection entry
							// for this field only; the loop goes on with the remaining fields.
							if (convertedField != null)
							{
								//für Undo/Redo
								GlobalFile.frmMain0.ExchangeUndoRedoFieldReference((Feld)wrapperObject.Unwrap, convertedField);
								//konvertiertes Feld markieren
								convertedField.isMarkiert = true;
								//altes Feld löschen
								if (GlobalFile.frmMain0.currentPicture != null)
								{
									// The old field is removed before the converted one is added.
									// Both calls, and the entry in changedList, depend on a
									// current picture; without one the field is converted and
									// copied for undo but is not placed in any picture.
									GlobalFile.frmMain0.currentPicture.deleteObject((Feld)wrapperObject.Unwrap);
									//konvertiertes Feld einfügen
									GlobalFile.frmMain0.currentPicture.addConvertedField(convertedField);
									//Liste mit den umgewandelten Feldern
									changedList.Add(convertedField);
								}
								
								//Kopie des Quelle-Objekts für Undo/Redo
								Feld exchangeWrapper = (Feld)wrapperObject.Unwrap;
								// Feld.ofType receives the source and returns exchangeField, and
								// Copy is then called on the source with exchangeField as its
								// target. The undo record gets this separate object rather than
								// the removed field itself.
								exchangeField = Feld.ofType(ref exchangeWrapper);
								((Feld)wrapperObject.Unwrap).Copy(ref exchangeField);
								// Entries are added here whether or not a current picture exists,
								// so this list can be longer than changedList.
								undoRedoExchangeList.Add(exchangeField);
							}
						}
						// The picture's selection is replaced by the converted fields only; fields
						// that were not converted drop out of it. This line reads currentPicture
						// without the null check used inside the loop.
						GlobalFile.frmMain0.currentPicture.selectedFields = changedList;
						// Rebuilds the property grid from the new selection, so it shows the
						// converted fields instead of the removed ones.
						GlobalFile.frmProperties0.SetMultiProperties(GlobalFile.frmMain0.currentPicture.selectedFields);
						//Undo-Objekt erzeugen und auf Stack schieben
						exchangeInformations = undoRedoExchangeList.ToArray();
						// One undo record holds the whole batch: the new fields, the
						// FieldTypeChanged kind, an empty text and the copies of the old fields as
						// an object array. It is built and pushed even when no field was converted
						// and both lists are empty.
						undo = new UndoRedoObject(changedList, UndoRedoType.FieldTypeChanged, string.Empty, exchangeInformations);
						// Pushed only after every selected field has been processed, so a single
						// undo step reverses the whole conversion.
						GlobalFile.frmMain0.PushToUndoStack(undo);
					}
					else
					{
						// Leaves before CloseDropDown; the finally block still runs.
						return;
					}
				}
				
			}
			catch (Exception ex)
			{
				// An exception ends the loop early: fields converted before it stay converted, and
				// no undo record is pushed for them. Because the exception is logged and not
				// rethrown, CloseDropDown below still runs.
				GlobalFile.WriteToErrorLog(ex.ToString());
			}
			finally
			{
				undo = null;
				changedList = null;
				undoRedoExchangeList = null;
				exchangeInformations = null;
				exchangeField = null;
			}
			// Closing the drop-down lets DropDownControl in EditValue return, which ends the edit.
			editorService.CloseDropDown();
		}
	}
}
