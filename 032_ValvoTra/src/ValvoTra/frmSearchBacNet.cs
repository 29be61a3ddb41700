/*
 * Searches the text of the nodes of a TreeView handed to the constructor, ignoring case, and
 * selects the first match. Load translates the captions, restores the last search text and reads a
 * history file into the autocomplete list. FormClosing writes that list back and keeps the text
 * for the next instance. The button, F3 or Enter runs one pass starting after the current
 * selection. The shared noMatch flag stops the loops and recursion once a node has been selected,
 * and each edit of the text resets it.
 */
using System;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
	public partial class frmSearchBacNet : System.Windows.Forms.Form
	{
        /// <summary>
        /// Static, so a later instance of this form starts with the text typed in the last closed
        /// one.
        /// </summary>
        private static string lastSearchText;
        private TreeView tvMain;
        private string searchText;
		private AutoCompleteStringCollection acSList;
		private string title;
		/// <summary>
		/// True until FindNodeText selects a node; both search loops check it to stop early.
		/// </summary>
		private bool noMatch;

		private void frmSearch_FormClosing(object sender, FormClosingEventArgs e)
		{
            GlobalFile.SaveFormState(this, "");
			//
			lastSearchText = txtSearch.Text;

			try {
				if ((acSList != null) && (acSList.Count > 0)) {
					// The file is rewritten from the whole list, one entry per line, so it holds
					// the history read at load plus every search of this session.
					System.IO.StreamWriter sWriter = new System.IO.StreamWriter(System.IO.Path.Combine(GlobalFile.SysPath, "sHistory.txt"));
					int acQ = 0;
					checked {
						int loopTo = acSList.Count - 1;
						for (acQ = 0; acQ <= loopTo; acQ++)
							sWriter.WriteLine(acSList[acQ]);
					}
					sWriter.Close();
				}
			} catch (Exception ex) {
				ProjectData.SetProjectError(ex);
				Exception er = ex;
				// Only the exception's type name is shown here, unlike the other handlers, which
				// show the full exception text.
				Interaction.MsgBox(er.GetType().ToString(), MsgBoxStyle.OkOnly);
				ProjectData.ClearProjectError();
			}
		}

		private void frmSearch_KeyUp(object sender, KeyEventArgs e)
		{
			Keys keyCode = e.KeyCode;
			if (keyCode == Keys.Escape) {
				Close();

			} else if (keyCode == Keys.F3 || keyCode == Keys.Return) {
				// The KeyEventArgs is passed on as the EventArgs, so these keys behave like a
				// button click.
				btnSearch_Click(RuntimeHelpers.GetObjectValue(sender), e);

			}
		}

		private void frmSearch_Load(object sender, EventArgs e)
		{
			// get the form control text
			if (((title != null) && ((title ?? "") != (string.Empty ?? "")))) {
				this.Text = title;
			} else {
				this.Text = GlobalFile.Language.GetString(this.Text);
			}
			// translate controls using the GlobalFile.Language.GetString function
			foreach (Control ctrl in this.Controls) {
                ctrl.Text = GlobalFile.Language.GetString(ctrl.Text);
				foreach (Control innerCtrl in ctrl.Controls)
					innerCtrl.Text = GlobalFile.Language.GetString(innerCtrl.Text);
			}


            // fill the search box with the last string
            if ((lastSearchText != null) && ((lastSearchText ?? "") != (string.Empty ?? ""))) {
                // This runs after the translation loop, so the restored search text is not itself
                // passed through GetString.
                txtSearch.Text = lastSearchText;
            }

            // Must exist before any search, since btnSearch_Click adds each search text to it.
            acSList = new AutoCompleteStringCollection();
			//
			// read in the search history
			//
			try {
				if (System.IO.File.Exists(System.IO.Path.Combine(GlobalFile.SysPath, "sHistory.txt"))) {
					System.IO.StreamReader sReader = new System.IO.StreamReader(System.IO.Path.Combine(GlobalFile.SysPath, "sHistory.txt"));
					// Peek returns -1 at end of file.
					while (sReader.Peek() != -1)
						acSList.Add(sReader.ReadLine());
					sReader.Close();
				}
			} catch (Exception ex) {
				ProjectData.SetProjectError(ex);
				Exception er = ex;
 				Interaction.MsgBox(er.ToString(), MsgBoxStyle.OkOnly);
				ProjectData.ClearProjectError();
			}
			// set auto-compleate options
			txtSearch.AutoCompleteMode = AutoCompleteMode.Suggest;
			txtSearch.AutoCompleteSource = AutoCompleteSource.CustomSource;
			txtSearch.AutoCompleteCustomSource = acSList;
			// set search form state based upon last time it was opened
			GlobalFile.LoadFormState(this, "");
			//
			// focus on the search text
			txtSearch.Focus();
		}

		private void FindNodeText(TreeNode tnNode, string FindText)
		{
			// A node whose own text matches is selected, and its children are not searched; for
			// example, "valve" matches "Main Valve 2".
			if ((tnNode.Text.ToLower().IndexOf(FindText.ToLower()) != -1)) {
				tvMain.SelectedNode = tnNode;
				noMatch = false;
			} else {
				foreach (TreeNode tn in tnNode.Nodes) {
					if (noMatch)
						FindNodeText(tn, FindText);
					else
						break;
				}
			}
		}

        /// <summary>
        /// The handlers are attached before InitializeComponent, and noMatch starts true so the
        /// first search can run.
        /// </summary>
        public frmSearchBacNet(ref TreeView Main)
        {
            FormClosing += frmSearch_FormClosing;
            this.KeyUp += frmSearch_KeyUp;
            Load += frmSearch_Load;

            title = null;
            noMatch = true;

            InitializeComponent();

            tvMain = Main;
        }

        private void btnSearch_Click(object sender, EventArgs e)
		{
			// An empty box does nothing; the button is also disabled while the text is empty.
			if (txtSearch.Text.Length > 0) {
                TreeNode node = null;
                TreeNode currentnode = tvMain.SelectedNode;
				bool startFound = false;
				// With a child selected, the search runs over its siblings and starts after it.
				// With a root node or nothing selected, it runs over all children of that root or
				// of the first root.
				if ((tvMain.SelectedNode != null)) {
					if ((tvMain.SelectedNode.Parent != null)) {
						node = tvMain.SelectedNode.Parent;
					} else {
						node = tvMain.SelectedNode;
						startFound = true;
					}
				} else {
					node = tvMain.Nodes[0];
					startFound = true;
				}
				if ((currentnode == null)) {
					currentnode = tvMain.Nodes[0];
				}
				//
				searchText = txtSearch.Text;
				// save the search string to the AutoCompleteStringCollection list
				acSList.Add(txtSearch.Text);
				//
				string FindText = txtSearch.Text;
				//
				// implements a case insensitive search
				noMatch = true;
				if ((node != null)) {
					foreach (TreeNode tn in node.Nodes) {
						//
						if (startFound) {
							if (noMatch)
								FindNodeText(tn, FindText);
							else
								break;
						}
						//
						if (tn.Equals(currentnode)) startFound = true;
						//
					}
				}
				//
				try {
					if (searchText is null || (searchText ?? "") == (string.Empty ?? "")) {
						searchText = txtSearch.Text;
					}
					//
					if ((searchText != null) && !((searchText ?? "") == (string.Empty ?? "")) && noMatch) {
						Interaction.MsgBox(GlobalFile.Language.GetString("*SearchTextNotFound"), MsgBoxStyle.Information, null);
					}
				} catch (Exception ex) {
					ProjectData.SetProjectError(ex);
					Exception er = ex;
					Interaction.MsgBox(er.ToString(), MsgBoxStyle.OkOnly);
					ProjectData.ClearProjectError();
				}
			}
		}

		private void txtSearch_TextChanged(object sender, EventArgs e)
		{
			if ((txtSearch.Text ?? "") != (string.Empty ?? "")) {
				btnSearch.Enabled = true;
			} else {
				btnSearch.Enabled = false;
			}
			// A changed text allows a new search even after an earlier match.
			noMatch = true;
		}
	}
	
}
