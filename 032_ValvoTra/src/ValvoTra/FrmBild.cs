/*
 * Edits one picture, or a container when Nr is negative, as a docked window. The fields are child
 * controls of MyPicture and are registered with their numbers in UsedFieldNumberList; adding and
 * removing go through addNewField, addExistingField and deleteObject, which keep that list, the
 * project's fieldProperties and the undo stack in step. Selection state (currentField,
 * selectedFields) drives the eight markers, the dotted outlines that MyPicture_Paint draws and the
 * property window. The field mouse handlers drag the selection and snap it on release; the surface
 * handlers draw a rubber band and select the fields inside it. Clipboard, container and macro
 * commands build on the same add and delete paths.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using WeifenLuo.WinFormsUI.Docking;

namespace ValvoTra
{
	/// <summary>
	/// Die Zeichenfläche eines Bildes (oder Containers, dann ist Nr negativ): das Hintergrundbild
	/// (MyPicture) in einem Rollbereich (ScrollPanel), darauf die Felder als Steuerelemente. Ein
	/// Klick wählt ein Feld (Strg fügt hinzu), Ziehen verschiebt die gewählten Felder (am Raster,
	/// wenn es aktiv ist), ein Rahmen auf freier Fläche wählt alle Felder darin. Die acht Marker
	/// zeigen das aktuelle Feld.
	/// </summary>
	public partial class FrmBild : DockContent
	{
		/// <summary>
		/// Holds MyPicture, the markers and the zoomed image, and scrolls them together.
		/// </summary>
		public Panel ScrollPanel = new Panel();
		/// <summary>
		/// AutoSize makes the box as large as its image. Its Controls hold only fields, which
		/// Felder relies on.
		/// </summary>
		public PictureBox MyPicture = new PictureBox();
		public ContextMenuStrip conPicture = new ContextMenuStrip();
		internal ToolStripMenuItem ToolStripMenuItem3;

		/// <summary>
		/// The markers sit in ScrollPanel coordinates, so Marker_Positionieren adds MyPicture's
		/// location.
		/// </summary>
		public Label ObjectMarker_Left_Top = new Label();
		public Label ObjectMarker_Left_Middle = new Label();
		public Label ObjectMarker_Left_Bottom = new Label();
		public Label ObjectMarker_Middle_Top = new Label();
		public Label ObjectMarker_Middle_Bottom = new Label();
		public Label ObjectMarker_Right_Top = new Label();
		public Label ObjectMarker_Right_Middle = new Label();
		public Label ObjectMarker_Right_Bottom = new Label();

		/// <summary>
		/// Can differ from selectedFields: a Ctrl click that removes a field from the selection
		/// still makes it current.
		/// </summary>
		public Feld currentField;
		public List<Feld> selectedFields = new List<Feld>();
		/// <summary>
		/// Field numbers in use on this surface; FreieFeldnummer picks the lowest number missing
		/// from it.
		/// </summary>
		public List<int> UsedFieldNumberList = new List<int>();
		public int fixedFieldCount;
		/// <summary>
		/// While true, dragging does not move fields (see Feld_MouseMove).
		/// </summary>
		public bool fieldsFixed;
		public bool isPainting;
		public bool ZoomSelectionMode;
		public float ZoomFactor = 1f;
		public DockState DockStateBeforeModeChange = DockState.Document;

		/// <summary>
		/// Negative for a container; UpdateTabText reads names from ContainerNames then.
		/// </summary>
		private int m_Nr;
		private EditingMode m_Mode = EditingMode.Picture;
		private readonly string m_Bilddatei;
		private bool m_Raster;
		private ZoomedImage m_Zoom;
		private int m_ZoomSelectionFactor = 2;
		private bool m_MouseDown;
		/// <summary>
		/// Last drag point in MyPicture coordinates, moved on after each drag step so that each
		/// delta is relative to the previous step.
		/// </summary>
		private Point m_Start;
		/// <summary>
		/// Last mouse position in MyPicture coordinates; new fields, containers and macros are
		/// placed here.
		/// </summary>
		private Point m_Cursor;
		private Rectangle m_Rubberband;
		/// <summary>
		/// Stays true after mouse up even though m_Rubberband is emptied, so getSelection still
		/// reports a rubber-band selection.
		/// </summary>
		private bool m_RubberbandValid;
		/// <summary>
		/// Set once a drag passes the 3 px threshold; only then does mouse up snap and mark the
		/// project changed.
		/// </summary>
		private bool m_Verschoben;
		private readonly List<Label> m_Marker;

		/// <summary>
		/// With a null file name LadeBild leaves the picture empty.
		/// </summary>
		public FrmBild() : this(null, 0, false)
		{
		}

		public FrmBild(string bilddatei, int nr) : this(bilddatei, nr, false)
		{
		}

		public FrmBild(string bilddatei, int nr, bool container)
		{
			m_Nr = nr;
			m_Bilddatei = bilddatei;
			m_Mode = container ? EditingMode.Container : EditingMode.Picture;
			ScrollPanel.Dock = DockStyle.Fill;
			ScrollPanel.AutoScroll = true;
			ScrollPanel.BackColor = SystemColors.AppWorkspace;
			MyPicture.SizeMode = PictureBoxSizeMode.AutoSize;
			MyPicture.Location = new Point(0, 0);
			ScrollPanel.Controls.Add(MyPicture);
			Controls.Add(ScrollPanel);
			// Groups the eight markers for showing, colouring and resizing them together.
			m_Marker = new List<Label> { ObjectMarker_Left_Top, ObjectMarker_Left_Middle, ObjectMarker_Left_Bottom, ObjectMarker_Middle_Top, ObjectMarker_Middle_Bottom, ObjectMarker_Right_Top, ObjectMarker_Right_Middle, ObjectMarker_Right_Bottom };
			foreach (Label m in m_Marker)
			{
				m.Size = new Size(GlobalFile.MarkerSize, GlobalFile.MarkerSize);
				m.BackColor = GlobalFile.MarkerColor;
				m.Visible = false;
				// Die Marker liegen über dem Bild, nicht darin: MyPicture.Controls hält nur Felder.
				ScrollPanel.Controls.Add(m);
			}
			LadeBild(bilddatei);
			ToolStripMenuItem3 = new ToolStripMenuItem(GlobalFile.Language.GetString("*Field_New"));
			// Each menu entry creates its type from the displayed text through Feld.ofType, at
			// m_Cursor, which is the point of the right click.
			foreach (string typ in new[] { "*field_type_dezimal", "*field_type_schalter", "*field_type_taster", "*field_type_bitschalter", "*field_type_meldetext", "*field_type_zeit", "*field_type_datum", "*field_type_asciistring", "*field_type_bezeichnung", "*field_type_menu", "*field_type_aufruf", "*field_type_symbolanimation" })
			{
				string text = GlobalFile.Language.GetString(typ);
				ToolStripMenuItem3.DropDownItems.Add(text, null, (s, e) => addNewField(Feld.ofType(text)));
			}
			conPicture.Items.Add(ToolStripMenuItem3);
			MyPicture.ContextMenuStrip = conPicture;
			MyPicture.MouseDown += Fläche_MouseDown;
			MyPicture.MouseMove += Fläche_MouseMove;
			MyPicture.MouseUp += Fläche_MouseUp;
			MyPicture.Paint += MyPicture_Paint;
			// Lets the form see Delete even when a field control has the focus.
			KeyPreview = true;
			KeyDown += FrmBild_KeyDown;
			Activated += (s, e) => SetActive();
			// Der Reiter, den das DockPanel zeigt, ist das aktive Bild (Activated kommt für Dokumente nicht).
			VisibleChanged += (s, e) => { if (Visible) SetActive(); };
			FormClosed += FrmBild_FormClosed;
			UpdateTabText();
		}

		private void LadeBild(string datei)
		{
			// A missing file leaves the current image in place. Reading the bytes into memory and
			// copying them into a new Bitmap means the file is not kept open by GDI+, which needs
			// a FromStream image's stream for the image's whole lifetime.
			if (datei != null && File.Exists(datei))
				using (MemoryStream ms = new MemoryStream(File.ReadAllBytes(datei)))
					MyPicture.Image = new Bitmap(Image.FromStream(ms));
		}

		public int Nr
		{
			get { return m_Nr; }
			set { m_Nr = value; UpdateTabText(); }
		}

		public EditingMode Mode
		{
			get { return m_Mode; }
			set { m_Mode = value; }
		}

		public Point GetPictureCursor
		{
			get { return m_Cursor; }
		}

		public bool RubberbandValid
		{
			get { return m_RubberbandValid; }
		}

		// Ist ein Rahmen gezogen oder ein Feld gewählt?
		public bool getSelection
		{
			get { return m_RubberbandValid || selectedFields.Count > 0; }
		}

		public void UpdateTabText()
		{
			// Nr 3 reads BildNamen[2]; Nr -3 reads ContainerNames[3] because of the ++. An index
			// out of range or a null entry gives an empty name, so the tab shows just "[0003]".
			int i = Math.Abs(m_Nr) - 1;
			// Bildnamen stehen unter Nr - 1, Containernamen unter ihrer Nummer.
			string[] namen = m_Nr >= 0 ? GlobalFile.glbProject.BildNamen : GlobalFile.glbProject.ContainerNames;
			if (m_Nr < 0) i++;
			string name = i >= 0 && i < namen.Length && namen[i] != null ? namen[i].Trim() : string.Empty;
			TabText = name + "[" + Strings.Format(Math.Abs(m_Nr), "0000") + "]";
			Text = TabText;
		}

		/// <summary>
		/// Makes this the main window's current picture and refreshes the field explorer; called on
		/// activation and whenever the tab becomes visible.
		/// </summary>
		public void SetActive()
		{
			if (GlobalFile.frmMain0 != null)
			{
				GlobalFile.frmMain0.currentPicture = this;
				GlobalFile.frmMain0.SetToolbarItems();
			}
			if (GlobalFile.frmFeldExplorer0 != null)
				AktualisiereFeldListe();
		}

		#region Bildnummern

		public static bool PictureIsFree(int nr)
		{
			string[] namen = GlobalFile.glbProject.BildNamen;
			// Numbers beyond the names array count as free and numbers below 1 never do: with 10
			// names, nr 11 is free.
			return nr >= 1 && (nr > namen.Length || namen[nr - 1] == null);
		}

		// Erste freie Bildnummer ab start (aufwärts, oder abwärts mit abwärts = true); -1, wenn keine frei ist.
		public static int getFirstFreePicture(int start, bool abwärts = false)
		{
			// The search stays between 1 and the array length, and at least up to 1: with no
			// names, start 1 returns 1 at once.
			int max = Math.Max(GlobalFile.glbProject.BildNamen.Length, 1);
			for (int nr = start; nr >= 1 && nr <= max; nr += abwärts ? -1 : 1)
				if (PictureIsFree(nr)) return nr;
			return -1;
		}

		public static bool freePicturesAvailable()
		{
			return getFirstFreePicture(1) > -1;
		}

		#endregion

		#region Felder

		private IEnumerable<Feld> Felder
		{
			// A live query over MyPicture.Controls; callers that remove fields while looping take
			// a ToList snapshot first.
			get { return MyPicture.Controls.OfType<Feld>(); }
		}

		private int FreieFeldnummer()
		{
			// Lowest positive number not in use: with {1, 2, 4} the result is 3.
			int n = 1;
			while (UsedFieldNumberList.Contains(n)) n++;
			return n;
		}

		// Stellt f an ort ins Bild und ins Projekt; ein Feld, das zurückkommt (Rückgängig, Makro),
		// behält seine Nummer, wenn sie im Bild frei ist. rückgängig legt das Einfügen auf den
		// Rückgängig-Stapel.
		public void addNewField(Feld f, Point ort, bool rückgängig)
		{
			if (f == null) return;
			// A field keeps its number only if it is positive and not yet used here; for example,
			// a copy whose number is taken gets the lowest free one.
			bool frei = f.FeldNummer > 0 && !UsedFieldNumberList.Contains(f.FeldNummer);
			f.BildNr = m_Nr;
			if (!frei) f.FeldNummer = FreieFeldnummer();
			f.Location = ort;
			// Erst ins Projekt: im Containereditor übernimmt ControlAdded das Feld in den Container.
			GlobalFile.glbProject.fieldProperties.Add(f);
			// Registers the number before the next field is added, so that several copies pasted
			// in one loop each get a different number.
			addExistingField(f, true);
			// Makes the new field the only selection and scrolls it into view.
			SetFeld(f.FeldNummer, true);
			GlobalFile.SetChangeFlag(true);
			if (rückgängig) Rückgängig(new List<Feld> { f }, UndoRedoType.NewFieldsInserted);
		}

		public void addNewField(Feld f)
		{
			addNewField(f, new Point(m_Cursor.X, m_Cursor.Y), true);
		}

		private void Rückgängig(List<Feld> felder, UndoRedoType typ)
		{
			// An empty list or a missing main window pushes nothing.
			if (felder.Count > 0 && GlobalFile.frmMain0 != null)
				GlobalFile.frmMain0.PushToUndoStack(new UndoRedoObject(felder, typ, string.Empty, null));
		}

		/// <summary>Stellt ein Feld des Projekts auf die Fläche (ohne es dem Projekt hinzuzufügen).</summary>
		public void addExistingField(Feld f, bool markieren = true)
		{
			if (!UsedFieldNumberList.Contains(f.FeldNummer))
				UsedFieldNumberList.Add(f.FeldNummer);
			f.MouseDown += Feld_MouseDown;
			f.MouseMove += Feld_MouseMove;
			f.MouseUp += Feld_MouseUp;
			// A field is hidden only when its layer exists in GlobalFile.Layers and is switched
			// off; layers out of range or null count as visible.
			f.Visible = f.Layer < 0 || f.Layer >= GlobalFile.Layers.Length || GlobalFile.Layers[f.Layer] == null || GlobalFile.Layers[f.Layer].isVisible;
			MyPicture.Controls.Add(f);
			// The newest field goes on top of the others.
			f.BringToFront();
			if (markieren)
			{
				currentField = f;
				Marker_Positionieren(f);
			}
		}

		// Ersetzt das aktuelle Feld durch sein in einen anderen Typ umgewandeltes Gegenstück.
		public void addConvertedField(Feld neu)
		{
			Feld alt = currentField;
			if (alt != null)
			{
				neu.Location = alt.Location;
				neu.FeldNummer = alt.FeldNummer;
				// Removing the old field first frees its number, so the new field can register the
				// same number. No undo entry is pushed for the swap.
				deleteObject(alt, false);
			}
			neu.BildNr = m_Nr;
			addExistingField(neu, true);
			GlobalFile.glbProject.fieldProperties.Add(neu);
			GlobalFile.SetChangeFlag(true);
		}

		// Nimmt das Feld aus Bild und Projekt; rückgängig legt das Löschen auf den Rückgängig-Stapel.
		public void deleteObject(object o, bool rückgängig = true)
		{
			Feld f = o as Feld;
			if (f == null) return;
			// The undo entry is pushed before the field leaves the surface and the project.
			if (rückgängig) Rückgängig(new List<Feld> { f }, UndoRedoType.FieldsDeleted);
			MyPicture.Controls.Remove(f);
			selectedFields.Remove(f);
			UsedFieldNumberList.Remove(f.FeldNummer);
			GlobalFile.glbProject.fieldProperties.Remove(f);
			if (currentField == f)
			{
				currentField = null;
				Marker_Visible(false);
			}
			GlobalFile.SetChangeFlag(true);
		}

		public void DeleteSelectedObject()
		{
			// A snapshot is needed because Auswahl may return selectedFields itself, which
			// deleteObject changes while the loop runs. All deletions share one undo entry.
			List<Feld> felder = Auswahl().ToList();
			Rückgängig(felder, UndoRedoType.FieldsDeleted);
			foreach (Feld f in felder)
				deleteObject(f, false);
			AktualisiereFeldListe();
		}

		public void RemoveDragDropFields(List<Feld> felder)
		{
			// No undo entry is pushed; the fields are only taken off this surface and out of the
			// project.
			foreach (Feld f in felder)
				deleteObject(f, false);
		}

		// Macht das Feld mit dieser Nummer zum aktuellen; autoscroll rollt es in den sichtbaren Bereich.
		public void SetFeld(int feldNr, bool autoscroll)
		{
			// An unknown number changes nothing.
			foreach (Feld f in Felder)
			{
				if (f.FeldNummer != feldNr) continue;
				currentField = f;
				if (autoscroll) ScrollPanel.ScrollControlIntoView(f);
				{
					// Runs for every match, whatever autoscroll is: the selection becomes this
					// single field.
					selectedFields.Clear();
					selectedFields.Add(f);
					Marker_Positionieren(f);
					ShowFieldMarkings();
				}
				if (GlobalFile.frmProperties0 != null)
					GlobalFile.frmProperties0.SetProperties(ref currentField);
				return;
			}
		}

		public void SelectAllFields()
		{
			// Fields on hidden layers are not selected.
			selectedFields = Felder.Where(f => f.Visible).ToList();
			ShowFieldMarkings();
			Eigenschaften();
		}

		public void InvertSelection()
		{
			// For example, with visible fields A, B and C and A selected, B and C become the
			// selection.
			selectedFields = Felder.Where(f => f.Visible && !selectedFields.Contains(f)).ToList();
			ShowFieldMarkings();
			Eigenschaften();
		}

		private void Eigenschaften()
		{
			if (GlobalFile.frmProperties0 == null) return;
			// No selection leaves the property window as it is; one field is shown in full, and
			// several are shown through the multi-field view.
			if (selectedFields.Count > 1)
				GlobalFile.frmProperties0.SetMultiProperties(selectedFields);
			else if (selectedFields.Count == 1)
			{
				currentField = selectedFields[0];
				GlobalFile.frmProperties0.SetProperties(ref currentField);
			}
		}

		public void ShowFieldMarkings()
		{
			// Only repaints: the outlines come from selectedFields in MyPicture_Paint.
			MyPicture.Invalidate();
		}

		public void HideFieldMarkings()
		{
			selectedFields.Clear();
			MyPicture.Invalidate();
		}

		public void UpdateFieldNumberList()
		{
			// Rebuilt from the fields on the surface and sorted; duplicate numbers stay in the
			// list.
			UsedFieldNumberList = Felder.Select(f => f.FeldNummer).ToList();
			UsedFieldNumberList.Sort();
		}

		// Nummeriert die Felder nach ihrer Lage: zeilenweise (horizontal) oder spaltenweise.
		public void NumberFields(FieldSortMode modus)
		{
			// For example, fields at (10,50), (10,10) and (80,10): Vertical numbers them (10,10) =
			// 1, (10,50) = 2, (80,10) = 3, and horizontal numbers them (10,10) = 1, (80,10) = 2,
			// (10,50) = 3.
			List<Feld> l = modus == FieldSortMode.Vertical
				? Felder.OrderBy(f => f.Left).ThenBy(f => f.Top).ToList()
				: Felder.OrderBy(f => f.Top).ThenBy(f => f.Left).ToList();
			// erst alle Nummern frei (f ohne die Prüfung von FeldNummer), dann neu vergeben
			for (int i = 0; i < l.Count; i++)
				l[i].f = 0;
			for (int i = 0; i < l.Count; i++)
				l[i].FeldNummer = i + 1;
			UpdateFieldNumberList();
			GlobalFile.fieldsRenumbered = true;
			AktualisiereFeldListe();
		}

		public void AktualisiereFeldListe()
		{
			if (GlobalFile.frmFeldExplorer0 != null && !GlobalFile.frmFeldExplorer0.IsDisposed)
			{
				// A local variable is needed because this cannot be passed by ref.
				FrmBild ich = this;
				GlobalFile.frmFeldExplorer0.CreateListFromPicture(ref ich);
			}
		}

		public void reloadFields()
		{
			// The snapshot lets the loop remove controls while it runs. Fields are added without
			// marking, so the markers do not jump to the last one.
			foreach (Feld f in Felder.ToList())
				MyPicture.Controls.Remove(f);
			UsedFieldNumberList.Clear();
			foreach (Feld f in GlobalFile.glbProject.fieldProperties)
				if (f.BildNr == m_Nr && !f.IsDisposed)
					addExistingField(f, false);
			AktualisiereFeldListe();
		}

		public void changeFixedStatus()
		{
			fieldsFixed = !fieldsFixed;
		}

		#endregion

		#region Zwischenablage

		public void copyFields()
		{
			// Stores a new list of the same field objects; copies are made only when pasting.
			GlobalFile.FieldClipBoard = Auswahl().ToList();
		}

		public void cutFields()
		{
			copyFields();
			DeleteSelectedObject();
		}

		// Fügt Kopien der Felder der Zwischenablage ein, um versatz Punkte verschoben.
		public void pasteFields(int versatz)
		{
			// The copies are made and added (ToList) before the single undo entry for all of them
			// is pushed. Each copy lands at its source position plus versatz.
			Rückgängig(GlobalFile.FieldClipBoard.Select(f => Kopie(f, versatz)).ToList(), UndoRedoType.NewFieldsInserted);
		}

		public void DirectCopyFields()
		{
			// The snapshot matters: each copy's addNewField calls SetFeld, which clears and
			// refills selectedFields, the list Auswahl may return.
			Rückgängig(Auswahl().ToList().Select(f => Kopie(f, GlobalFile.RasterAbstand)).ToList(), UndoRedoType.NewFieldsInserted);
		}

		public void DuplicateMultiple(int anzahl)
		{
			List<Feld> felder = Auswahl().ToList(), neu = new List<Feld>();
			for (int i = 1; i <= anzahl; i++)
				neu.AddRange(felder.Select(f => Kopie(f, i * GlobalFile.RasterAbstand)).ToList());
			Rückgängig(neu, UndoRedoType.NewFieldsInserted);
		}

		private IEnumerable<Feld> Auswahl()
		{
			// Returns the live selection list itself, not a copy.
			if (selectedFields.Count > 0) return selectedFields;
			return currentField == null ? new Feld[0] : new[] { currentField };
		}

		private Feld Kopie(Feld f, int versatz)
		{
			Feld neu = null;
			// Copy fills neu; whatever number the copy has is kept by addNewField only if it is
			// free on this surface.
			f.Copy(ref neu);
			addNewField(neu, new Point(f.Left + versatz, f.Top + versatz), false);
			return neu;
		}

		#endregion

		#region Marker, Raster, Zoom

		public void Marker_Visible(bool sichtbar)
		{
			foreach (Label m in m_Marker) m.Visible = sichtbar;
			// die Marker zeigen die Wahl: die Knöpfe für Felder folgen ihr
			if (GlobalFile.frmMain0 != null && GlobalFile.frmMain0.currentPicture == this) GlobalFile.frmMain0.SetToolbarItems();
		}

		public void Marker_Color(Color c)
		{
			foreach (Label m in m_Marker) m.BackColor = c;
		}

		public void Marker_SetSize(int s)
		{
			foreach (Label m in m_Marker) m.Size = new Size(s, s);
			// Marker offsets depend on the size, so the markers are placed again.
			if (currentField != null) Marker_Positionieren(currentField);
		}

		public void Marker_Positionieren(Feld f)
		{
			if (f == null)
			{
				Marker_Visible(false);
				return;
			}
			// Adding MyPicture's location turns field coordinates into ScrollPanel coordinates,
			// which also covers a scrolled picture. With s = 6, Left 100 and Width 40: left
			// markers at 94, middle at 100 + 34 / 2 = 117, right at 140, all just outside the
			// field.
			int s = ObjectMarker_Left_Top.Width, x = MyPicture.Left, y = MyPicture.Top;
			int l = x + f.Left - s, m = x + f.Left + (f.Width - s) / 2, r = x + f.Right;
			int o = y + f.Top - s, mi = y + f.Top + (f.Height - s) / 2, u = y + f.Bottom;
			ObjectMarker_Left_Top.Location = new Point(l, o);
			ObjectMarker_Left_Middle.Location = new Point(l, mi);
			ObjectMarker_Left_Bottom.Location = new Point(l, u);
			ObjectMarker_Middle_Top.Location = new Point(m, o);
			ObjectMarker_Middle_Bottom.Location = new Point(m, u);
			ObjectMarker_Right_Top.Location = new Point(r, o);
			ObjectMarker_Right_Middle.Location = new Point(r, mi);
			ObjectMarker_Right_Bottom.Location = new Point(r, u);
			// Keeps the markers above MyPicture within ScrollPanel.
			foreach (Label mk in m_Marker) mk.BringToFront();
			Marker_Visible(true);
		}

		public void AdjustMarkers_From_Extern(object sender)
		{
			Marker_Positionieren(currentField);
		}

		public void setRaster(bool sichtbar)
		{
			m_Raster = sichtbar;
			MyPicture.Invalidate();
		}

		public void SetZoomSelectionMode(int faktor)
		{
			m_ZoomSelectionFactor = faktor;
			ZoomSelectionMode = true;
			MyPicture.Cursor = Cursors.Cross;
		}

		public void ResetCurrentCursor()
		{
			ZoomSelectionMode = false;
			MyPicture.Cursor = Cursors.Default;
		}

		/// <summary>Zeigt das Bild vergrößert (faktor 2, 4 oder 8); 1 zeigt wieder die Zeichenfläche. x/y: Stelle, die sichtbar werden soll (-1: keine).</summary>
		public void SetZoom(int faktor, int x, int y)
		{
			// Any earlier zoom view is removed and disposed first, so at most one exists.
			if (m_Zoom != null)
			{
				ScrollPanel.Controls.Remove(m_Zoom);
				m_Zoom.Dispose();
				m_Zoom = null;
			}
			ZoomFactor = faktor;
			MyPicture.Visible = faktor <= 1;
			// No zoom view is built without an image, yet MyPicture is still hidden for a factor
			// above 1.
			if (faktor > 1 && MyPicture.Image != null)
			{
				m_Zoom = new ZoomedImage(this, faktor);
				ScrollPanel.Controls.Add(m_Zoom);
				if (x >= 0 && y >= 0)
					ScrollPanel.AutoScrollPosition = new Point(x * faktor - ScrollPanel.Width / 2, y * faktor - ScrollPanel.Height / 2);
			}
		}

		public void PageView()
		{
			SetZoom(1, -1, -1);
			ScrollPanel.AutoScrollPosition = new Point(0, 0);
		}

		public void ResetFieldMoveBoundaries()
		{
			m_Verschoben = false;
		}

		public void SetMouseDownFlag(bool wert)
		{
			m_MouseDown = wert;
		}

		public void HideRubberband()
		{
			m_RubberbandValid = false;
			m_Rubberband = Rectangle.Empty;
			MyPicture.Invalidate();
		}

		/// <summary>Blendet die Felder ein oder aus, um den Hintergrund allein zu zeigen.</summary>
		public void SetBackgroundLayer(bool sichtbar, Size groesse)
		{
			// Sets every field to the same visibility, without applying the layer rule of
			// addExistingField.
			foreach (Feld f in Felder)
				f.Visible = sichtbar;
		}

		public void AddImageHandlers()
		{
			// Removing first ensures the handler is attached once, however often this is called.
			MyPicture.MouseDown -= Fläche_MouseDown;
			MyPicture.MouseDown += Fläche_MouseDown;
		}

		public void RemoveImageHandlers()
		{
			MyPicture.MouseDown -= Fläche_MouseDown;
		}

		private void MyPicture_Paint(object sender, PaintEventArgs e)
		{
			// Draws one-pixel grid dots every RasterAbstand pixels; a spacing of 1 or less draws
			// none.
			if (m_Raster && GlobalFile.RasterAbstand > 1)
				for (int x = 0; x < MyPicture.Width; x += GlobalFile.RasterAbstand)
					for (int y = 0; y < MyPicture.Height; y += GlobalFile.RasterAbstand)
						e.Graphics.FillRectangle(Brushes.Gray, x, y, 1, 1);
			using (Pen p = new Pen(GlobalFile.MarkerColor) { DashStyle = System.Drawing.Drawing2D.DashStyle.Dot })
			{
				foreach (Feld f in selectedFields)
					e.Graphics.DrawRectangle(p, f.Left - 1, f.Top - 1, f.Width + 1, f.Height + 1);
				if (m_Rubberband.Width > 0 && m_Rubberband.Height > 0)
					e.Graphics.DrawRectangle(p, m_Rubberband);
			}
		}

		#endregion

		#region Maus und Tasten

		private int AmRaster(int v)
		{
			// Rounds to the nearest grid line: with spacing 10, 47 gives 50 and 44 gives 40.
			// Math.Round rounds halves to even, so 45 gives 40 and 55 gives 60.
			return GlobalFile.SnapToGrid && GlobalFile.RasterAbstand > 1 ? (int)Math.Round(v / (double)GlobalFile.RasterAbstand) * GlobalFile.RasterAbstand : v;
		}

		private void Feld_MouseDown(object sender, MouseEventArgs e)
		{
			Feld f = (Feld)sender;
			// Ctrl toggles the field. A plain click on an already selected field keeps the
			// multi-selection, so a drag moves all of them.
			if ((ModifierKeys & Keys.Control) != 0)
			{
				if (selectedFields.Contains(f)) selectedFields.Remove(f); else selectedFields.Add(f);
			}
			else if (!selectedFields.Contains(f))
			{
				selectedFields.Clear();
				selectedFields.Add(f);
			}
			currentField = f;
			// Only the left button starts a drag.
			m_MouseDown = e.Button == MouseButtons.Left;
			// Converted into MyPicture coordinates, so that field and surface moves share one
			// coordinate system.
			m_Start = MyPicture.PointToClient(f.PointToScreen(e.Location));
			m_Verschoben = false;
			Marker_Positionieren(f);
			ShowFieldMarkings();
			Eigenschaften();
		}

		private void Feld_MouseMove(object sender, MouseEventArgs e)
		{
			Point p = MyPicture.PointToClient(((Control)sender).PointToScreen(e.Location));
			m_Cursor = p;
			if (!m_MouseDown || fieldsFixed) return;
			int dx = p.X - m_Start.X, dy = p.Y - m_Start.Y;
			// Movement under 3 px in both axes is ignored until a drag has started, so a click
			// does not nudge fields.
			if (!m_Verschoben && Math.Abs(dx) < 3 && Math.Abs(dy) < 3) return;
			m_Verschoben = true;
			foreach (Feld f in selectedFields)
				f.Location = new Point(f.Left + dx, f.Top + dy);
			m_Start = p;
			Marker_Positionieren(currentField);
			MyPicture.Invalidate();
		}

		private void Feld_MouseUp(object sender, MouseEventArgs e)
		{
			if (m_MouseDown && m_Verschoben)
			{
				// Each field snaps its own top-left corner, so fields can move by different
				// amounts.
				foreach (Feld f in selectedFields)
					f.Location = new Point(AmRaster(f.Left), AmRaster(f.Top));
				Marker_Positionieren(currentField);
				GlobalFile.SetChangeFlag(true);
				Eigenschaften();
			}
			m_MouseDown = false;
			m_Verschoben = false;
		}

		private void Fläche_MouseDown(object sender, MouseEventArgs e)
		{
			// Recorded for every button, so that a right click sets the insert point for the
			// context menu.
			m_Cursor = e.Location;
			if (e.Button != MouseButtons.Left) return;
			// A pending zoom selection uses up this click and zooms around it.
			if (ZoomSelectionMode)
			{
				ResetCurrentCursor();
				SetZoom(m_ZoomSelectionFactor, e.X, e.Y);
				return;
			}
			m_Start = e.Location;
			m_MouseDown = true;
			m_Rubberband = Rectangle.Empty;
			m_RubberbandValid = false;
			selectedFields.Clear();
			currentField = null;
			Marker_Visible(false);
			MyPicture.Invalidate();
		}

		private void Fläche_MouseMove(object sender, MouseEventArgs e)
		{
			m_Cursor = e.Location;
			if (!m_MouseDown) return;
			// Normalised so that dragging in any direction gives a positive size.
			m_Rubberband = Rectangle.FromLTRB(Math.Min(m_Start.X, e.X), Math.Min(m_Start.Y, e.Y), Math.Max(m_Start.X, e.X), Math.Max(m_Start.Y, e.Y));
			MyPicture.Invalidate();
		}

		private void Fläche_MouseUp(object sender, MouseEventArgs e)
		{
			if (!m_MouseDown) return;
			m_MouseDown = false;
			// A band must be more than 2 px in each direction; a plain click only clears the
			// selection.
			m_RubberbandValid = m_Rubberband.Width > 2 && m_Rubberband.Height > 2;
			if (m_RubberbandValid)
			{
				// Only visible fields that lie wholly inside the band are selected; both use
				// MyPicture coordinates.
				selectedFields = Felder.Where(f => f.Visible && m_Rubberband.Contains(f.Bounds)).ToList();
				Eigenschaften();
			}
			// Clearing the band removes its outline, while m_RubberbandValid keeps the result.
			m_Rubberband = Rectangle.Empty;
			MyPicture.Invalidate();
		}

		private void FrmBild_KeyDown(object sender, KeyEventArgs e)
		{
			if (e.KeyCode == Keys.Delete && (selectedFields.Count > 0 || currentField != null))
			{
				DeleteSelectedObject();
				e.Handled = true;
			}
		}

		#endregion

		#region Bilddatei, Container, Makros

		/// <summary>Lädt das Hintergrundbild neu aus der Datei (nach Spiegeln oder Größenänderung).</summary>
		public void CreatePicture(string datei)
		{
			LadeBild(datei);
			MyPicture.Refresh();
		}

		// Öffnet das Hintergrundbild im Malprogramm des Editors.
		public void editPicture()
		{
			// Requires the main window, whose dock panel hosts the paint window.
			frmLanneTecPaint paint = frmLanneTecPaint.getInstance(this);
			paint.Show(GlobalFile.frmMain0.dockPanel);
		}

		public void editPictureWithStandardApp()
		{
			if (File.Exists(m_Bilddatei))
				GlobalFile.OpenWithDefaultApp(m_Bilddatei);
		}

		/// <summary>Malt die gewählten Felder ganz (voll) oder nur ihren Rahmen in das Hintergrundbild (Feld.burnIn, das es in tmpImg ablegt).</summary>
		public void BurnInFields(bool voll)
		{
			FrmBild ich = this;
			// Works on a snapshot of the selection, or the current field if nothing is selected.
			foreach (Feld f in Auswahl().ToList())
				f.burnIn(ref ich, voll);
		}

		public void loadContainer(int nr)
		{
			Container c = new Container(nr, true);
			// Inserted at m_Cursor with an undo entry.
			addNewField(c);
		}

		// Menü "Container einfügen": der Eintrag ist der Containername oder "[... NNN]".
		public void loadContainer(object sender, EventArgs e)
		{
			string text = ((ToolStripItem)sender).Text;
			// A container name gives its index. A bracketed entry then takes the number after its
			// last space instead: "Tank [... 012]" gives "012]", trimmed to 12.
			int nr = Array.IndexOf(GlobalFile.glbProject.ContainerNames, text);
			if (text.EndsWith("]") && text.Length > 4)
				int.TryParse(text.Substring(text.LastIndexOf(' ') + 1).TrimEnd(']'), out nr);
			// A name that is not found, in an entry without brackets, leaves -1 and nothing is
			// loaded.
			if (nr >= 0) loadContainer(nr);
		}

		// Menü "Container entfernen": der Eintrag beginnt mit der Containernummer oder nennt sie in Klammern.
		public void removeContainer(object sender, EventArgs e)
		{
			string text = ((ToolStripItem)sender).Text;
			foreach (Container c in Felder.OfType<Container>().ToList())
				if (text.StartsWith(Strings.Format(c.Nummer, "000")) || text.EndsWith(" " + Strings.Format(c.Nummer, "000") + "]"))
				{
					deleteObject(c, true);
					break;
				}
		}

		// Feld -> Als Container speichern: "Neu" nimmt die erste freie Nummer, "Container nnn" ersetzt
		// Container nnn. Der Container bekommt die gewählten Felder und den Ausschnitt des Bildes
		// unter ihnen als Hintergrund und tritt im Bild an ihre Stelle.
		public void createContainer_Click(object sender, EventArgs e)
		{
			List<Feld> felder = Auswahl().ToList();
			if (felder.Count == 0) return;
			string text = ((ToolStripItem)sender).Text;
			// Takes the last three characters through Val: "Container 007" gives 7.
			int nr = text == GlobalFile.Language.GetString("*Container_New") ? ValvoTra.Container.getFirstFreeContainer() : (int)Conversion.Val(text.Substring(text.Length - 3));
			if (nr < 0) return;
			// For example, fields at (100,50,40,20) and (160,80,30,30) give r = (100,50) with size
			// 90x60.
			Rectangle r = felder.Select(f => f.Bounds).Aggregate(Rectangle.Union);
			string tmpImg = Path.Combine(GlobalFile.glbProject.Path, "tmpImg");
			Directory.CreateDirectory(tmpImg);
			// Math.Max keeps the bitmap at least 1x1, since a Bitmap cannot have a zero size.
			using (Bitmap b = new Bitmap(Math.Max(1, r.Width), Math.Max(1, r.Height)))
			{
				using (Graphics g = Graphics.FromImage(b))
					if (MyPicture.Image != null) g.DrawImage(MyPicture.Image, new Rectangle(0, 0, r.Width, r.Height), r, GraphicsUnit.Pixel);
				b.Save(Path.Combine(tmpImg, "Cntr_" + Strings.Format(nr, "000") + ".bmp"), ImageFormat.Bmp);
				b.Save(Path.Combine(tmpImg, "CntrV" + Strings.Format(nr, "000") + ".bmp"), ImageFormat.Bmp);
			}
			if (GlobalFile.glbProject.loadedContainers != null)
				GlobalFile.glbProject.loadedContainers.RemoveAll(d => d.ContainerNr == nr);
			Container c = new Container(nr, true);
			c.getData().FieldList.Clear();
			foreach (Feld f in felder)
			{
				// Removed without an undo entry; only the insertion of the container goes on the
				// undo stack.
				deleteObject(f, false);
				// The negative picture number ties the field to the container, matching the
				// negative Nr used for containers.
				f.BildNr = -nr;
				// Moved relative to r: in the example above, the fields move to (0,0) and (60,30).
				f.Location = new Point(f.Left - r.Left, f.Top - r.Top);
				c.getData().FieldList.Add(f);
			}
			c.getData().RefreshData();
			addNewField(c, r.Location, true);
		}

		// Fügt die Felder des Makros ein, das der Dialog (sender) in seinem Text nennt.
		public void loadMakro(object sender, EventArgs e)
		{
			Makro m = new Makro(((Form)sender).Text, 0);
			foreach (Feld f in m.Controls.OfType<Feld>().ToList())
			{
				// Taken off the macro control before being added, so each field has one parent;
				// each field gets its own undo entry.
				m.Controls.Remove(f);
				addNewField(f, new Point(m_Cursor.X + f.Left, m_Cursor.Y + f.Top), true);
			}
		}

		/// <summary>Speichert die gewählten Felder als Makro (Name.Mkr, .Mke, .bmp im Ordner VisMakro).</summary>
		public void CreateMakro()
		{
			List<Feld> felder = Auswahl().ToList();
			if (felder.Count == 0) return;
			string name = Interaction.InputBox(GlobalFile.Language.GetString("*Makroname"), GlobalFile.Language.GetString("*Makro"));
			// Interaction.InputBox returns an empty string on Cancel, which also ends here.
			if (name.Trim().Length == 0) return;
			string ordner = Path.Combine(GlobalFile.AppPath, "VisMakro");
			Directory.CreateDirectory(ordner);
			Rectangle r = felder.Select(f => f.Bounds).Aggregate(Rectangle.Union);
			using (FileStream mkr = File.Create(Path.Combine(ordner, name + ".Mkr")))
			using (FileStream mke = File.Create(Path.Combine(ordner, name + ".Mke")))
				foreach (Feld f in felder)
				{
					Point alt = f.Location;
					// Saved positions are relative to the union of the fields; the old location is
					// restored after each write.
					f.Location = new Point(f.Left - r.Left, f.Top - r.Top);
					// Each field is written as a 316-byte record to .Mkr, with its extended
					// properties to .Mke.
					mkr.Write(GlobalFile.getFieldProperties(f), 0, 316);
					byte[] ext = f.GetExtendedFieldProperties();
					mke.Write(ext, 0, ext.Length);
					f.Location = alt;
				}
			using (Bitmap b = new Bitmap(Math.Max(1, r.Width), Math.Max(1, r.Height)))
			{
				foreach (Feld f in felder)
					f.DrawToBitmap(b, new Rectangle(f.Left - r.Left, f.Top - r.Top, f.Width, f.Height));
				b.Save(Path.Combine(ordner, name + ".bmp"), ImageFormat.Bmp);
			}
		}

		#endregion

		private void FrmBild_FormClosed(object sender, FormClosedEventArgs e)
		{
			// Clears the main window's current picture only if it still points at this window.
			if (GlobalFile.frmMain0 != null && GlobalFile.frmMain0.currentPicture == this)
			{
				GlobalFile.frmMain0.currentPicture = null;
				GlobalFile.frmMain0.SetToolbarItems();
			}
		}
	}
}
