/*
 * Builds a dockable tree of the open project from global project data, and rebuilds the whole tree
 * on every fill instead of patching single entries. Each node's Tag tells its kind: a positive int
 * is a picture number, a negative int is a container number, a string is either a script file path
 * or "FB" plus a number, and DB nodes carry no tag. Other windows call VonAussenAktualisieren
 * after changes and the VonAussen_Mark_entry methods to select what they edit. The group node
 * fields stay null until the first fill, so the rename and mark methods check them first. A
 * double-click opens a picture or a script according to the Tag.
 */
using System;
using System.Collections;
using System.IO;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using WeifenLuo.WinFormsUI.Docking;

namespace ValvoTra
{
	/// <summary>
	/// Andockfenster mit der Projektstruktur: Bilder, Container, Skripte (*.sci), Funktionsbausteine
	/// und Datenbankverbindungen des geöffneten Projekts. Ein Doppelklick öffnet ein Bild oder ein
	/// Skript. Die anderen Fenster melden Änderungen mit VonAussenAktualisieren und markieren den
	/// Eintrag, den sie gerade bearbeiten.
	/// </summary>
	public partial class frm_ProjectTreeview : DockContent
	{
		public TreeView TreeView2 = new TreeView();

		/// <summary>
		/// The group nodes are replaced on every rebuild, so the mark and rename methods always
		/// search the current nodes.
		/// </summary>
		private TreeNode m_Bilder;
		private TreeNode m_Container;
		private TreeNode m_Skripte;
		private TreeNode m_FB;
		private TreeNode m_DB;

		public frm_ProjectTreeview()
		{
			TabText = GlobalFile.Language.GetString("*Appearance_Treeview");
			Text = TabText;
			TreeView2.Dock = DockStyle.Fill;
			// This keeps the entry marked by another window highlighted while that window has the
			// focus.
			TreeView2.HideSelection = false;
			TreeView2.NodeMouseDoubleClick += TreeView2_NodeMouseDoubleClick;
			Controls.Add(TreeView2);
			DockStateChanged += frm_ProjectTreeview_DockStateChanged;
		}

		private void frm_ProjectTreeview_DockStateChanged(object sender, EventArgs e)
		{
			// Only Hidden and Unknown uncheck the main menu item; docking, floating or auto-hiding
			// leave it checked.
			if ((DockState == DockState.Hidden || DockState == DockState.Unknown) && GlobalFile.frmMain0 != null)
				GlobalFile.frmMain0.AppearanceTreeviewToolStripMenuItem.Checked = false;
		}

		public void loadsettings()
		{
			VonAussenFüllen();
		}

		public void VonAussenFüllen()
		{
			VonAussenFüllen("");
		}

		/// <summary>Baut den Baum aus den Projektdaten neu auf; markiert danach den Eintrag mit diesem Text.</summary>
		public void VonAussenFüllen(string markieren)
		{
			// BeginUpdate and EndUpdate stop redrawing while the whole tree is cleared and
			// refilled.
			TreeView2.BeginUpdate();
			TreeView2.Nodes.Clear();
			TreeNode projekt = TreeView2.Nodes.Add(GlobalFile.glbProject.Projectname);
			m_Bilder = projekt.Nodes.Add(GlobalFile.Language.GetString("*PictureList"));
			// The tag is the index plus one, so BildNamen[0] shows as "[0001] name" with Tag 1.
			// Null slots are skipped, which leaves gaps in the numbers.
			for (int i = 0; i < GlobalFile.glbProject.BildNamen.Length; i++)
				if (GlobalFile.glbProject.BildNamen[i] != null)
					m_Bilder.Nodes.Add(new TreeNode("[" + Strings.Format(i + 1, "0000") + "] " + GlobalFile.glbProject.BildNamen[i].Trim()) { Tag = i + 1 });
			m_Container = projekt.Nodes.Add(GlobalFile.Language.GetString("*ContainerList"));
			// Index 0 is skipped. The tag is the negated number, so index 3 gives "[0003] name"
			// with Tag -3, which never equals a picture tag and is ignored by double-click.
			for (int i = 1; i < GlobalFile.glbProject.ContainerNames.Length; i++)
				if (GlobalFile.glbProject.ContainerNames[i] != null)
					m_Container.Nodes.Add(new TreeNode("[" + Strings.Format(i, "0000") + "] " + GlobalFile.glbProject.ContainerNames[i].Trim()) { Tag = -i });
			m_Skripte = projekt.Nodes.Add("Scripts");
			// Scripts are read from the project folder on disk. The tag keeps the full path that
			// double-click opens.
			if (Directory.Exists(GlobalFile.glbProject.Path))
				foreach (string datei in Directory.GetFiles(GlobalFile.glbProject.Path, "*.sci"))
					m_Skripte.Nodes.Add(new TreeNode(Path.GetFileNameWithoutExtension(datei)) { Tag = datei });
			m_FB = projekt.Nodes.Add("FB");
			FBKnotenFüllen();
			m_DB = projekt.Nodes.Add("DB");
			DBKnotenFüllen();
			projekt.Expand();
			TreeView2.EndUpdate();
			// Marking runs on the rebuilt nodes after EndUpdate. An empty text skips it.
			if (markieren.Length > 0)
				VonAussen_Mark_entry(markieren);
		}

		private void FBKnotenFüllen()
		{
			m_FB.Nodes.Clear();
			foreach (structFB fb in GlobalFile.GLB_FB_LIST)
				m_FB.Nodes.Add(new TreeNode(fb.NR + " " + fb.Name) { Tag = "FB" + fb.NR });
		}

		private void DBKnotenFüllen()
		{
			m_DB.Nodes.Clear();
			foreach (DBConnection db in GlobalFile.glbProject.dbConnections)
				m_DB.Nodes.Add(db.Name);
		}

		public void VonAussenAktualisieren()
		{
			// The selected text is kept because the rebuild discards all nodes. If several nodes
			// share that text, the first one found depth-first is marked again.
			string markiert = TreeView2.SelectedNode == null ? "" : TreeView2.SelectedNode.Text;
			VonAussenFüllen(markiert);
		}

		public void ChangeName_in_Structure(string alt, string neu)
		{
			// Only script nodes are renamed. The comparison ignores case, and every match gets the
			// new name.
			if (m_Skripte == null) return;
			foreach (TreeNode n in m_Skripte.Nodes)
				if (string.Compare(n.Text, alt, true) == 0)
					n.Text = neu;
		}

		/// <summary>
		/// The list is not read. The FB nodes are rebuilt from GLB_FB_LIST.
		/// </summary>
		public void Change_FB(ref Hashtable liste)
		{
			if (m_FB != null) FBKnotenFüllen();
		}

		public void ChangeNameFB_ALL()
		{
			if (m_FB != null) FBKnotenFüllen();
		}

		public void ChangeNameDB_ALL()
		{
			if (m_DB != null) DBKnotenFüllen();
		}

		public void VonAussen_Mark_entry(string text)
		{
			// This is an exact, case-sensitive match over the whole tree, including the project
			// and group nodes.
			TreeNode n = Suchen(TreeView2.Nodes, k => k.Text == text);
			if (n != null) TreeView2.SelectedNode = n;
		}

		public void VonAussen_Mark_entry_Picture(int bildNr)
		{
			Markieren(m_Bilder, bildNr);
		}

		public void VonAussen_Mark_entry_Container(int nr)
		{
			// The number is negated to match the container tags set during the fill.
			Markieren(m_Container, -nr);
		}

		public void VonAussen_Mark_entry_FB(int nr)
		{
			// For example, nr 7 searches for the tag "FB7".
			Markieren(m_FB, "FB" + nr);
		}

		public void VonAussen_Mark_entry_VB(string datei)
		{
			if (m_Skripte == null) return;
			string name = Path.GetFileNameWithoutExtension(datei);
			TreeNode n = Suchen(m_Skripte.Nodes, k => string.Compare(k.Text, name, true) == 0);
			if (n != null) TreeView2.SelectedNode = n;
		}

		private void Markieren(TreeNode wurzel, object tag)
		{
			if (wurzel == null) return;
			// Equals compares boxed ints by value, so Tag 5 matches bildNr 5. An int never equals
			// a string tag.
			TreeNode n = Suchen(wurzel.Nodes, k => Equals(k.Tag, tag));
			if (n != null) TreeView2.SelectedNode = n;
		}

		/// <summary>
		/// The search is depth-first, checking each node before its children, and returns the first
		/// match or null.
		/// </summary>
		private static TreeNode Suchen(TreeNodeCollection knoten, Predicate<TreeNode> passt)
		{
			foreach (TreeNode k in knoten)
			{
				if (passt(k)) return k;
				TreeNode t = Suchen(k.Nodes, passt);
				if (t != null) return t;
			}
			return null;
		}

		private void TreeView2_NodeMouseDoubleClick(object sender, TreeNodeMouseClickEventArgs e)
		{
			// Negative container tags fail nr > 0, and DB nodes have no tag, so both do nothing. A
			// string tag opens a script window only if that file exists.
			if (e.Node.Tag is int nr && nr > 0)
				GlobalFile.frmMain0.Load_Existing_Picture(GlobalFile.glbProject.Filename, nr);
			else if (e.Node.Tag is string datei && File.Exists(datei))
				new SCRIPT_FRM(datei).Show(GlobalFile.frmMain0.dockPanel);
		}
	}
}
