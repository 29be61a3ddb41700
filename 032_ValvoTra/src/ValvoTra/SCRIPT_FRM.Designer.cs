using System.Drawing;
using System.Windows.Forms;

namespace ValvoTra
{
	[global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
	public partial class SCRIPT_FRM : global::System.Windows.Forms.Form
	{
		//Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
		[global::System.Diagnostics.DebuggerNonUserCode()]
		protected override void Dispose(bool disposing)
		{
			try {
				if (disposing && components != null) {
					components.Dispose();
				}
			} finally {
				base.Dispose(disposing);
			}
		}

		//Wird vom Windows Form-Designer benötigt.
		private global::System.ComponentModel.IContainer components = null;

		//Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
		//Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
		//Das Bearbeiten mit dem Code-Editor ist nicht möglich.
		[global::System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent()
		{
			this.components = new global::System.ComponentModel.Container();
			global::System.ComponentModel.ComponentResourceManager resources = new global::System.ComponentModel.ComponentResourceManager(typeof(global::ValvoTra.SCRIPT_FRM));
			this.ToolStrip1 = new global::System.Windows.Forms.ToolStrip();
			this.NeuToolStripButton = new global::System.Windows.Forms.ToolStripButton();
			this.ÖffnenToolStripButton = new global::System.Windows.Forms.ToolStripButton();
			this.SpeichernToolStripButton = new global::System.Windows.Forms.ToolStripButton();
			this.DruckenToolStripButton = new global::System.Windows.Forms.ToolStripButton();
			this.toolStripSeparator = new global::System.Windows.Forms.ToolStripSeparator();
			this.AusschneidenToolStripButton = new global::System.Windows.Forms.ToolStripButton();
			this.KopierenToolStripButton = new global::System.Windows.Forms.ToolStripButton();
			this.EinfügenToolStripButton = new global::System.Windows.Forms.ToolStripButton();
			this.CommentToolstripButton = new global::System.Windows.Forms.ToolStripButton();
			this.UnCommentToolStripButton = new global::System.Windows.Forms.ToolStripButton();
			this.BlockFormatToolStripButton = new global::System.Windows.Forms.ToolStripButton();
			this.toolStripSeparator3 = new global::System.Windows.Forms.ToolStripSeparator();
			this.HilfeToolStripButton = new global::System.Windows.Forms.ToolStripButton();
			this.CompileToolStripButton = new global::System.Windows.Forms.ToolStripButton();
			this.ToolStripSeparator7 = new global::System.Windows.Forms.ToolStripSeparator();
			this.BedingungToolStripButton = new global::System.Windows.Forms.ToolStripButton();
			this.ToolStripSeparator12 = new global::System.Windows.Forms.ToolStripSeparator();
			this.ToolStripLabel1 = new global::System.Windows.Forms.ToolStripLabel();
			this.ToolStripComboBox1 = new global::System.Windows.Forms.ToolStripComboBox();
			this.ToolStripSeparator6 = new global::System.Windows.Forms.ToolStripSeparator();
			this.ScriptFilenameBox = new global::System.Windows.Forms.ToolStripTextBox();
			this.StatusStrip1 = new global::System.Windows.Forms.StatusStrip();
			this.ToolStripStatusLabel1 = new global::System.Windows.Forms.ToolStripStatusLabel();
			this.ToolStripStatusLabel2 = new global::System.Windows.Forms.ToolStripStatusLabel();
			this.MenuStrip1 = new global::System.Windows.Forms.MenuStrip();
			this.ScriptToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
			this.NeuErstellenToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
			this.ÖffnenToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
			this.SpeichernToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
			this.SpeichernUnterToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
			this.DruckenToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
			this.ToolStripSeparator1 = new global::System.Windows.Forms.ToolStripSeparator();
			this.ImportierenToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
			this.LöschenToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
			this.ToolStripSeparator2 = new global::System.Windows.Forms.ToolStripSeparator();
			this.BeendenToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
			this.BearbeitenToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
			this.RückgängigToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
			this.FrmScriptEditorMainredoToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
			this.ToolStripSeparator8 = new global::System.Windows.Forms.ToolStripSeparator();
			this.AusschneidenToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
			this.KopierenToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
			this.EinfügenToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
			this.AllesMarkierenToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
			this.ToolStripSeparator9 = new global::System.Windows.Forms.ToolStripSeparator();
			this.ToolStripMenuItem5 = new global::System.Windows.Forms.ToolStripMenuItem();
			this.ToolStripMenuItem6 = new global::System.Windows.Forms.ToolStripMenuItem();
			this.SuchenToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
			this.ToolStripMenuItem3 = new global::System.Windows.Forms.ToolStripMenuItem();
			this.ErsetzenToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
			this.GeheZuZeileToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
			this.ToolStripSeparator5 = new global::System.Windows.Forms.ToolStripSeparator();
			this.chk_GlobalNamen_verwenden = new global::System.Windows.Forms.ToolStripMenuItem();
			this.chk_Intellisense_verwenden_SCRIPT = new global::System.Windows.Forms.ToolStripMenuItem();
			this.chk_AutoCompleter_verwenden_script = new global::System.Windows.Forms.ToolStripMenuItem();
			this.chk_AutoFormat_verwenden_script = new global::System.Windows.Forms.ToolStripMenuItem();
			this.ToolStripSeparator11 = new global::System.Windows.Forms.ToolStripSeparator();
			this.SyntaxCheckToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
			this.EinstellungenToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
			this.ScriptReportToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
			this.FrmScriptEditorMainScriptDifferenceToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
			this.FrmScriptEditorMainEditSyntaxCheckToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
			this.AnsichtToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
			this.SymbolleisteToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
			this.StatusleisteToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
			this.ZeilennummernToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
			this.ZoomToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
			this.ZoomToolStripMenuItem1 = new global::System.Windows.Forms.ToolStripMenuItem();
			this.ZoomResetToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
			this.FrmScriptEditorCloseallTabsToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
			this.ToolStripMenuItem2 = new global::System.Windows.Forms.ToolStripMenuItem();
			this.LannetecHilfeAufrufenToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
			this.FrmScriptEditorMainhelpCommandsToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
			this.FrmScriptEditorMainHelpGetVDFToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
			this.FrmScriptEditorMainHelpChooseVDFToolStripMenuItem = new global::System.Windows.Forms.ToolStripMenuItem();
			this.PrintDialog1 = new global::System.Windows.Forms.PrintDialog();
			this.OpenFileDialog1 = new global::System.Windows.Forms.OpenFileDialog();
			this.SaveFileDialog1 = new global::System.Windows.Forms.SaveFileDialog();
			this.dockPanel = new LanneTecDockPanel();
			this.Timer1 = new global::System.Windows.Forms.Timer(this.components);
			this.ToolStrip1.SuspendLayout();
			this.StatusStrip1.SuspendLayout();
			this.MenuStrip1.SuspendLayout();
			this.SuspendLayout();
			//
			//ToolStrip1
			//
			this.ToolStrip1.BackgroundImage = global::ValvoTra.My.Resources.Resources.Symbolleiste_Verlauf;
			this.ToolStrip1.GripStyle = global::System.Windows.Forms.ToolStripGripStyle.Hidden;
			this.ToolStrip1.ImageScalingSize = new global::System.Drawing.Size(32, 32);
			this.ToolStrip1.ImeMode = global::System.Windows.Forms.ImeMode.Disable;
			this.ToolStrip1.Items.AddRange(new global::System.Windows.Forms.ToolStripItem[] {
				this.NeuToolStripButton,
				this.ÖffnenToolStripButton,
				this.SpeichernToolStripButton,
				this.DruckenToolStripButton,
				this.toolStripSeparator,
				this.AusschneidenToolStripButton,
				this.KopierenToolStripButton,
				this.EinfügenToolStripButton,
				this.CommentToolstripButton,
				this.UnCommentToolStripButton,
				this.BlockFormatToolStripButton,
				this.toolStripSeparator3,
				this.HilfeToolStripButton,
				this.CompileToolStripButton,
				this.ToolStripSeparator7,
				this.BedingungToolStripButton,
				this.ToolStripSeparator12,
				this.ToolStripLabel1,
				this.ToolStripComboBox1,
				this.ToolStripSeparator6,
				this.ScriptFilenameBox
			});
			this.ToolStrip1.Location = new global::System.Drawing.Point(0, 24);
			this.ToolStrip1.Name = "ToolStrip1";
			this.ToolStrip1.Size = new global::System.Drawing.Size(1300, 39);
			this.ToolStrip1.TabIndex = 5;
			this.ToolStrip1.Text = "ToolStrip1";
			//
			//NeuToolStripButton
			//
			this.NeuToolStripButton.Image = (global::System.Drawing.Image)resources.GetObject("NeuToolStripButton.Image");
			this.NeuToolStripButton.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.NeuToolStripButton.ImageTransparentColor = global::System.Drawing.Color.Magenta;
			this.NeuToolStripButton.Name = "NeuToolStripButton";
			this.NeuToolStripButton.Size = new global::System.Drawing.Size(36, 36);
			this.NeuToolStripButton.Text = "*frmScriptEditor_Main_Script_New";
			this.NeuToolStripButton.ToolTipText = "*frmScriptEditor_Main_Script_New";
			//
			//ÖffnenToolStripButton
			//
			this.ÖffnenToolStripButton.Image = (global::System.Drawing.Image)resources.GetObject("ÖffnenToolStripButton.Image");
			this.ÖffnenToolStripButton.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.ÖffnenToolStripButton.ImageTransparentColor = global::System.Drawing.Color.Magenta;
			this.ÖffnenToolStripButton.Name = "ÖffnenToolStripButton";
			this.ÖffnenToolStripButton.Size = new global::System.Drawing.Size(36, 36);
			this.ÖffnenToolStripButton.Text = "Ö&ffnen";
			this.ÖffnenToolStripButton.ToolTipText = "*frmScriptEditor_Main_Script_Open";
			//
			//SpeichernToolStripButton
			//
			this.SpeichernToolStripButton.Image = (global::System.Drawing.Image)resources.GetObject("SpeichernToolStripButton.Image");
			this.SpeichernToolStripButton.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.SpeichernToolStripButton.ImageTransparentColor = global::System.Drawing.Color.Magenta;
			this.SpeichernToolStripButton.Name = "SpeichernToolStripButton";
			this.SpeichernToolStripButton.Size = new global::System.Drawing.Size(36, 36);
			this.SpeichernToolStripButton.Text = "&Speichern";
			this.SpeichernToolStripButton.ToolTipText = "*frmScriptEditor_Main_Script_Save";
			//
			//DruckenToolStripButton
			//
			this.DruckenToolStripButton.Image = (global::System.Drawing.Image)resources.GetObject("DruckenToolStripButton.Image");
			this.DruckenToolStripButton.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.DruckenToolStripButton.ImageTransparentColor = global::System.Drawing.Color.Magenta;
			this.DruckenToolStripButton.Name = "DruckenToolStripButton";
			this.DruckenToolStripButton.Size = new global::System.Drawing.Size(36, 36);
			this.DruckenToolStripButton.Text = "&Drucken";
			this.DruckenToolStripButton.ToolTipText = "*frmScriptEditor_Main_Script_Print";
			//
			//toolStripSeparator
			//
			this.toolStripSeparator.Name = "toolStripSeparator";
			this.toolStripSeparator.Size = new global::System.Drawing.Size(6, 39);
			//
			//AusschneidenToolStripButton
			//
			this.AusschneidenToolStripButton.Image = (global::System.Drawing.Image)resources.GetObject("AusschneidenToolStripButton.Image");
			this.AusschneidenToolStripButton.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.AusschneidenToolStripButton.ImageTransparentColor = global::System.Drawing.Color.Magenta;
			this.AusschneidenToolStripButton.Name = "AusschneidenToolStripButton";
			this.AusschneidenToolStripButton.Size = new global::System.Drawing.Size(36, 36);
			this.AusschneidenToolStripButton.Text = "&Ausschneiden";
			this.AusschneidenToolStripButton.ToolTipText = "*frmScriptEditor_Main_Edit_Cut";
			//
			//KopierenToolStripButton
			//
			this.KopierenToolStripButton.Image = (global::System.Drawing.Image)resources.GetObject("KopierenToolStripButton.Image");
			this.KopierenToolStripButton.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.KopierenToolStripButton.ImageTransparentColor = global::System.Drawing.Color.Magenta;
			this.KopierenToolStripButton.Name = "KopierenToolStripButton";
			this.KopierenToolStripButton.Size = new global::System.Drawing.Size(36, 36);
			this.KopierenToolStripButton.Text = "&Kopieren";
			this.KopierenToolStripButton.ToolTipText = "*frmScriptEditor_Main_Edit_Copy";
			//
			//EinfügenToolStripButton
			//
			this.EinfügenToolStripButton.Image = (global::System.Drawing.Image)resources.GetObject("EinfügenToolStripButton.Image");
			this.EinfügenToolStripButton.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.EinfügenToolStripButton.ImageTransparentColor = global::System.Drawing.Color.Magenta;
			this.EinfügenToolStripButton.Name = "EinfügenToolStripButton";
			this.EinfügenToolStripButton.Size = new global::System.Drawing.Size(36, 36);
			this.EinfügenToolStripButton.Text = "&Einfügen";
			this.EinfügenToolStripButton.ToolTipText = "*frmScriptEditor_Main_Edit_Paste";
			//
			//CommentToolstripButton
			//
			this.CommentToolstripButton.Image = (global::System.Drawing.Image)resources.GetObject("CommentToolstripButton.Image");
			this.CommentToolstripButton.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.CommentToolstripButton.ImageTransparentColor = global::System.Drawing.Color.Magenta;
			this.CommentToolstripButton.Name = "CommentToolstripButton";
			this.CommentToolstripButton.Size = new global::System.Drawing.Size(36, 36);
			this.CommentToolstripButton.Text = "ToolStripButton1";
			this.CommentToolstripButton.TextImageRelation = global::System.Windows.Forms.TextImageRelation.TextBeforeImage;
			this.CommentToolstripButton.ToolTipText = "*frmScriptEditor_Main_Edit_CommentBlock";
			//
			//UnCommentToolStripButton
			//
			this.UnCommentToolStripButton.Image = (global::System.Drawing.Image)resources.GetObject("UnCommentToolStripButton.Image");
			this.UnCommentToolStripButton.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.UnCommentToolStripButton.ImageTransparentColor = global::System.Drawing.Color.Magenta;
			this.UnCommentToolStripButton.Name = "UnCommentToolStripButton";
			this.UnCommentToolStripButton.Size = new global::System.Drawing.Size(36, 36);
			this.UnCommentToolStripButton.Text = "StripButton2";
			this.UnCommentToolStripButton.ToolTipText = "*frmScriptEditor_Main_Edit_UnCommentBlock";
			//
			//BlockFormatToolStripButton
			//
			this.BlockFormatToolStripButton.Image = (global::System.Drawing.Image)resources.GetObject("BlockFormatToolStripButton.Image");
			this.BlockFormatToolStripButton.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.BlockFormatToolStripButton.ImageTransparentColor = global::System.Drawing.Color.Magenta;
			this.BlockFormatToolStripButton.Name = "BlockFormatToolStripButton";
			this.BlockFormatToolStripButton.Size = new global::System.Drawing.Size(36, 36);
			this.BlockFormatToolStripButton.ToolTipText = "*chk_AutoFormat_verwenden_script";
			//
			//toolStripSeparator3
			//
			this.toolStripSeparator3.Name = "toolStripSeparator3";
			this.toolStripSeparator3.Size = new global::System.Drawing.Size(6, 39);
			//
			//HilfeToolStripButton
			//
			this.HilfeToolStripButton.Image = (global::System.Drawing.Image)resources.GetObject("HilfeToolStripButton.Image");
			this.HilfeToolStripButton.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.HilfeToolStripButton.ImageTransparentColor = global::System.Drawing.Color.Magenta;
			this.HilfeToolStripButton.Name = "HilfeToolStripButton";
			this.HilfeToolStripButton.Size = new global::System.Drawing.Size(36, 36);
			this.HilfeToolStripButton.Text = "Hi&lfe";
			this.HilfeToolStripButton.ToolTipText = "*frmScriptEditor_Main_Help";
			//
			//CompileToolStripButton
			//
			this.CompileToolStripButton.Image = (global::System.Drawing.Image)resources.GetObject("CompileToolStripButton.Image");
			this.CompileToolStripButton.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.CompileToolStripButton.ImageTransparentColor = global::System.Drawing.Color.Magenta;
			this.CompileToolStripButton.Name = "CompileToolStripButton";
			this.CompileToolStripButton.Size = new global::System.Drawing.Size(36, 36);
			this.CompileToolStripButton.Text = "ToolStripButton6";
			this.CompileToolStripButton.ToolTipText = "*frmScriptEditor_Main_Edit_SyntaxCheck";
			//
			//ToolStripSeparator7
			//
			this.ToolStripSeparator7.Name = "ToolStripSeparator7";
			this.ToolStripSeparator7.Size = new global::System.Drawing.Size(6, 39);
			//
			//BedingungToolStripButton
			//
			this.BedingungToolStripButton.AutoSize = false;
			this.BedingungToolStripButton.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Text;
			this.BedingungToolStripButton.Image = (global::System.Drawing.Image)resources.GetObject("BedingungToolStripButton.Image");
			this.BedingungToolStripButton.ImageTransparentColor = global::System.Drawing.Color.Magenta;
			this.BedingungToolStripButton.Name = "BedingungToolStripButton";
			this.BedingungToolStripButton.Padding = new global::System.Windows.Forms.Padding(0, 2, 0, 0);
			this.BedingungToolStripButton.Size = new global::System.Drawing.Size(180, 30);
			this.BedingungToolStripButton.Text = "- ";
			this.BedingungToolStripButton.TextAlign = global::System.Drawing.ContentAlignment.MiddleLeft;
			//
			//ToolStripSeparator12
			//
			this.ToolStripSeparator12.Name = "ToolStripSeparator12";
			this.ToolStripSeparator12.Size = new global::System.Drawing.Size(6, 39);
			//
			//ToolStripLabel1
			//
			this.ToolStripLabel1.Name = "ToolStripLabel1";
			this.ToolStripLabel1.Size = new global::System.Drawing.Size(169, 36);
			this.ToolStripLabel1.Text = "*frmScriptEditor_Main_lblTime";
			this.ToolStripLabel1.TextAlign = global::System.Drawing.ContentAlignment.MiddleLeft;
			//
			//ToolStripComboBox1
			//
			this.ToolStripComboBox1.AutoSize = false;
			this.ToolStripComboBox1.BackColor = global::System.Drawing.SystemColors.Info;
			this.ToolStripComboBox1.Font = new global::System.Drawing.Font("Microsoft Sans Serif", 9f, FontStyle.Bold | FontStyle.Italic, GraphicsUnit.Point, 0);
			this.ToolStripComboBox1.ForeColor = global::System.Drawing.Color.Black;
			this.ToolStripComboBox1.Name = "ToolStripComboBox1";
			this.ToolStripComboBox1.Size = new global::System.Drawing.Size(50, 23);
			//
			//ToolStripSeparator6
			//
			this.ToolStripSeparator6.Name = "ToolStripSeparator6";
			this.ToolStripSeparator6.Size = new global::System.Drawing.Size(6, 39);
			//
			//ScriptFilenameBox
			//
			this.ScriptFilenameBox.BackColor = global::System.Drawing.SystemColors.Info;
			this.ScriptFilenameBox.Name = "ScriptFilenameBox";
			this.ScriptFilenameBox.Size = new global::System.Drawing.Size(240, 39);
			//
			//StatusStrip1
			//
			this.StatusStrip1.Items.AddRange(new global::System.Windows.Forms.ToolStripItem[] {
				this.ToolStripStatusLabel1,
				this.ToolStripStatusLabel2
			});
			this.StatusStrip1.Location = new global::System.Drawing.Point(0, 593);
			this.StatusStrip1.Name = "StatusStrip1";
			this.StatusStrip1.ShowItemToolTips = true;
			this.StatusStrip1.Size = new global::System.Drawing.Size(1300, 24);
			this.StatusStrip1.TabIndex = 6;
			this.StatusStrip1.Text = "StatusStrip1";
			//
			//ToolStripStatusLabel1
			//
			this.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1";
			this.ToolStripStatusLabel1.Size = new global::System.Drawing.Size(12, 19);
			this.ToolStripStatusLabel1.Text = "-";
			//
			//ToolStripStatusLabel2
			//
			this.ToolStripStatusLabel2.AutoToolTip = true;
			this.ToolStripStatusLabel2.BorderSides = global::System.Windows.Forms.ToolStripStatusLabelBorderSides.Left;
			this.ToolStripStatusLabel2.BorderStyle = global::System.Windows.Forms.Border3DStyle.Bump;
			this.ToolStripStatusLabel2.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Text;
			this.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2";
			this.ToolStripStatusLabel2.Overflow = global::System.Windows.Forms.ToolStripItemOverflow.Never;
			this.ToolStripStatusLabel2.Size = new global::System.Drawing.Size(16, 19);
			this.ToolStripStatusLabel2.Text = "-";
			this.ToolStripStatusLabel2.TextAlign = global::System.Drawing.ContentAlignment.MiddleLeft;
			//
			//MenuStrip1
			//
			this.MenuStrip1.BackColor = global::System.Drawing.Color.FromArgb(222, 222, 222);
			this.MenuStrip1.Items.AddRange(new global::System.Windows.Forms.ToolStripItem[] {
				this.ScriptToolStripMenuItem,
				this.BearbeitenToolStripMenuItem,
				this.AnsichtToolStripMenuItem,
				this.ToolStripMenuItem2
			});
			this.MenuStrip1.Location = new global::System.Drawing.Point(0, 0);
			this.MenuStrip1.Name = "MenuStrip1";
			this.MenuStrip1.Size = new global::System.Drawing.Size(1300, 24);
			this.MenuStrip1.TabIndex = 7;
			this.MenuStrip1.Text = "MenuStrip1";
			//
			//ScriptToolStripMenuItem
			//
			this.ScriptToolStripMenuItem.DropDownItems.AddRange(new global::System.Windows.Forms.ToolStripItem[] {
				this.NeuErstellenToolStripMenuItem,
				this.ÖffnenToolStripMenuItem,
				this.SpeichernToolStripMenuItem,
				this.SpeichernUnterToolStripMenuItem,
				this.DruckenToolStripMenuItem,
				this.ToolStripSeparator1,
				this.ImportierenToolStripMenuItem,
				this.LöschenToolStripMenuItem,
				this.ToolStripSeparator2,
				this.BeendenToolStripMenuItem
			});
			this.ScriptToolStripMenuItem.Name = "ScriptToolStripMenuItem";
			this.ScriptToolStripMenuItem.Size = new global::System.Drawing.Size(171, 20);
			this.ScriptToolStripMenuItem.Text = "*frmScriptEditor_Main_Script";
			//
			//NeuErstellenToolStripMenuItem
			//
			this.NeuErstellenToolStripMenuItem.Image = (global::System.Drawing.Image)resources.GetObject("NeuErstellenToolStripMenuItem.Image");
			this.NeuErstellenToolStripMenuItem.Name = "NeuErstellenToolStripMenuItem";
			this.NeuErstellenToolStripMenuItem.ShortcutKeys = Keys.N | Keys.Control;
			this.NeuErstellenToolStripMenuItem.Size = new global::System.Drawing.Size(311, 22);
			this.NeuErstellenToolStripMenuItem.Text = "*frmScriptEditor_Main_Script_New";
			//
			//ÖffnenToolStripMenuItem
			//
			this.ÖffnenToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16x16_Projekt_Öffnen;
			this.ÖffnenToolStripMenuItem.Name = "ÖffnenToolStripMenuItem";
			this.ÖffnenToolStripMenuItem.ShortcutKeys = Keys.L | Keys.Control;
			this.ÖffnenToolStripMenuItem.Size = new global::System.Drawing.Size(311, 22);
			this.ÖffnenToolStripMenuItem.Text = "*frmScriptEditor_Main_Script_Open";
			//
			//SpeichernToolStripMenuItem
			//
			this.SpeichernToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16x16_Projekt_Speichern;
			this.SpeichernToolStripMenuItem.Name = "SpeichernToolStripMenuItem";
			this.SpeichernToolStripMenuItem.ShortcutKeys = Keys.S | Keys.Control;
			this.SpeichernToolStripMenuItem.Size = new global::System.Drawing.Size(311, 22);
			this.SpeichernToolStripMenuItem.Text = "*frmScriptEditor_Main_Script_Save";
			//
			//SpeichernUnterToolStripMenuItem
			//
			this.SpeichernUnterToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources._16x16_Projekt_Speichern_Unter;
			this.SpeichernUnterToolStripMenuItem.Name = "SpeichernUnterToolStripMenuItem";
			this.SpeichernUnterToolStripMenuItem.ShortcutKeys = Keys.Y | Keys.Control;
			this.SpeichernUnterToolStripMenuItem.Size = new global::System.Drawing.Size(311, 22);
			this.SpeichernUnterToolStripMenuItem.Text = "*frmScriptEditor_Main_Script_SaveAs";
			//
			//DruckenToolStripMenuItem
			//
			this.DruckenToolStripMenuItem.Image = (global::System.Drawing.Image)resources.GetObject("DruckenToolStripMenuItem.Image");
			this.DruckenToolStripMenuItem.Name = "DruckenToolStripMenuItem";
			this.DruckenToolStripMenuItem.ShortcutKeys = Keys.P | Keys.Control;
			this.DruckenToolStripMenuItem.Size = new global::System.Drawing.Size(311, 22);
			this.DruckenToolStripMenuItem.Text = "*frmScriptEditor_Main_Script_Print";
			//
			//ToolStripSeparator1
			//
			this.ToolStripSeparator1.Name = "ToolStripSeparator1";
			this.ToolStripSeparator1.Size = new global::System.Drawing.Size(308, 6);
			//
			//ImportierenToolStripMenuItem
			//
			this.ImportierenToolStripMenuItem.Image = (global::System.Drawing.Image)resources.GetObject("ImportierenToolStripMenuItem.Image");
			this.ImportierenToolStripMenuItem.Name = "ImportierenToolStripMenuItem";
			this.ImportierenToolStripMenuItem.ShortcutKeys = Keys.I | Keys.Control;
			this.ImportierenToolStripMenuItem.Size = new global::System.Drawing.Size(311, 22);
			this.ImportierenToolStripMenuItem.Text = "*frmScriptEditor_Main_Script_Import";
			//
			//LöschenToolStripMenuItem
			//
			this.LöschenToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources.Delete;
			this.LöschenToolStripMenuItem.Name = "LöschenToolStripMenuItem";
			this.LöschenToolStripMenuItem.ShortcutKeys = Keys.K | Keys.Control;
			this.LöschenToolStripMenuItem.Size = new global::System.Drawing.Size(311, 22);
			this.LöschenToolStripMenuItem.Text = "*frmScriptEditor_Main_Script_Delete";
			//
			//ToolStripSeparator2
			//
			this.ToolStripSeparator2.Name = "ToolStripSeparator2";
			this.ToolStripSeparator2.Size = new global::System.Drawing.Size(308, 6);
			//
			//BeendenToolStripMenuItem
			//
			this.BeendenToolStripMenuItem.Image = (global::System.Drawing.Image)resources.GetObject("BeendenToolStripMenuItem.Image");
			this.BeendenToolStripMenuItem.Name = "BeendenToolStripMenuItem";
			this.BeendenToolStripMenuItem.ShortcutKeys = Keys.Q | Keys.Control;
			this.BeendenToolStripMenuItem.Size = new global::System.Drawing.Size(311, 22);
			this.BeendenToolStripMenuItem.Text = "*frmScriptEditor_Main_Script_Exit";
			//
			//BearbeitenToolStripMenuItem
			//
			this.BearbeitenToolStripMenuItem.DropDownItems.AddRange(new global::System.Windows.Forms.ToolStripItem[] {
				this.RückgängigToolStripMenuItem,
				this.FrmScriptEditorMainredoToolStripMenuItem,
				this.ToolStripSeparator8,
				this.AusschneidenToolStripMenuItem,
				this.KopierenToolStripMenuItem,
				this.EinfügenToolStripMenuItem,
				this.AllesMarkierenToolStripMenuItem,
				this.ToolStripSeparator9,
				this.ToolStripMenuItem5,
				this.ToolStripMenuItem6,
				this.SuchenToolStripMenuItem,
				this.ToolStripMenuItem3,
				this.ErsetzenToolStripMenuItem,
				this.GeheZuZeileToolStripMenuItem,
				this.ToolStripSeparator5,
				this.chk_GlobalNamen_verwenden,
				this.chk_Intellisense_verwenden_SCRIPT,
				this.chk_AutoCompleter_verwenden_script,
				this.chk_AutoFormat_verwenden_script,
				this.ToolStripSeparator11,
				this.SyntaxCheckToolStripMenuItem,
				this.EinstellungenToolStripMenuItem,
				this.ScriptReportToolStripMenuItem,
				this.FrmScriptEditorMainScriptDifferenceToolStripMenuItem,
				this.FrmScriptEditorMainEditSyntaxCheckToolStripMenuItem
			});
			this.BearbeitenToolStripMenuItem.Name = "BearbeitenToolStripMenuItem";
			this.BearbeitenToolStripMenuItem.Size = new global::System.Drawing.Size(161, 20);
			this.BearbeitenToolStripMenuItem.Text = "*frmScriptEditor_Main_Edit";
			//
			//RückgängigToolStripMenuItem
			//
			this.RückgängigToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources.Undo_32_32;
			this.RückgängigToolStripMenuItem.Name = "RückgängigToolStripMenuItem";
			this.RückgängigToolStripMenuItem.ShortcutKeys = Keys.Z | Keys.Control;
			this.RückgängigToolStripMenuItem.Size = new global::System.Drawing.Size(390, 22);
			this.RückgängigToolStripMenuItem.Text = "*frmScriptEditor_Main_Edit_Undo";
			this.RückgängigToolStripMenuItem.Visible = false;
			//
			//FrmScriptEditorMainredoToolStripMenuItem
			//
			this.FrmScriptEditorMainredoToolStripMenuItem.Name = "FrmScriptEditorMainredoToolStripMenuItem";
			this.FrmScriptEditorMainredoToolStripMenuItem.ShortcutKeys = Keys.R | Keys.Shift | Keys.Alt;
			this.FrmScriptEditorMainredoToolStripMenuItem.Size = new global::System.Drawing.Size(390, 22);
			this.FrmScriptEditorMainredoToolStripMenuItem.Text = "*frmScriptEditor_Main_Edit_Redo";
			this.FrmScriptEditorMainredoToolStripMenuItem.Visible = false;
			//
			//ToolStripSeparator8
			//
			this.ToolStripSeparator8.Name = "ToolStripSeparator8";
			this.ToolStripSeparator8.Size = new global::System.Drawing.Size(387, 6);
			//
			//AusschneidenToolStripMenuItem
			//
			this.AusschneidenToolStripMenuItem.Image = (global::System.Drawing.Image)resources.GetObject("AusschneidenToolStripMenuItem.Image");
			this.AusschneidenToolStripMenuItem.Name = "AusschneidenToolStripMenuItem";
			this.AusschneidenToolStripMenuItem.ShortcutKeys = Keys.X | Keys.Control;
			this.AusschneidenToolStripMenuItem.Size = new global::System.Drawing.Size(390, 22);
			this.AusschneidenToolStripMenuItem.Text = "*frmScriptEditor_Main_Edit_Cut";
			//
			//KopierenToolStripMenuItem
			//
			this.KopierenToolStripMenuItem.Image = (global::System.Drawing.Image)resources.GetObject("KopierenToolStripMenuItem.Image");
			this.KopierenToolStripMenuItem.Name = "KopierenToolStripMenuItem";
			this.KopierenToolStripMenuItem.ShortcutKeys = Keys.C | Keys.Control;
			this.KopierenToolStripMenuItem.Size = new global::System.Drawing.Size(390, 22);
			this.KopierenToolStripMenuItem.Text = "*frmScriptEditor_Main_Edit_Copy";
			//
			//EinfügenToolStripMenuItem
			//
			this.EinfügenToolStripMenuItem.Image = (global::System.Drawing.Image)resources.GetObject("EinfügenToolStripMenuItem.Image");
			this.EinfügenToolStripMenuItem.Name = "EinfügenToolStripMenuItem";
			this.EinfügenToolStripMenuItem.ShortcutKeys = Keys.V | Keys.Control;
			this.EinfügenToolStripMenuItem.Size = new global::System.Drawing.Size(390, 22);
			this.EinfügenToolStripMenuItem.Text = "*frmScriptEditor_Main_Edit_Paste";
			//
			//AllesMarkierenToolStripMenuItem
			//
			this.AllesMarkierenToolStripMenuItem.Name = "AllesMarkierenToolStripMenuItem";
			this.AllesMarkierenToolStripMenuItem.ShortcutKeys = Keys.A | Keys.Control;
			this.AllesMarkierenToolStripMenuItem.Size = new global::System.Drawing.Size(390, 22);
			this.AllesMarkierenToolStripMenuItem.Text = "*frmScriptEditor_Main_Edit_All";
			//
			//ToolStripSeparator9
			//
			this.ToolStripSeparator9.Name = "ToolStripSeparator9";
			this.ToolStripSeparator9.Size = new global::System.Drawing.Size(387, 6);
			//
			//ToolStripMenuItem5
			//
			this.ToolStripMenuItem5.Name = "ToolStripMenuItem5";
			this.ToolStripMenuItem5.ShortcutKeys = Keys.B | Keys.Control;
			this.ToolStripMenuItem5.Size = new global::System.Drawing.Size(390, 22);
			this.ToolStripMenuItem5.Text = "*frmScriptEditor_Main_Edit_CommentBlock";
			//
			//ToolStripMenuItem6
			//
			this.ToolStripMenuItem6.Name = "ToolStripMenuItem6";
			this.ToolStripMenuItem6.ShortcutKeys = Keys.B | Keys.Alt;
			this.ToolStripMenuItem6.Size = new global::System.Drawing.Size(390, 22);
			this.ToolStripMenuItem6.Text = "*frmScriptEditor_Main_Edit_UnCommentBlock";
			//
			//SuchenToolStripMenuItem
			//
			this.SuchenToolStripMenuItem.Image = (global::System.Drawing.Image)resources.GetObject("SuchenToolStripMenuItem.Image");
			this.SuchenToolStripMenuItem.Name = "SuchenToolStripMenuItem";
			this.SuchenToolStripMenuItem.ShortcutKeys = Keys.F | Keys.Control;
			this.SuchenToolStripMenuItem.Size = new global::System.Drawing.Size(390, 22);
			this.SuchenToolStripMenuItem.Text = "*frmScriptEditor_Main_Edit_Search";
			//
			//ToolStripMenuItem3
			//
			this.ToolStripMenuItem3.Name = "ToolStripMenuItem3";
			this.ToolStripMenuItem3.ShortcutKeys = Keys.F3;
			this.ToolStripMenuItem3.Size = new global::System.Drawing.Size(390, 22);
			this.ToolStripMenuItem3.Text = "*frmScriptEditor_Main_Edit_ContinueSearch";
			this.ToolStripMenuItem3.Visible = false;
			//
			//ErsetzenToolStripMenuItem
			//
			this.ErsetzenToolStripMenuItem.Name = "ErsetzenToolStripMenuItem";
			this.ErsetzenToolStripMenuItem.ShortcutKeys = Keys.H | Keys.Control;
			this.ErsetzenToolStripMenuItem.Size = new global::System.Drawing.Size(390, 22);
			this.ErsetzenToolStripMenuItem.Text = "*frmScriptEditor_Main_Edit_Replace";
			//
			//GeheZuZeileToolStripMenuItem
			//
			this.GeheZuZeileToolStripMenuItem.Name = "GeheZuZeileToolStripMenuItem";
			this.GeheZuZeileToolStripMenuItem.ShortcutKeys = Keys.G | Keys.Control;
			this.GeheZuZeileToolStripMenuItem.Size = new global::System.Drawing.Size(390, 22);
			this.GeheZuZeileToolStripMenuItem.Text = "*frmScriptEditor_Main_Edit_GoTo";
			//
			//ToolStripSeparator5
			//
			this.ToolStripSeparator5.Name = "ToolStripSeparator5";
			this.ToolStripSeparator5.Size = new global::System.Drawing.Size(387, 6);
			//
			//chk_GlobalNamen_verwenden
			//
			this.chk_GlobalNamen_verwenden.Name = "chk_GlobalNamen_verwenden";
			this.chk_GlobalNamen_verwenden.Size = new global::System.Drawing.Size(390, 22);
			this.chk_GlobalNamen_verwenden.Text = "*chk_GlobalNamen_verwenden";
			//
			//chk_Intellisense_verwenden_SCRIPT
			//
			this.chk_Intellisense_verwenden_SCRIPT.Name = "chk_Intellisense_verwenden_SCRIPT";
			this.chk_Intellisense_verwenden_SCRIPT.Size = new global::System.Drawing.Size(390, 22);
			this.chk_Intellisense_verwenden_SCRIPT.Text = "*chk_Intellisense_verwenden_SCRIPT";
			//
			//chk_AutoCompleter_verwenden_script
			//
			this.chk_AutoCompleter_verwenden_script.Name = "chk_AutoCompleter_verwenden_script";
			this.chk_AutoCompleter_verwenden_script.Size = new global::System.Drawing.Size(390, 22);
			this.chk_AutoCompleter_verwenden_script.Text = "*chk_AutoCompleter_verwenden_script";
			//
			//chk_AutoFormat_verwenden_script
			//
			this.chk_AutoFormat_verwenden_script.Name = "chk_AutoFormat_verwenden_script";
			this.chk_AutoFormat_verwenden_script.Size = new global::System.Drawing.Size(390, 22);
			this.chk_AutoFormat_verwenden_script.Text = "*chk_AutoFormat_verwenden_script";
			//
			//ToolStripSeparator11
			//
			this.ToolStripSeparator11.Name = "ToolStripSeparator11";
			this.ToolStripSeparator11.Size = new global::System.Drawing.Size(387, 6);
			//
			//SyntaxCheckToolStripMenuItem
			//
			this.SyntaxCheckToolStripMenuItem.Image = (global::System.Drawing.Image)resources.GetObject("SyntaxCheckToolStripMenuItem.Image");
			this.SyntaxCheckToolStripMenuItem.Name = "SyntaxCheckToolStripMenuItem";
			this.SyntaxCheckToolStripMenuItem.ShortcutKeys = Keys.F5;
			this.SyntaxCheckToolStripMenuItem.Size = new global::System.Drawing.Size(390, 22);
			this.SyntaxCheckToolStripMenuItem.Text = "*frmScriptEditor_Main_Edit_SyntaxCheck";
			//
			//EinstellungenToolStripMenuItem
			//
			this.EinstellungenToolStripMenuItem.Name = "EinstellungenToolStripMenuItem";
			this.EinstellungenToolStripMenuItem.ShortcutKeys = Keys.O | Keys.Control;
			this.EinstellungenToolStripMenuItem.Size = new global::System.Drawing.Size(390, 22);
			this.EinstellungenToolStripMenuItem.Text = "*frmScriptEditor_Main_Edit_Options";
			this.EinstellungenToolStripMenuItem.Visible = false;
			//
			//ScriptReportToolStripMenuItem
			//
			this.ScriptReportToolStripMenuItem.Name = "ScriptReportToolStripMenuItem";
			this.ScriptReportToolStripMenuItem.ShortcutKeys = Keys.R | Keys.Control | Keys.Alt;
			this.ScriptReportToolStripMenuItem.Size = new global::System.Drawing.Size(390, 22);
			this.ScriptReportToolStripMenuItem.Text = "*frmScriptEditor_Main_Edit_ScriptReport";
			//
			//FrmScriptEditorMainScriptDifferenceToolStripMenuItem
			//
			this.FrmScriptEditorMainScriptDifferenceToolStripMenuItem.Name = "FrmScriptEditorMainScriptDifferenceToolStripMenuItem";
			this.FrmScriptEditorMainScriptDifferenceToolStripMenuItem.Size = new global::System.Drawing.Size(390, 22);
			this.FrmScriptEditorMainScriptDifferenceToolStripMenuItem.Text = "*frmScriptEditor_Main_ScriptDifference";
			//
			//FrmScriptEditorMainEditSyntaxCheckToolStripMenuItem
			//
			this.FrmScriptEditorMainEditSyntaxCheckToolStripMenuItem.Name = "FrmScriptEditorMainEditSyntaxCheckToolStripMenuItem";
			this.FrmScriptEditorMainEditSyntaxCheckToolStripMenuItem.ShortcutKeys = Keys.F5 | Keys.Shift;
			this.FrmScriptEditorMainEditSyntaxCheckToolStripMenuItem.Size = new global::System.Drawing.Size(390, 22);
			this.FrmScriptEditorMainEditSyntaxCheckToolStripMenuItem.Text = "*frmScriptEditor_Main_Edit_SyntaxCheck";
			this.FrmScriptEditorMainEditSyntaxCheckToolStripMenuItem.Visible = false;
			//
			//AnsichtToolStripMenuItem
			//
			this.AnsichtToolStripMenuItem.DropDownItems.AddRange(new global::System.Windows.Forms.ToolStripItem[] {
				this.SymbolleisteToolStripMenuItem,
				this.StatusleisteToolStripMenuItem,
				this.ZeilennummernToolStripMenuItem,
				this.ZoomToolStripMenuItem,
				this.ZoomToolStripMenuItem1,
				this.ZoomResetToolStripMenuItem,
				this.FrmScriptEditorCloseallTabsToolStripMenuItem
			});
			this.AnsichtToolStripMenuItem.Name = "AnsichtToolStripMenuItem";
			this.AnsichtToolStripMenuItem.Size = new global::System.Drawing.Size(166, 20);
			this.AnsichtToolStripMenuItem.Text = "*frmScriptEditor_Main_View";
			//
			//SymbolleisteToolStripMenuItem
			//
			this.SymbolleisteToolStripMenuItem.Checked = true;
			this.SymbolleisteToolStripMenuItem.CheckState = global::System.Windows.Forms.CheckState.Checked;
			this.SymbolleisteToolStripMenuItem.Name = "SymbolleisteToolStripMenuItem";
			this.SymbolleisteToolStripMenuItem.Size = new global::System.Drawing.Size(283, 22);
			this.SymbolleisteToolStripMenuItem.Text = "*frmScriptEditor_Main_View_SymbolBar";
			this.SymbolleisteToolStripMenuItem.Visible = false;
			//
			//StatusleisteToolStripMenuItem
			//
			this.StatusleisteToolStripMenuItem.Checked = true;
			this.StatusleisteToolStripMenuItem.CheckState = global::System.Windows.Forms.CheckState.Checked;
			this.StatusleisteToolStripMenuItem.Name = "StatusleisteToolStripMenuItem";
			this.StatusleisteToolStripMenuItem.Size = new global::System.Drawing.Size(283, 22);
			this.StatusleisteToolStripMenuItem.Text = "*frmScriptEditor_Main_View_StatusBar";
			this.StatusleisteToolStripMenuItem.Visible = false;
			//
			//ZeilennummernToolStripMenuItem
			//
			this.ZeilennummernToolStripMenuItem.Checked = true;
			this.ZeilennummernToolStripMenuItem.CheckState = global::System.Windows.Forms.CheckState.Checked;
			this.ZeilennummernToolStripMenuItem.Name = "ZeilennummernToolStripMenuItem";
			this.ZeilennummernToolStripMenuItem.Size = new global::System.Drawing.Size(283, 22);
			this.ZeilennummernToolStripMenuItem.Text = "Zeilennummern";
			this.ZeilennummernToolStripMenuItem.Visible = false;
			//
			//ZoomToolStripMenuItem
			//
			this.ZoomToolStripMenuItem.Name = "ZoomToolStripMenuItem";
			this.ZoomToolStripMenuItem.ShortcutKeys = Keys.F8 | Keys.Control;
			this.ZoomToolStripMenuItem.Size = new global::System.Drawing.Size(283, 22);
			this.ZoomToolStripMenuItem.Text = "Zoom +";
			//
			//ZoomToolStripMenuItem1
			//
			this.ZoomToolStripMenuItem1.Name = "ZoomToolStripMenuItem1";
			this.ZoomToolStripMenuItem1.ShortcutKeys = Keys.F7 | Keys.Control;
			this.ZoomToolStripMenuItem1.Size = new global::System.Drawing.Size(283, 22);
			this.ZoomToolStripMenuItem1.Text = "Zoom -";
			//
			//ZoomResetToolStripMenuItem
			//
			this.ZoomResetToolStripMenuItem.Image = (global::System.Drawing.Image)resources.GetObject("ZoomResetToolStripMenuItem.Image");
			this.ZoomResetToolStripMenuItem.Name = "ZoomResetToolStripMenuItem";
			this.ZoomResetToolStripMenuItem.ShortcutKeys = Keys.F9 | Keys.Control;
			this.ZoomResetToolStripMenuItem.Size = new global::System.Drawing.Size(283, 22);
			this.ZoomResetToolStripMenuItem.Text = "Zoom reset";
			//
			//FrmScriptEditorCloseallTabsToolStripMenuItem
			//
			this.FrmScriptEditorCloseallTabsToolStripMenuItem.Name = "FrmScriptEditorCloseallTabsToolStripMenuItem";
			this.FrmScriptEditorCloseallTabsToolStripMenuItem.Size = new global::System.Drawing.Size(283, 22);
			this.FrmScriptEditorCloseallTabsToolStripMenuItem.Text = "*frmScriptEditor_Close_all_Tabs";
			//
			//ToolStripMenuItem2
			//
			this.ToolStripMenuItem2.DropDownItems.AddRange(new global::System.Windows.Forms.ToolStripItem[] {
				this.LannetecHilfeAufrufenToolStripMenuItem,
				this.FrmScriptEditorMainhelpCommandsToolStripMenuItem,
				this.FrmScriptEditorMainHelpGetVDFToolStripMenuItem,
				this.FrmScriptEditorMainHelpChooseVDFToolStripMenuItem
			});
			this.ToolStripMenuItem2.Name = "ToolStripMenuItem2";
			this.ToolStripMenuItem2.Size = new global::System.Drawing.Size(166, 20);
			this.ToolStripMenuItem2.Text = "*frmScriptEditor_Main_Help";
			//
			//LannetecHilfeAufrufenToolStripMenuItem
			//
			this.LannetecHilfeAufrufenToolStripMenuItem.Image = global::ValvoTra.My.Resources.Resources.Fragezeichen;
			this.LannetecHilfeAufrufenToolStripMenuItem.Name = "LannetecHilfeAufrufenToolStripMenuItem";
			this.LannetecHilfeAufrufenToolStripMenuItem.Size = new global::System.Drawing.Size(292, 22);
			this.LannetecHilfeAufrufenToolStripMenuItem.Text = "*frmScriptEditor_Main_Help_Contents";
			//
			//FrmScriptEditorMainhelpCommandsToolStripMenuItem
			//
			this.FrmScriptEditorMainhelpCommandsToolStripMenuItem.Name = "FrmScriptEditorMainhelpCommandsToolStripMenuItem";
			this.FrmScriptEditorMainhelpCommandsToolStripMenuItem.Size = new global::System.Drawing.Size(292, 22);
			this.FrmScriptEditorMainhelpCommandsToolStripMenuItem.Text = "*frmScriptEditor_Main_help_Engine";
			//
			//FrmScriptEditorMainHelpGetVDFToolStripMenuItem
			//
			this.FrmScriptEditorMainHelpGetVDFToolStripMenuItem.Name = "FrmScriptEditorMainHelpGetVDFToolStripMenuItem";
			this.FrmScriptEditorMainHelpGetVDFToolStripMenuItem.Size = new global::System.Drawing.Size(292, 22);
			this.FrmScriptEditorMainHelpGetVDFToolStripMenuItem.Text = "*frmScriptEditor_Main_Help_Get_VDF";
			this.FrmScriptEditorMainHelpGetVDFToolStripMenuItem.Visible = false;
			//
			//FrmScriptEditorMainHelpChooseVDFToolStripMenuItem
			//
			this.FrmScriptEditorMainHelpChooseVDFToolStripMenuItem.Name = "FrmScriptEditorMainHelpChooseVDFToolStripMenuItem";
			this.FrmScriptEditorMainHelpChooseVDFToolStripMenuItem.Size = new global::System.Drawing.Size(292, 22);
			this.FrmScriptEditorMainHelpChooseVDFToolStripMenuItem.Text = "*frmScriptEditor_Main_Help_Choose_VDF";
			//
			//PrintDialog1
			//
			this.PrintDialog1.UseEXDialog = true;
			//
			//OpenFileDialog1
			//
			this.OpenFileDialog1.FileName = "OpenFileDialog1";
			//
			//dockPanel
			//
			this.dockPanel.ActiveAutoHideContent = null;
			this.dockPanel.ActiveDocumentTabColorEnd = global::System.Drawing.Color.FromArgb(0, 114, 188);
			this.dockPanel.ActiveDocumentTabColorStart = global::System.Drawing.Color.FromArgb(246, 246, 246);
			this.dockPanel.ActiveToolWindowTabColor = global::System.Drawing.Color.FromArgb(123, 180, 217);
			this.dockPanel.AllowDrop = true;
			this.dockPanel.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			this.dockPanel.BackColor = global::System.Drawing.Color.FromArgb(222, 222, 222);
			this.dockPanel.DockBottomPortion = 150d;
			this.dockPanel.DockLeftPortion = 200d;
			this.dockPanel.DockPaneStripBackColor = global::System.Drawing.Color.FromArgb(222, 222, 222);
			this.dockPanel.DockRightPortion = 200d;
			this.dockPanel.DockTopPortion = 150d;
			this.dockPanel.Font = new global::System.Drawing.Font("Tahoma", 11f, global::System.Drawing.FontStyle.Regular, GraphicsUnit.World, 0);
			this.dockPanel.ForeColor = global::System.Drawing.SystemColors.ControlText;
			this.dockPanel.InactiveDocumentMouseOverTabcolorEnd = global::System.Drawing.Color.FromArgb(123, 180, 217);
			this.dockPanel.InactiveDocumentMouseOverTabcolorStart = global::System.Drawing.Color.FromArgb(246, 246, 246);
			this.dockPanel.InactiveDocumentTabColorEnd = global::System.Drawing.Color.Gray;
			this.dockPanel.InactiveDocumentTabColorStart = global::System.Drawing.Color.FromArgb(222, 222, 222);
			this.dockPanel.InactiveToolWindowMouseOverTabcolorEnd = global::System.Drawing.Color.FromArgb(123, 180, 217);
			this.dockPanel.InactiveToolWindowMouseOverTabcolorStart = global::System.Drawing.Color.FromArgb(246, 246, 246);
			this.dockPanel.Location = new global::System.Drawing.Point(0, 64);
			this.dockPanel.Name = "dockPanel";
			this.dockPanel.RightToLeftLayout = true;
			this.dockPanel.ShowDocumentIcon = true;
			this.dockPanel.Size = new global::System.Drawing.Size(1300, 526);
			this.dockPanel.TabIndex = 21;
			//
			//Timer1
			//
			this.Timer1.Enabled = true;
			this.Timer1.Interval = 1000;
			//
			//SCRIPT_FRM
			//
			this.AutoScaleBaseSize = new global::System.Drawing.Size(5, 13);
			this.ClientSize = new global::System.Drawing.Size(1300, 617);
			this.Controls.Add(this.StatusStrip1);
			this.Controls.Add(this.ToolStrip1);
			this.Controls.Add(this.MenuStrip1);
			this.Controls.Add(this.dockPanel);
			this.Icon = (global::System.Drawing.Icon)resources.GetObject("$this.Icon");
			this.IsMdiContainer = true;
			this.KeyPreview = true;
			this.MainMenuStrip = this.MenuStrip1;
			this.Name = "SCRIPT_FRM";
			this.Text = "*frmScriptEditor_Main";
			this.ToolStrip1.ResumeLayout(false);
			this.ToolStrip1.PerformLayout();
			this.StatusStrip1.ResumeLayout(false);
			this.StatusStrip1.PerformLayout();
			this.MenuStrip1.ResumeLayout(false);
			this.MenuStrip1.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		internal virtual global::System.Windows.Forms.ToolStrip ToolStrip1 {
			get { return _ToolStrip1; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _ToolStrip1 = value; }
		}
		private global::System.Windows.Forms.ToolStrip _ToolStrip1;
		internal virtual global::System.Windows.Forms.StatusStrip StatusStrip1 {
			get { return _StatusStrip1; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _StatusStrip1 = value; }
		}
		private global::System.Windows.Forms.StatusStrip _StatusStrip1;
		internal virtual global::System.Windows.Forms.MenuStrip MenuStrip1 {
			get { return _MenuStrip1; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _MenuStrip1 = value; }
		}
		private global::System.Windows.Forms.MenuStrip _MenuStrip1;
		internal virtual global::System.Windows.Forms.ToolStripButton NeuToolStripButton {
			get { return _NeuToolStripButton; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = NeuToolStripButton_Click;
				if (_NeuToolStripButton != null) {
					_NeuToolStripButton.Click -= value_Click;
				}
				_NeuToolStripButton = value;
				if (_NeuToolStripButton != null) {
					_NeuToolStripButton.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripButton _NeuToolStripButton;
		internal virtual global::System.Windows.Forms.ToolStripButton ÖffnenToolStripButton {
			get { return _ÖffnenToolStripButton; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = ÖffnenToolStripButton_Click;
				if (_ÖffnenToolStripButton != null) {
					_ÖffnenToolStripButton.Click -= value_Click;
				}
				_ÖffnenToolStripButton = value;
				if (_ÖffnenToolStripButton != null) {
					_ÖffnenToolStripButton.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripButton _ÖffnenToolStripButton;
		internal virtual global::System.Windows.Forms.ToolStripButton SpeichernToolStripButton {
			get { return _SpeichernToolStripButton; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = SpeichernToolStripButton_Click;
				if (_SpeichernToolStripButton != null) {
					_SpeichernToolStripButton.Click -= value_Click;
				}
				_SpeichernToolStripButton = value;
				if (_SpeichernToolStripButton != null) {
					_SpeichernToolStripButton.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripButton _SpeichernToolStripButton;
		internal virtual global::System.Windows.Forms.ToolStripButton DruckenToolStripButton {
			get { return _DruckenToolStripButton; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = DruckenToolStripButton_Click;
				if (_DruckenToolStripButton != null) {
					_DruckenToolStripButton.Click -= value_Click;
				}
				_DruckenToolStripButton = value;
				if (_DruckenToolStripButton != null) {
					_DruckenToolStripButton.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripButton _DruckenToolStripButton;
		internal virtual global::System.Windows.Forms.ToolStripSeparator toolStripSeparator {
			get { return _toolStripSeparator; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _toolStripSeparator = value; }
		}
		private global::System.Windows.Forms.ToolStripSeparator _toolStripSeparator;
		internal virtual global::System.Windows.Forms.ToolStripButton AusschneidenToolStripButton {
			get { return _AusschneidenToolStripButton; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = AusschneidenToolStripButton_Click;
				if (_AusschneidenToolStripButton != null) {
					_AusschneidenToolStripButton.Click -= value_Click;
				}
				_AusschneidenToolStripButton = value;
				if (_AusschneidenToolStripButton != null) {
					_AusschneidenToolStripButton.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripButton _AusschneidenToolStripButton;
		internal virtual global::System.Windows.Forms.ToolStripButton KopierenToolStripButton {
			get { return _KopierenToolStripButton; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = KopierenToolStripButton_Click;
				if (_KopierenToolStripButton != null) {
					_KopierenToolStripButton.Click -= value_Click;
				}
				_KopierenToolStripButton = value;
				if (_KopierenToolStripButton != null) {
					_KopierenToolStripButton.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripButton _KopierenToolStripButton;
		internal virtual global::System.Windows.Forms.ToolStripButton EinfügenToolStripButton {
			get { return _EinfügenToolStripButton; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = EinfügenToolStripButton_Click;
				if (_EinfügenToolStripButton != null) {
					_EinfügenToolStripButton.Click -= value_Click;
				}
				_EinfügenToolStripButton = value;
				if (_EinfügenToolStripButton != null) {
					_EinfügenToolStripButton.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripButton _EinfügenToolStripButton;
		internal virtual global::System.Windows.Forms.ToolStripSeparator toolStripSeparator3 {
			get { return _toolStripSeparator3; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _toolStripSeparator3 = value; }
		}
		private global::System.Windows.Forms.ToolStripSeparator _toolStripSeparator3;
		internal virtual global::System.Windows.Forms.ToolStripButton HilfeToolStripButton {
			get { return _HilfeToolStripButton; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = HilfeToolStripButton_Click;
				if (_HilfeToolStripButton != null) {
					_HilfeToolStripButton.Click -= value_Click;
				}
				_HilfeToolStripButton = value;
				if (_HilfeToolStripButton != null) {
					_HilfeToolStripButton.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripButton _HilfeToolStripButton;
		internal virtual global::System.Windows.Forms.ToolStripButton CompileToolStripButton {
			get { return _CompileToolStripButton; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = ToolStripButton6_Click;
				if (_CompileToolStripButton != null) {
					_CompileToolStripButton.Click -= value_Click;
				}
				_CompileToolStripButton = value;
				if (_CompileToolStripButton != null) {
					_CompileToolStripButton.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripButton _CompileToolStripButton;
		internal virtual global::System.Windows.Forms.ToolStripMenuItem ScriptToolStripMenuItem {
			get { return _ScriptToolStripMenuItem; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _ScriptToolStripMenuItem = value; }
		}
		private global::System.Windows.Forms.ToolStripMenuItem _ScriptToolStripMenuItem;
		internal virtual global::System.Windows.Forms.ToolStripMenuItem NeuErstellenToolStripMenuItem {
			get { return _NeuErstellenToolStripMenuItem; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = NeuErstellenToolStripMenuItem_Click;
				if (_NeuErstellenToolStripMenuItem != null) {
					_NeuErstellenToolStripMenuItem.Click -= value_Click;
				}
				_NeuErstellenToolStripMenuItem = value;
				if (_NeuErstellenToolStripMenuItem != null) {
					_NeuErstellenToolStripMenuItem.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripMenuItem _NeuErstellenToolStripMenuItem;
		internal virtual global::System.Windows.Forms.ToolStripMenuItem ÖffnenToolStripMenuItem {
			get { return _ÖffnenToolStripMenuItem; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = ÖffnenToolStripMenuItem_Click;
				if (_ÖffnenToolStripMenuItem != null) {
					_ÖffnenToolStripMenuItem.Click -= value_Click;
				}
				_ÖffnenToolStripMenuItem = value;
				if (_ÖffnenToolStripMenuItem != null) {
					_ÖffnenToolStripMenuItem.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripMenuItem _ÖffnenToolStripMenuItem;
		internal virtual global::System.Windows.Forms.ToolStripMenuItem SpeichernToolStripMenuItem {
			get { return _SpeichernToolStripMenuItem; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = SpeichernToolStripMenuItem_Click;
				if (_SpeichernToolStripMenuItem != null) {
					_SpeichernToolStripMenuItem.Click -= value_Click;
				}
				_SpeichernToolStripMenuItem = value;
				if (_SpeichernToolStripMenuItem != null) {
					_SpeichernToolStripMenuItem.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripMenuItem _SpeichernToolStripMenuItem;
		internal virtual global::System.Windows.Forms.ToolStripMenuItem SpeichernUnterToolStripMenuItem {
			get { return _SpeichernUnterToolStripMenuItem; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = SpeichernUnterToolStripMenuItem_Click;
				if (_SpeichernUnterToolStripMenuItem != null) {
					_SpeichernUnterToolStripMenuItem.Click -= value_Click;
				}
				_SpeichernUnterToolStripMenuItem = value;
				if (_SpeichernUnterToolStripMenuItem != null) {
					_SpeichernUnterToolStripMenuItem.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripMenuItem _SpeichernUnterToolStripMenuItem;
		internal virtual global::System.Windows.Forms.ToolStripMenuItem DruckenToolStripMenuItem {
			get { return _DruckenToolStripMenuItem; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = ToolStripMenuItem1_Click;
				if (_DruckenToolStripMenuItem != null) {
					_DruckenToolStripMenuItem.Click -= value_Click;
				}
				_DruckenToolStripMenuItem = value;
				if (_DruckenToolStripMenuItem != null) {
					_DruckenToolStripMenuItem.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripMenuItem _DruckenToolStripMenuItem;
		internal virtual global::System.Windows.Forms.ToolStripSeparator ToolStripSeparator1 {
			get { return _ToolStripSeparator1; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _ToolStripSeparator1 = value; }
		}
		private global::System.Windows.Forms.ToolStripSeparator _ToolStripSeparator1;
		internal virtual global::System.Windows.Forms.ToolStripMenuItem ImportierenToolStripMenuItem {
			get { return _ImportierenToolStripMenuItem; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = ImportierenToolStripMenuItem_Click;
				if (_ImportierenToolStripMenuItem != null) {
					_ImportierenToolStripMenuItem.Click -= value_Click;
				}
				_ImportierenToolStripMenuItem = value;
				if (_ImportierenToolStripMenuItem != null) {
					_ImportierenToolStripMenuItem.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripMenuItem _ImportierenToolStripMenuItem;
		internal virtual global::System.Windows.Forms.ToolStripMenuItem LöschenToolStripMenuItem {
			get { return _LöschenToolStripMenuItem; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = LöschenToolStripMenuItem_Click;
				if (_LöschenToolStripMenuItem != null) {
					_LöschenToolStripMenuItem.Click -= value_Click;
				}
				_LöschenToolStripMenuItem = value;
				if (_LöschenToolStripMenuItem != null) {
					_LöschenToolStripMenuItem.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripMenuItem _LöschenToolStripMenuItem;
		internal virtual global::System.Windows.Forms.ToolStripSeparator ToolStripSeparator2 {
			get { return _ToolStripSeparator2; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _ToolStripSeparator2 = value; }
		}
		private global::System.Windows.Forms.ToolStripSeparator _ToolStripSeparator2;
		internal virtual global::System.Windows.Forms.ToolStripMenuItem BeendenToolStripMenuItem {
			get { return _BeendenToolStripMenuItem; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = BeendenToolStripMenuItem_Click;
				if (_BeendenToolStripMenuItem != null) {
					_BeendenToolStripMenuItem.Click -= value_Click;
				}
				_BeendenToolStripMenuItem = value;
				if (_BeendenToolStripMenuItem != null) {
					_BeendenToolStripMenuItem.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripMenuItem _BeendenToolStripMenuItem;
		internal virtual global::System.Windows.Forms.ToolStripMenuItem BearbeitenToolStripMenuItem {
			get { return _BearbeitenToolStripMenuItem; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _BearbeitenToolStripMenuItem = value; }
		}
		private global::System.Windows.Forms.ToolStripMenuItem _BearbeitenToolStripMenuItem;
		internal virtual global::System.Windows.Forms.ToolStripMenuItem RückgängigToolStripMenuItem {
			get { return _RückgängigToolStripMenuItem; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = RückgängigToolStripMenuItem_Click;
				if (_RückgängigToolStripMenuItem != null) {
					_RückgängigToolStripMenuItem.Click -= value_Click;
				}
				_RückgängigToolStripMenuItem = value;
				if (_RückgängigToolStripMenuItem != null) {
					_RückgängigToolStripMenuItem.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripMenuItem _RückgängigToolStripMenuItem;
		internal virtual global::System.Windows.Forms.ToolStripMenuItem AusschneidenToolStripMenuItem {
			get { return _AusschneidenToolStripMenuItem; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = AusschneidenToolStripMenuItem_Click;
				if (_AusschneidenToolStripMenuItem != null) {
					_AusschneidenToolStripMenuItem.Click -= value_Click;
				}
				_AusschneidenToolStripMenuItem = value;
				if (_AusschneidenToolStripMenuItem != null) {
					_AusschneidenToolStripMenuItem.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripMenuItem _AusschneidenToolStripMenuItem;
		internal virtual global::System.Windows.Forms.ToolStripMenuItem KopierenToolStripMenuItem {
			get { return _KopierenToolStripMenuItem; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = KopierenToolStripMenuItem_Click;
				if (_KopierenToolStripMenuItem != null) {
					_KopierenToolStripMenuItem.Click -= value_Click;
				}
				_KopierenToolStripMenuItem = value;
				if (_KopierenToolStripMenuItem != null) {
					_KopierenToolStripMenuItem.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripMenuItem _KopierenToolStripMenuItem;
		internal virtual global::System.Windows.Forms.ToolStripMenuItem EinfügenToolStripMenuItem {
			get { return _EinfügenToolStripMenuItem; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = EinfügenToolStripMenuItem_Click;
				if (_EinfügenToolStripMenuItem != null) {
					_EinfügenToolStripMenuItem.Click -= value_Click;
				}
				_EinfügenToolStripMenuItem = value;
				if (_EinfügenToolStripMenuItem != null) {
					_EinfügenToolStripMenuItem.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripMenuItem _EinfügenToolStripMenuItem;
		internal virtual global::System.Windows.Forms.ToolStripMenuItem AllesMarkierenToolStripMenuItem {
			get { return _AllesMarkierenToolStripMenuItem; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = AllesMarkierenToolStripMenuItem_Click;
				if (_AllesMarkierenToolStripMenuItem != null) {
					_AllesMarkierenToolStripMenuItem.Click -= value_Click;
				}
				_AllesMarkierenToolStripMenuItem = value;
				if (_AllesMarkierenToolStripMenuItem != null) {
					_AllesMarkierenToolStripMenuItem.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripMenuItem _AllesMarkierenToolStripMenuItem;
		internal virtual global::System.Windows.Forms.ToolStripMenuItem SuchenToolStripMenuItem {
			get { return _SuchenToolStripMenuItem; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = SuchenToolStripMenuItem_Click;
				if (_SuchenToolStripMenuItem != null) {
					_SuchenToolStripMenuItem.Click -= value_Click;
				}
				_SuchenToolStripMenuItem = value;
				if (_SuchenToolStripMenuItem != null) {
					_SuchenToolStripMenuItem.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripMenuItem _SuchenToolStripMenuItem;
		internal virtual global::System.Windows.Forms.ToolStripMenuItem ToolStripMenuItem3 {
			get { return _ToolStripMenuItem3; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _ToolStripMenuItem3 = value; }
		}
		private global::System.Windows.Forms.ToolStripMenuItem _ToolStripMenuItem3;
		internal virtual global::System.Windows.Forms.ToolStripMenuItem ErsetzenToolStripMenuItem {
			get { return _ErsetzenToolStripMenuItem; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = ErsetzenToolStripMenuItem_Click;
				if (_ErsetzenToolStripMenuItem != null) {
					_ErsetzenToolStripMenuItem.Click -= value_Click;
				}
				_ErsetzenToolStripMenuItem = value;
				if (_ErsetzenToolStripMenuItem != null) {
					_ErsetzenToolStripMenuItem.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripMenuItem _ErsetzenToolStripMenuItem;
		internal virtual global::System.Windows.Forms.ToolStripMenuItem GeheZuZeileToolStripMenuItem {
			get { return _GeheZuZeileToolStripMenuItem; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = GeheZuZeileToolStripMenuItem_Click;
				if (_GeheZuZeileToolStripMenuItem != null) {
					_GeheZuZeileToolStripMenuItem.Click -= value_Click;
				}
				_GeheZuZeileToolStripMenuItem = value;
				if (_GeheZuZeileToolStripMenuItem != null) {
					_GeheZuZeileToolStripMenuItem.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripMenuItem _GeheZuZeileToolStripMenuItem;
		internal virtual global::System.Windows.Forms.ToolStripSeparator ToolStripSeparator5 {
			get { return _ToolStripSeparator5; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _ToolStripSeparator5 = value; }
		}
		private global::System.Windows.Forms.ToolStripSeparator _ToolStripSeparator5;
		internal virtual global::System.Windows.Forms.ToolStripMenuItem SyntaxCheckToolStripMenuItem {
			get { return _SyntaxCheckToolStripMenuItem; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = SyntaxCheckToolStripMenuItem_Click;
				if (_SyntaxCheckToolStripMenuItem != null) {
					_SyntaxCheckToolStripMenuItem.Click -= value_Click;
				}
				_SyntaxCheckToolStripMenuItem = value;
				if (_SyntaxCheckToolStripMenuItem != null) {
					_SyntaxCheckToolStripMenuItem.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripMenuItem _SyntaxCheckToolStripMenuItem;
		internal virtual global::System.Windows.Forms.ToolStripMenuItem EinstellungenToolStripMenuItem {
			get { return _EinstellungenToolStripMenuItem; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _EinstellungenToolStripMenuItem = value; }
		}
		private global::System.Windows.Forms.ToolStripMenuItem _EinstellungenToolStripMenuItem;
		internal virtual global::System.Windows.Forms.ToolStripMenuItem ScriptReportToolStripMenuItem {
			get { return _ScriptReportToolStripMenuItem; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = ScriptReportToolStripMenuItem_Click;
				if (_ScriptReportToolStripMenuItem != null) {
					_ScriptReportToolStripMenuItem.Click -= value_Click;
				}
				_ScriptReportToolStripMenuItem = value;
				if (_ScriptReportToolStripMenuItem != null) {
					_ScriptReportToolStripMenuItem.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripMenuItem _ScriptReportToolStripMenuItem;
		internal virtual global::System.Windows.Forms.ToolStripMenuItem AnsichtToolStripMenuItem {
			get { return _AnsichtToolStripMenuItem; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _AnsichtToolStripMenuItem = value; }
		}
		private global::System.Windows.Forms.ToolStripMenuItem _AnsichtToolStripMenuItem;
		internal virtual global::System.Windows.Forms.ToolStripMenuItem SymbolleisteToolStripMenuItem {
			get { return _SymbolleisteToolStripMenuItem; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = SymbolleisteToolStripMenuItem_Click;
				if (_SymbolleisteToolStripMenuItem != null) {
					_SymbolleisteToolStripMenuItem.Click -= value_Click;
				}
				_SymbolleisteToolStripMenuItem = value;
				if (_SymbolleisteToolStripMenuItem != null) {
					_SymbolleisteToolStripMenuItem.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripMenuItem _SymbolleisteToolStripMenuItem;
		internal virtual global::System.Windows.Forms.ToolStripMenuItem StatusleisteToolStripMenuItem {
			get { return _StatusleisteToolStripMenuItem; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = StatusleisteToolStripMenuItem_Click;
				if (_StatusleisteToolStripMenuItem != null) {
					_StatusleisteToolStripMenuItem.Click -= value_Click;
				}
				_StatusleisteToolStripMenuItem = value;
				if (_StatusleisteToolStripMenuItem != null) {
					_StatusleisteToolStripMenuItem.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripMenuItem _StatusleisteToolStripMenuItem;
		internal virtual global::System.Windows.Forms.ToolStripMenuItem ZeilennummernToolStripMenuItem {
			get { return _ZeilennummernToolStripMenuItem; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = ZeilennummernToolStripMenuItem_Click;
				if (_ZeilennummernToolStripMenuItem != null) {
					_ZeilennummernToolStripMenuItem.Click -= value_Click;
				}
				_ZeilennummernToolStripMenuItem = value;
				if (_ZeilennummernToolStripMenuItem != null) {
					_ZeilennummernToolStripMenuItem.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripMenuItem _ZeilennummernToolStripMenuItem;
		internal virtual global::System.Windows.Forms.ToolStripMenuItem ZoomToolStripMenuItem {
			get { return _ZoomToolStripMenuItem; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = ZoomToolStripMenuItem_Click;
				if (_ZoomToolStripMenuItem != null) {
					_ZoomToolStripMenuItem.Click -= value_Click;
				}
				_ZoomToolStripMenuItem = value;
				if (_ZoomToolStripMenuItem != null) {
					_ZoomToolStripMenuItem.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripMenuItem _ZoomToolStripMenuItem;
		internal virtual global::System.Windows.Forms.ToolStripMenuItem ZoomToolStripMenuItem1 {
			get { return _ZoomToolStripMenuItem1; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = ZoomToolStripMenuItem1_Click;
				if (_ZoomToolStripMenuItem1 != null) {
					_ZoomToolStripMenuItem1.Click -= value_Click;
				}
				_ZoomToolStripMenuItem1 = value;
				if (_ZoomToolStripMenuItem1 != null) {
					_ZoomToolStripMenuItem1.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripMenuItem _ZoomToolStripMenuItem1;
		internal virtual global::System.Windows.Forms.ToolStripStatusLabel ToolStripStatusLabel2 {
			get { return _ToolStripStatusLabel2; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _ToolStripStatusLabel2 = value; }
		}
		private global::System.Windows.Forms.ToolStripStatusLabel _ToolStripStatusLabel2;
		internal virtual global::System.Windows.Forms.ToolStripMenuItem ZoomResetToolStripMenuItem {
			get { return _ZoomResetToolStripMenuItem; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = ZoomResetToolStripMenuItem_Click;
				if (_ZoomResetToolStripMenuItem != null) {
					_ZoomResetToolStripMenuItem.Click -= value_Click;
				}
				_ZoomResetToolStripMenuItem = value;
				if (_ZoomResetToolStripMenuItem != null) {
					_ZoomResetToolStripMenuItem.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripMenuItem _ZoomResetToolStripMenuItem;
		internal virtual global::System.Windows.Forms.ToolStripSeparator ToolStripSeparator8 {
			get { return _ToolStripSeparator8; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _ToolStripSeparator8 = value; }
		}
		private global::System.Windows.Forms.ToolStripSeparator _ToolStripSeparator8;
		internal virtual global::System.Windows.Forms.ToolStripSeparator ToolStripSeparator9 {
			get { return _ToolStripSeparator9; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _ToolStripSeparator9 = value; }
		}
		private global::System.Windows.Forms.ToolStripSeparator _ToolStripSeparator9;
		internal virtual global::System.Windows.Forms.ToolStripMenuItem ToolStripMenuItem5 {
			get { return _ToolStripMenuItem5; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = ToolStripMenuItem5_Click;
				if (_ToolStripMenuItem5 != null) {
					_ToolStripMenuItem5.Click -= value_Click;
				}
				_ToolStripMenuItem5 = value;
				if (_ToolStripMenuItem5 != null) {
					_ToolStripMenuItem5.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripMenuItem _ToolStripMenuItem5;
		internal virtual global::System.Windows.Forms.ToolStripMenuItem ToolStripMenuItem6 {
			get { return _ToolStripMenuItem6; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = ToolStripMenuItem6_Click;
				if (_ToolStripMenuItem6 != null) {
					_ToolStripMenuItem6.Click -= value_Click;
				}
				_ToolStripMenuItem6 = value;
				if (_ToolStripMenuItem6 != null) {
					_ToolStripMenuItem6.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripMenuItem _ToolStripMenuItem6;
		internal virtual global::System.Windows.Forms.ToolStripMenuItem chk_GlobalNamen_verwenden {
			get { return _chk_GlobalNamen_verwenden; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = chk_GlobalNamen_verwenden_Click;
				if (_chk_GlobalNamen_verwenden != null) {
					_chk_GlobalNamen_verwenden.Click -= value_Click;
				}
				_chk_GlobalNamen_verwenden = value;
				if (_chk_GlobalNamen_verwenden != null) {
					_chk_GlobalNamen_verwenden.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripMenuItem _chk_GlobalNamen_verwenden;
		internal virtual global::System.Windows.Forms.ToolStripMenuItem chk_Intellisense_verwenden_SCRIPT {
			get { return _chk_Intellisense_verwenden_SCRIPT; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = chk_Intellisense_verwenden_SCRIPT_Click;
				if (_chk_Intellisense_verwenden_SCRIPT != null) {
					_chk_Intellisense_verwenden_SCRIPT.Click -= value_Click;
				}
				_chk_Intellisense_verwenden_SCRIPT = value;
				if (_chk_Intellisense_verwenden_SCRIPT != null) {
					_chk_Intellisense_verwenden_SCRIPT.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripMenuItem _chk_Intellisense_verwenden_SCRIPT;
		internal virtual global::System.Windows.Forms.ToolStripMenuItem chk_AutoCompleter_verwenden_script {
			get { return _chk_AutoCompleter_verwenden_script; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = chk_AutoCompleter_verwenden_script_Click;
				if (_chk_AutoCompleter_verwenden_script != null) {
					_chk_AutoCompleter_verwenden_script.Click -= value_Click;
				}
				_chk_AutoCompleter_verwenden_script = value;
				if (_chk_AutoCompleter_verwenden_script != null) {
					_chk_AutoCompleter_verwenden_script.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripMenuItem _chk_AutoCompleter_verwenden_script;
		internal virtual global::System.Windows.Forms.ToolStripMenuItem chk_AutoFormat_verwenden_script {
			get { return _chk_AutoFormat_verwenden_script; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = chk_AutoFormat_verwenden_script_Click;
				if (_chk_AutoFormat_verwenden_script != null) {
					_chk_AutoFormat_verwenden_script.Click -= value_Click;
				}
				_chk_AutoFormat_verwenden_script = value;
				if (_chk_AutoFormat_verwenden_script != null) {
					_chk_AutoFormat_verwenden_script.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripMenuItem _chk_AutoFormat_verwenden_script;
		internal virtual global::System.Windows.Forms.ToolStripSeparator ToolStripSeparator11 {
			get { return _ToolStripSeparator11; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _ToolStripSeparator11 = value; }
		}
		private global::System.Windows.Forms.ToolStripSeparator _ToolStripSeparator11;
		internal virtual global::System.Windows.Forms.PrintDialog PrintDialog1 {
			get { return _PrintDialog1; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _PrintDialog1 = value; }
		}
		private global::System.Windows.Forms.PrintDialog _PrintDialog1;
		internal virtual global::System.Windows.Forms.OpenFileDialog OpenFileDialog1 {
			get { return _OpenFileDialog1; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _OpenFileDialog1 = value; }
		}
		private global::System.Windows.Forms.OpenFileDialog _OpenFileDialog1;
		internal virtual global::System.Windows.Forms.SaveFileDialog SaveFileDialog1 {
			get { return _SaveFileDialog1; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _SaveFileDialog1 = value; }
		}
		private global::System.Windows.Forms.SaveFileDialog _SaveFileDialog1;
		public virtual LanneTecDockPanel dockPanel {
			get { return _dockPanel; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_ActiveDocumentChanged = dockPanel_ActiveDocumentChanged;
				global::System.EventHandler value_ActivePaneChanged = dockPanel_ActivePaneChanged;
				if (_dockPanel != null) {
					_dockPanel.ActiveDocumentChanged -= value_ActiveDocumentChanged;
					_dockPanel.ActivePaneChanged -= value_ActivePaneChanged;
				}
				_dockPanel = value;
				if (_dockPanel != null) {
					_dockPanel.ActiveDocumentChanged += value_ActiveDocumentChanged;
					_dockPanel.ActivePaneChanged += value_ActivePaneChanged;
				}
			}
		}
		private LanneTecDockPanel _dockPanel;
		internal virtual global::System.Windows.Forms.ToolStripMenuItem FrmScriptEditorMainScriptDifferenceToolStripMenuItem {
			get { return _FrmScriptEditorMainScriptDifferenceToolStripMenuItem; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = FrmScriptEditorMainScriptDifferenceToolStripMenuItem_Click;
				if (_FrmScriptEditorMainScriptDifferenceToolStripMenuItem != null) {
					_FrmScriptEditorMainScriptDifferenceToolStripMenuItem.Click -= value_Click;
				}
				_FrmScriptEditorMainScriptDifferenceToolStripMenuItem = value;
				if (_FrmScriptEditorMainScriptDifferenceToolStripMenuItem != null) {
					_FrmScriptEditorMainScriptDifferenceToolStripMenuItem.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripMenuItem _FrmScriptEditorMainScriptDifferenceToolStripMenuItem;
		internal virtual global::System.Windows.Forms.ToolStripMenuItem LannetecHilfeAufrufenToolStripMenuItem {
			get { return _LannetecHilfeAufrufenToolStripMenuItem; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = LannetecHilfeAufrufenToolStripMenuItem_Click;
				if (_LannetecHilfeAufrufenToolStripMenuItem != null) {
					_LannetecHilfeAufrufenToolStripMenuItem.Click -= value_Click;
				}
				_LannetecHilfeAufrufenToolStripMenuItem = value;
				if (_LannetecHilfeAufrufenToolStripMenuItem != null) {
					_LannetecHilfeAufrufenToolStripMenuItem.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripMenuItem _LannetecHilfeAufrufenToolStripMenuItem;
		internal virtual global::System.Windows.Forms.ToolStripMenuItem FrmScriptEditorMainHelpGetVDFToolStripMenuItem {
			get { return _FrmScriptEditorMainHelpGetVDFToolStripMenuItem; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _FrmScriptEditorMainHelpGetVDFToolStripMenuItem = value; }
		}
		private global::System.Windows.Forms.ToolStripMenuItem _FrmScriptEditorMainHelpGetVDFToolStripMenuItem;
		internal virtual global::System.Windows.Forms.ToolStripMenuItem FrmScriptEditorMainHelpChooseVDFToolStripMenuItem {
			get { return _FrmScriptEditorMainHelpChooseVDFToolStripMenuItem; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _FrmScriptEditorMainHelpChooseVDFToolStripMenuItem = value; }
		}
		private global::System.Windows.Forms.ToolStripMenuItem _FrmScriptEditorMainHelpChooseVDFToolStripMenuItem;
		internal virtual global::System.Windows.Forms.ToolStripComboBox ToolStripComboBox1 {
			get { return _ToolStripComboBox1; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_SelectedIndexChanged = ToolStripComboBox1_SelectedIndexChanged;
				if (_ToolStripComboBox1 != null) {
					_ToolStripComboBox1.SelectedIndexChanged -= value_SelectedIndexChanged;
				}
				_ToolStripComboBox1 = value;
				if (_ToolStripComboBox1 != null) {
					_ToolStripComboBox1.SelectedIndexChanged += value_SelectedIndexChanged;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripComboBox _ToolStripComboBox1;
		internal virtual global::System.Windows.Forms.ToolStripSeparator ToolStripSeparator12 {
			get { return _ToolStripSeparator12; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _ToolStripSeparator12 = value; }
		}
		private global::System.Windows.Forms.ToolStripSeparator _ToolStripSeparator12;
		internal virtual global::System.Windows.Forms.ToolStripLabel ToolStripLabel1 {
			get { return _ToolStripLabel1; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _ToolStripLabel1 = value; }
		}
		private global::System.Windows.Forms.ToolStripLabel _ToolStripLabel1;
		internal virtual global::System.Windows.Forms.ToolStripMenuItem FrmScriptEditorMainhelpCommandsToolStripMenuItem {
			get { return _FrmScriptEditorMainhelpCommandsToolStripMenuItem; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = FrmScriptEditorMainhelpCommandsToolStripMenuItem_Click;
				if (_FrmScriptEditorMainhelpCommandsToolStripMenuItem != null) {
					_FrmScriptEditorMainhelpCommandsToolStripMenuItem.Click -= value_Click;
				}
				_FrmScriptEditorMainhelpCommandsToolStripMenuItem = value;
				if (_FrmScriptEditorMainhelpCommandsToolStripMenuItem != null) {
					_FrmScriptEditorMainhelpCommandsToolStripMenuItem.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripMenuItem _FrmScriptEditorMainhelpCommandsToolStripMenuItem;
		internal virtual global::System.Windows.Forms.ToolStripButton BedingungToolStripButton {
			get { return _BedingungToolStripButton; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = BedingungToolStripButton_Click;
				if (_BedingungToolStripButton != null) {
					_BedingungToolStripButton.Click -= value_Click;
				}
				_BedingungToolStripButton = value;
				if (_BedingungToolStripButton != null) {
					_BedingungToolStripButton.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripButton _BedingungToolStripButton;
		internal virtual global::System.Windows.Forms.ToolStripButton CommentToolstripButton {
			get { return _CommentToolstripButton; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = ToolStripButton1_Click;
				if (_CommentToolstripButton != null) {
					_CommentToolstripButton.Click -= value_Click;
				}
				_CommentToolstripButton = value;
				if (_CommentToolstripButton != null) {
					_CommentToolstripButton.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripButton _CommentToolstripButton;
		internal virtual global::System.Windows.Forms.ToolStripButton UnCommentToolStripButton {
			get { return _UnCommentToolStripButton; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = ToolStripButton2_Click;
				if (_UnCommentToolStripButton != null) {
					_UnCommentToolStripButton.Click -= value_Click;
				}
				_UnCommentToolStripButton = value;
				if (_UnCommentToolStripButton != null) {
					_UnCommentToolStripButton.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripButton _UnCommentToolStripButton;
		internal virtual global::System.Windows.Forms.ToolStripSeparator ToolStripSeparator6 {
			get { return _ToolStripSeparator6; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _ToolStripSeparator6 = value; }
		}
		private global::System.Windows.Forms.ToolStripSeparator _ToolStripSeparator6;
		internal virtual global::System.Windows.Forms.ToolStripTextBox ScriptFilenameBox {
			get { return _ScriptFilenameBox; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.Windows.Forms.KeyPressEventHandler value_KeyPress = ScriptFilenameBox_KeyPress;
				if (_ScriptFilenameBox != null) {
					_ScriptFilenameBox.KeyPress -= value_KeyPress;
				}
				_ScriptFilenameBox = value;
				if (_ScriptFilenameBox != null) {
					_ScriptFilenameBox.KeyPress += value_KeyPress;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripTextBox _ScriptFilenameBox;
		internal virtual global::System.Windows.Forms.ToolStripSeparator ToolStripSeparator7 {
			get { return _ToolStripSeparator7; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _ToolStripSeparator7 = value; }
		}
		private global::System.Windows.Forms.ToolStripSeparator _ToolStripSeparator7;
		internal virtual global::System.Windows.Forms.ToolStripMenuItem ToolStripMenuItem2 {
			get { return _ToolStripMenuItem2; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = ToolStripMenuItem2_Click;
				if (_ToolStripMenuItem2 != null) {
					_ToolStripMenuItem2.Click -= value_Click;
				}
				_ToolStripMenuItem2 = value;
				if (_ToolStripMenuItem2 != null) {
					_ToolStripMenuItem2.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripMenuItem _ToolStripMenuItem2;
		internal virtual global::System.Windows.Forms.ToolStripStatusLabel ToolStripStatusLabel1 {
			get { return _ToolStripStatusLabel1; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _ToolStripStatusLabel1 = value; }
		}
		private global::System.Windows.Forms.ToolStripStatusLabel _ToolStripStatusLabel1;
		internal virtual global::System.Windows.Forms.ToolStripMenuItem FrmScriptEditorMainredoToolStripMenuItem {
			get { return _FrmScriptEditorMainredoToolStripMenuItem; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = FrmScriptEditorMainredoToolStripMenuItem_Click;
				if (_FrmScriptEditorMainredoToolStripMenuItem != null) {
					_FrmScriptEditorMainredoToolStripMenuItem.Click -= value_Click;
				}
				_FrmScriptEditorMainredoToolStripMenuItem = value;
				if (_FrmScriptEditorMainredoToolStripMenuItem != null) {
					_FrmScriptEditorMainredoToolStripMenuItem.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripMenuItem _FrmScriptEditorMainredoToolStripMenuItem;
		internal virtual global::System.Windows.Forms.ToolStripButton BlockFormatToolStripButton {
			get { return _BlockFormatToolStripButton; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = BlockFormatToolStripButton_Click;
				if (_BlockFormatToolStripButton != null) {
					_BlockFormatToolStripButton.Click -= value_Click;
				}
				_BlockFormatToolStripButton = value;
				if (_BlockFormatToolStripButton != null) {
					_BlockFormatToolStripButton.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripButton _BlockFormatToolStripButton;
		internal virtual global::System.Windows.Forms.Timer Timer1 {
			get { return _Timer1; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Tick = Timer1_Tick;
				if (_Timer1 != null) {
					_Timer1.Tick -= value_Tick;
				}
				_Timer1 = value;
				if (_Timer1 != null) {
					_Timer1.Tick += value_Tick;
				}
			}
		}
		private global::System.Windows.Forms.Timer _Timer1;
		internal virtual global::System.Windows.Forms.ToolStripMenuItem FrmScriptEditorCloseallTabsToolStripMenuItem {
			get { return _FrmScriptEditorCloseallTabsToolStripMenuItem; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = FrmScriptEditorCloseallTabsToolStripMenuItem_Click;
				if (_FrmScriptEditorCloseallTabsToolStripMenuItem != null) {
					_FrmScriptEditorCloseallTabsToolStripMenuItem.Click -= value_Click;
				}
				_FrmScriptEditorCloseallTabsToolStripMenuItem = value;
				if (_FrmScriptEditorCloseallTabsToolStripMenuItem != null) {
					_FrmScriptEditorCloseallTabsToolStripMenuItem.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripMenuItem _FrmScriptEditorCloseallTabsToolStripMenuItem;
		internal virtual global::System.Windows.Forms.ToolStripMenuItem FrmScriptEditorMainEditSyntaxCheckToolStripMenuItem {
			get { return _FrmScriptEditorMainEditSyntaxCheckToolStripMenuItem; }
			[global::System.Diagnostics.DebuggerNonUserCode()]
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				global::System.EventHandler value_Click = FrmScriptEditorMainEditSyntaxCheckToolStripMenuItem_Click;
				if (_FrmScriptEditorMainEditSyntaxCheckToolStripMenuItem != null) {
					_FrmScriptEditorMainEditSyntaxCheckToolStripMenuItem.Click -= value_Click;
				}
				_FrmScriptEditorMainEditSyntaxCheckToolStripMenuItem = value;
				if (_FrmScriptEditorMainEditSyntaxCheckToolStripMenuItem != null) {
					_FrmScriptEditorMainEditSyntaxCheckToolStripMenuItem.Click += value_Click;
				}
			}
		}
		private global::System.Windows.Forms.ToolStripMenuItem _FrmScriptEditorMainEditSyntaxCheckToolStripMenuItem;
	}
}
