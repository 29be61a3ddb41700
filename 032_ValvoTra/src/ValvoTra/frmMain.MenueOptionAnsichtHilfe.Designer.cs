using System;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace ValvoTra
{
	public partial class frmMain : Form
	{
		internal virtual ToolStripMenuItem OptionProtocollToolStripMenuItem
		{
			get
			{
				return this._OptionProtocollToolStripMenuItem;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				MouseEventHandler value2 = new MouseEventHandler(this.OptionProtocollToolStripMenuItem_MouseMove);
				EventHandler value3 = new EventHandler(this.OptionProtocollToolStripMenuItem_Click);
				if (this._OptionProtocollToolStripMenuItem != null)
				{
					this._OptionProtocollToolStripMenuItem.MouseMove -= value2;
					this._OptionProtocollToolStripMenuItem.Click -= value3;
				}
				this._OptionProtocollToolStripMenuItem = value;
				if (this._OptionProtocollToolStripMenuItem != null)
				{
					this._OptionProtocollToolStripMenuItem.MouseMove += value2;
					this._OptionProtocollToolStripMenuItem.Click += value3;
				}
			}
		}

		internal virtual ToolStripMenuItem OptionMeldesystemToolStripMenuItem
		{
			get
			{
				return this._OptionMeldesystemToolStripMenuItem;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				MouseEventHandler value2 = new MouseEventHandler(this.OptionMeldesystemToolStripMenuItem_MouseMove);
				EventHandler value3 = new EventHandler(this.OptionMeldesystemToolStripMenuItem_Click);
				if (this._OptionMeldesystemToolStripMenuItem != null)
				{
					this._OptionMeldesystemToolStripMenuItem.MouseMove -= value2;
					this._OptionMeldesystemToolStripMenuItem.Click -= value3;
				}
				this._OptionMeldesystemToolStripMenuItem = value;
				if (this._OptionMeldesystemToolStripMenuItem != null)
				{
					this._OptionMeldesystemToolStripMenuItem.MouseMove += value2;
					this._OptionMeldesystemToolStripMenuItem.Click += value3;
				}
			}
		}

		internal virtual ToolStripMenuItem OptionHTMLToolStripMenuItem
		{
			get
			{
				return this._OptionHTMLToolStripMenuItem;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				MouseEventHandler value2 = new MouseEventHandler(this.OptionHTMLToolStripMenuItem_MouseMove);
				EventHandler value3 = new EventHandler(this.OptionHTMLToolStripMenuItem_Click);
				if (this._OptionHTMLToolStripMenuItem != null)
				{
					this._OptionHTMLToolStripMenuItem.MouseMove -= value2;
					this._OptionHTMLToolStripMenuItem.Click -= value3;
				}
				this._OptionHTMLToolStripMenuItem = value;
				if (this._OptionHTMLToolStripMenuItem != null)
				{
					this._OptionHTMLToolStripMenuItem.MouseMove += value2;
					this._OptionHTMLToolStripMenuItem.Click += value3;
				}
			}
		}

		internal virtual ToolStripMenuItem OptionScriptEditorToolStripMenuItem
		{
			get
			{
				return this._OptionScriptEditorToolStripMenuItem;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				MouseEventHandler value2 = new MouseEventHandler(this.OptionScriptEditorToolStripMenuItem_MouseMove);
				EventHandler value3 = new EventHandler(this.ScriptEditor_Aufrufen_Click);
				if (this._OptionScriptEditorToolStripMenuItem != null)
				{
					this._OptionScriptEditorToolStripMenuItem.MouseMove -= value2;
					this._OptionScriptEditorToolStripMenuItem.Click -= value3;
				}
				this._OptionScriptEditorToolStripMenuItem = value;
				if (this._OptionScriptEditorToolStripMenuItem != null)
				{
					this._OptionScriptEditorToolStripMenuItem.MouseMove += value2;
					this._OptionScriptEditorToolStripMenuItem.Click += value3;
				}
			}
		}

		internal virtual ToolStripMenuItem OptionPrintFontsToolStripMenuItem
		{
			get
			{
				return this._OptionPrintFontsToolStripMenuItem;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				MouseEventHandler value2 = new MouseEventHandler(this.OptionPrintFontsToolStripMenuItem_MouseMove);
				EventHandler value3 = new EventHandler(this.OptionPrintFontsToolStripMenuItem_Click);
				if (this._OptionPrintFontsToolStripMenuItem != null)
				{
					this._OptionPrintFontsToolStripMenuItem.MouseMove -= value2;
					this._OptionPrintFontsToolStripMenuItem.Click -= value3;
				}
				this._OptionPrintFontsToolStripMenuItem = value;
				if (this._OptionPrintFontsToolStripMenuItem != null)
				{
					this._OptionPrintFontsToolStripMenuItem.MouseMove += value2;
					this._OptionPrintFontsToolStripMenuItem.Click += value3;
				}
			}
		}

		internal virtual ToolStripMenuItem OptionEditorSettingsToolStripMenuItem
		{
			get
			{
				return this._OptionEditorSettingsToolStripMenuItem;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				MouseEventHandler value2 = new MouseEventHandler(this.OptionEditorSettingsToolStripMenuItem_MouseMove);
				EventHandler value3 = new EventHandler(this.OptionEditorSettingsToolStripMenuItem_Click);
				if (this._OptionEditorSettingsToolStripMenuItem != null)
				{
					this._OptionEditorSettingsToolStripMenuItem.MouseMove -= value2;
					this._OptionEditorSettingsToolStripMenuItem.Click -= value3;
				}
				this._OptionEditorSettingsToolStripMenuItem = value;
				if (this._OptionEditorSettingsToolStripMenuItem != null)
				{
					this._OptionEditorSettingsToolStripMenuItem.MouseMove += value2;
					this._OptionEditorSettingsToolStripMenuItem.Click += value3;
				}
			}
		}

		internal virtual ToolStripMenuItem AppearanceGenerellToolStripMenuItem
		{
			get
			{
				return this._AppearanceGenerellToolStripMenuItem;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				MouseEventHandler value2 = new MouseEventHandler(this.AppearanceGenerellToolStripMenuItem_MouseMove);
				EventHandler value3 = new EventHandler(this.AppearanceGenerellToolStripMenuItem_MouseEnter);
				if (this._AppearanceGenerellToolStripMenuItem != null)
				{
					this._AppearanceGenerellToolStripMenuItem.MouseMove -= value2;
					this._AppearanceGenerellToolStripMenuItem.MouseEnter -= value3;
				}
				this._AppearanceGenerellToolStripMenuItem = value;
				if (this._AppearanceGenerellToolStripMenuItem != null)
				{
					this._AppearanceGenerellToolStripMenuItem.MouseMove += value2;
					this._AppearanceGenerellToolStripMenuItem.MouseEnter += value3;
				}
			}
		}

		internal virtual ToolStripMenuItem AppearanceZoomToolStripMenuItem
		{
			get
			{
				return this._AppearanceZoomToolStripMenuItem;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				ToolStripItemClickedEventHandler value2 = new ToolStripItemClickedEventHandler(this.AppearanceZoomToolStripMenuItem_DropDownItemClicked);
				MouseEventHandler value3 = new MouseEventHandler(this.AppearanceZoomToolStripMenuItem_MouseMove);
				if (this._AppearanceZoomToolStripMenuItem != null)
				{
					this._AppearanceZoomToolStripMenuItem.DropDownItemClicked -= value2;
					this._AppearanceZoomToolStripMenuItem.MouseMove -= value3;
				}
				this._AppearanceZoomToolStripMenuItem = value;
				if (this._AppearanceZoomToolStripMenuItem != null)
				{
					this._AppearanceZoomToolStripMenuItem.DropDownItemClicked += value2;
					this._AppearanceZoomToolStripMenuItem.MouseMove += value3;
				}
			}
		}

		internal virtual ToolStripMenuItem AppearanceZoom1xToolStripMenuItem
		{
			get
			{
				return this._AppearanceZoom1xToolStripMenuItem;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				MouseEventHandler value2 = new MouseEventHandler(this.AppearanceZoom1xToolStripMenuItem_MouseMove);
				if (this._AppearanceZoom1xToolStripMenuItem != null)
				{
					this._AppearanceZoom1xToolStripMenuItem.MouseMove -= value2;
				}
				this._AppearanceZoom1xToolStripMenuItem = value;
				if (this._AppearanceZoom1xToolStripMenuItem != null)
				{
					this._AppearanceZoom1xToolStripMenuItem.MouseMove += value2;
				}
			}
		}

		internal virtual ToolStripMenuItem AppearanceZoom2xToolStripMenuItem
		{
			get
			{
				return this._AppearanceZoom2xToolStripMenuItem;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				MouseEventHandler value2 = new MouseEventHandler(this.AppearanceZoom2xToolStripMenuItem_MouseMove);
				if (this._AppearanceZoom2xToolStripMenuItem != null)
				{
					this._AppearanceZoom2xToolStripMenuItem.MouseMove -= value2;
				}
				this._AppearanceZoom2xToolStripMenuItem = value;
				if (this._AppearanceZoom2xToolStripMenuItem != null)
				{
					this._AppearanceZoom2xToolStripMenuItem.MouseMove += value2;
				}
			}
		}

		internal virtual ToolStripMenuItem AppearanceZoom4xToolStripMenuItem
		{
			get
			{
				return this._AppearanceZoom4xToolStripMenuItem;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				MouseEventHandler value2 = new MouseEventHandler(this.AppearanceZoom4xToolStripMenuItem_MouseMove);
				if (this._AppearanceZoom4xToolStripMenuItem != null)
				{
					this._AppearanceZoom4xToolStripMenuItem.MouseMove -= value2;
				}
				this._AppearanceZoom4xToolStripMenuItem = value;
				if (this._AppearanceZoom4xToolStripMenuItem != null)
				{
					this._AppearanceZoom4xToolStripMenuItem.MouseMove += value2;
				}
			}
		}

		internal virtual ToolStripMenuItem AppearanceZoom8xToolStripMenuItem
		{
			get
			{
				return this._AppearanceZoom8xToolStripMenuItem;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				MouseEventHandler value2 = new MouseEventHandler(this.AppearanceZoom8xToolStripMenuItem_MouseMove);
				if (this._AppearanceZoom8xToolStripMenuItem != null)
				{
					this._AppearanceZoom8xToolStripMenuItem.MouseMove -= value2;
				}
				this._AppearanceZoom8xToolStripMenuItem = value;
				if (this._AppearanceZoom8xToolStripMenuItem != null)
				{
					this._AppearanceZoom8xToolStripMenuItem.MouseMove += value2;
				}
			}
		}

		internal virtual ToolStripMenuItem AppearanceSymbolBarToolStripMenuItem
		{
			get
			{
				return this._AppearanceSymbolBarToolStripMenuItem;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				MouseEventHandler value2 = new MouseEventHandler(this.AppearanceSymbolBarToolStripMenuItem_MouseMove);
				EventHandler value3 = new EventHandler(this.AppearanceSymbolBarToolStripMenuItem_Click);
				if (this._AppearanceSymbolBarToolStripMenuItem != null)
				{
					this._AppearanceSymbolBarToolStripMenuItem.MouseMove -= value2;
					this._AppearanceSymbolBarToolStripMenuItem.Click -= value3;
				}
				this._AppearanceSymbolBarToolStripMenuItem = value;
				if (this._AppearanceSymbolBarToolStripMenuItem != null)
				{
					this._AppearanceSymbolBarToolStripMenuItem.MouseMove += value2;
					this._AppearanceSymbolBarToolStripMenuItem.Click += value3;
				}
			}
		}

		internal virtual ToolStripMenuItem AppearanceFieldBarToolStripMenuItem
		{
			get
			{
				return this._AppearanceFieldBarToolStripMenuItem;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				MouseEventHandler value2 = new MouseEventHandler(this.AppearanceFieldBarToolStripMenuItem_MouseMove);
				EventHandler value3 = new EventHandler(this.AppearanceFieldBarToolStripMenuItem_Click);
				if (this._AppearanceFieldBarToolStripMenuItem != null)
				{
					this._AppearanceFieldBarToolStripMenuItem.MouseMove -= value2;
					this._AppearanceFieldBarToolStripMenuItem.Click -= value3;
				}
				this._AppearanceFieldBarToolStripMenuItem = value;
				if (this._AppearanceFieldBarToolStripMenuItem != null)
				{
					this._AppearanceFieldBarToolStripMenuItem.MouseMove += value2;
					this._AppearanceFieldBarToolStripMenuItem.Click += value3;
				}
			}
		}

		internal virtual ToolStripMenuItem AppearancePictureBarToolStripMenuItem
		{
			get
			{
				return this._AppearancePictureBarToolStripMenuItem;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				MouseEventHandler value2 = new MouseEventHandler(this.AppearancePictureBarToolStripMenuItem_MouseMove);
				EventHandler value3 = new EventHandler(this.AppearancePictureBarToolStripMenuItem_Click);
				if (this._AppearancePictureBarToolStripMenuItem != null)
				{
					this._AppearancePictureBarToolStripMenuItem.MouseMove -= value2;
					this._AppearancePictureBarToolStripMenuItem.Click -= value3;
				}
				this._AppearancePictureBarToolStripMenuItem = value;
				if (this._AppearancePictureBarToolStripMenuItem != null)
				{
					this._AppearancePictureBarToolStripMenuItem.MouseMove += value2;
					this._AppearancePictureBarToolStripMenuItem.Click += value3;
				}
			}
		}

		internal virtual ToolStripMenuItem AppearanceFieldPropertiesToolStripMenuItem
		{
			get
			{
				return this._AppearanceFieldPropertiesToolStripMenuItem;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				MouseEventHandler value2 = new MouseEventHandler(this.AppearanceFieldPropertiesToolStripMenuItem_MouseMove);
				EventHandler value3 = new EventHandler(this.FieldPropertiesToolStripMenuItem_Click);
				if (this._AppearanceFieldPropertiesToolStripMenuItem != null)
				{
					this._AppearanceFieldPropertiesToolStripMenuItem.MouseMove -= value2;
					this._AppearanceFieldPropertiesToolStripMenuItem.Click -= value3;
				}
				this._AppearanceFieldPropertiesToolStripMenuItem = value;
				if (this._AppearanceFieldPropertiesToolStripMenuItem != null)
				{
					this._AppearanceFieldPropertiesToolStripMenuItem.MouseMove += value2;
					this._AppearanceFieldPropertiesToolStripMenuItem.Click += value3;
				}
			}
		}

		internal virtual ToolStripMenuItem AppearanceResetToolStripMenuItem
		{
			get
			{
				return this._AppearanceResetToolStripMenuItem;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				MouseEventHandler value2 = new MouseEventHandler(this.AppearanceResetToolStripMenuItem_MouseMove);
				EventHandler value3 = new EventHandler(this.AppearanceResetToolStripMenuItem_Click);
				if (this._AppearanceResetToolStripMenuItem != null)
				{
					this._AppearanceResetToolStripMenuItem.MouseMove -= value2;
					this._AppearanceResetToolStripMenuItem.Click -= value3;
				}
				this._AppearanceResetToolStripMenuItem = value;
				if (this._AppearanceResetToolStripMenuItem != null)
				{
					this._AppearanceResetToolStripMenuItem.MouseMove += value2;
					this._AppearanceResetToolStripMenuItem.Click += value3;
				}
			}
		}

		internal virtual ToolStripMenuItem HelpGenerellToolStripMenuItem
		{
			get
			{
				return this._HelpGenerellToolStripMenuItem;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				MouseEventHandler value2 = new MouseEventHandler(this.HelpGenerellToolStripMenuItem_MouseMove);
				if (this._HelpGenerellToolStripMenuItem != null)
				{
					this._HelpGenerellToolStripMenuItem.MouseMove -= value2;
				}
				this._HelpGenerellToolStripMenuItem = value;
				if (this._HelpGenerellToolStripMenuItem != null)
				{
					this._HelpGenerellToolStripMenuItem.MouseMove += value2;
				}
			}
		}

		internal virtual ToolStripMenuItem HelpContentToolStripMenuItem
		{
			get
			{
				return this._HelpContentToolStripMenuItem;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				MouseEventHandler value2 = new MouseEventHandler(this.HelpContentToolStripMenuItem_MouseMove);
				EventHandler value3 = new EventHandler(this.HelpContentToolStripMenuItem_Click);
				if (this._HelpContentToolStripMenuItem != null)
				{
					this._HelpContentToolStripMenuItem.MouseMove -= value2;
					this._HelpContentToolStripMenuItem.Click -= value3;
				}
				this._HelpContentToolStripMenuItem = value;
				if (this._HelpContentToolStripMenuItem != null)
				{
					this._HelpContentToolStripMenuItem.MouseMove += value2;
					this._HelpContentToolStripMenuItem.Click += value3;
				}
			}
		}

		internal virtual ToolStripMenuItem HelpWebsiteToolStripMenuItem
		{
			get
			{
				return this._HelpWebsiteToolStripMenuItem;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				MouseEventHandler value2 = new MouseEventHandler(this.HelpWebsiteToolStripMenuItem_MouseMove);
				EventHandler value3 = new EventHandler(this.HelpWebsiteToolStripMenuItem_Click);
				if (this._HelpWebsiteToolStripMenuItem != null)
				{
					this._HelpWebsiteToolStripMenuItem.MouseMove -= value2;
					this._HelpWebsiteToolStripMenuItem.Click -= value3;
				}
				this._HelpWebsiteToolStripMenuItem = value;
				if (this._HelpWebsiteToolStripMenuItem != null)
				{
					this._HelpWebsiteToolStripMenuItem.MouseMove += value2;
					this._HelpWebsiteToolStripMenuItem.Click += value3;
				}
			}
		}

		internal virtual ToolStripMenuItem HelpEmailToolStripMenuItem
		{
			get
			{
				return this._HelpEmailToolStripMenuItem;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				MouseEventHandler value2 = new MouseEventHandler(this.HelpEmailToolStripMenuItem_MouseMove);
				EventHandler value3 = new EventHandler(this.HelpEmailToolStripMenuItem_Click);
				if (this._HelpEmailToolStripMenuItem != null)
				{
					this._HelpEmailToolStripMenuItem.MouseMove -= value2;
					this._HelpEmailToolStripMenuItem.Click -= value3;
				}
				this._HelpEmailToolStripMenuItem = value;
				if (this._HelpEmailToolStripMenuItem != null)
				{
					this._HelpEmailToolStripMenuItem.MouseMove += value2;
					this._HelpEmailToolStripMenuItem.Click += value3;
				}
			}
		}

		internal virtual ToolStripMenuItem HelpAboutToolStripMenuItem
		{
			get
			{
				return this._HelpAboutToolStripMenuItem;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				MouseEventHandler value2 = new MouseEventHandler(this.HelpAboutToolStripMenuItem_MouseMove);
				EventHandler value3 = new EventHandler(this.HelpAboutToolStripMenuItem_Click);
				if (this._HelpAboutToolStripMenuItem != null)
				{
					this._HelpAboutToolStripMenuItem.MouseMove -= value2;
					this._HelpAboutToolStripMenuItem.Click -= value3;
				}
				this._HelpAboutToolStripMenuItem = value;
				if (this._HelpAboutToolStripMenuItem != null)
				{
					this._HelpAboutToolStripMenuItem.MouseMove += value2;
					this._HelpAboutToolStripMenuItem.Click += value3;
				}
			}
		}

		internal virtual ToolStripMenuItem ProjectPrintToolStripMenuItem
		{
			get
			{
				return this._ProjectPrintToolStripMenuItem;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				MouseEventHandler value2 = new MouseEventHandler(this.ProjectPrintToolStripMenuItem_MouseMove);
				EventHandler value3 = new EventHandler(this.ProjectPrintToolStripMenuItem_Click);
				if (this._ProjectPrintToolStripMenuItem != null)
				{
					this._ProjectPrintToolStripMenuItem.MouseMove -= value2;
					this._ProjectPrintToolStripMenuItem.Click -= value3;
				}
				this._ProjectPrintToolStripMenuItem = value;
				if (this._ProjectPrintToolStripMenuItem != null)
				{
					this._ProjectPrintToolStripMenuItem.MouseMove += value2;
					this._ProjectPrintToolStripMenuItem.Click += value3;
				}
			}
		}

		internal virtual ToolStripMenuItem TextOnlineToolStripMenuItem
		{
			get
			{
				return this._TextOnlineToolStripMenuItem;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				MouseEventHandler value2 = new MouseEventHandler(this.TextOnlineToolStripMenuItem_MouseMove);
				EventHandler value3 = new EventHandler(this.TextOnlineToolStripMenuItem_Click);
				if (this._TextOnlineToolStripMenuItem != null)
				{
					this._TextOnlineToolStripMenuItem.MouseMove -= value2;
					this._TextOnlineToolStripMenuItem.Click -= value3;
				}
				this._TextOnlineToolStripMenuItem = value;
				if (this._TextOnlineToolStripMenuItem != null)
				{
					this._TextOnlineToolStripMenuItem.MouseMove += value2;
					this._TextOnlineToolStripMenuItem.Click += value3;
				}
			}
		}

		internal virtual ToolStripMenuItem AppearanceToolboxToolStripMenuItem
		{
			get
			{
				return this._AppearanceToolboxToolStripMenuItem;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				MouseEventHandler value2 = new MouseEventHandler(this.AppearanceToolboxToolStripMenuItem_MouseMove);
				EventHandler value3 = new EventHandler(this.AppearanceToolboxToolStripMenuItem_Click);
				if (this._AppearanceToolboxToolStripMenuItem != null)
				{
					this._AppearanceToolboxToolStripMenuItem.MouseMove -= value2;
					this._AppearanceToolboxToolStripMenuItem.Click -= value3;
				}
				this._AppearanceToolboxToolStripMenuItem = value;
				if (this._AppearanceToolboxToolStripMenuItem != null)
				{
					this._AppearanceToolboxToolStripMenuItem.MouseMove += value2;
					this._AppearanceToolboxToolStripMenuItem.Click += value3;
				}
			}
		}

		internal virtual ToolStripMenuItem LayerGenerellToolStripMenuItem
		{
			get
			{
				return this._LayerGenerellToolStripMenuItem;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				MouseEventHandler value2 = new MouseEventHandler(this.LayerGenerellToolStripMenuItem_MouseMove);
				EventHandler value3 = new EventHandler(this.LayerGenerellToolStripMenuItem_DropDownOpening);
				ToolStripItemClickedEventHandler value4 = new ToolStripItemClickedEventHandler(this.LayerGenerellToolStripMenuItem_DropDownItemClicked);
				if (this._LayerGenerellToolStripMenuItem != null)
				{
					this._LayerGenerellToolStripMenuItem.MouseMove -= value2;
					this._LayerGenerellToolStripMenuItem.DropDownOpening -= value3;
					this._LayerGenerellToolStripMenuItem.DropDownItemClicked -= value4;
				}
				this._LayerGenerellToolStripMenuItem = value;
				if (this._LayerGenerellToolStripMenuItem != null)
				{
					this._LayerGenerellToolStripMenuItem.MouseMove += value2;
					this._LayerGenerellToolStripMenuItem.DropDownOpening += value3;
					this._LayerGenerellToolStripMenuItem.DropDownItemClicked += value4;
				}
			}
		}

		internal virtual LanneTecToolStripMenuItem Layer1ToolStripMenuItem
		{
			get
			{
				return this._Layer1ToolStripMenuItem;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				MouseEventHandler value2 = new MouseEventHandler(this.Layer1ToolStripMenuItem_MouseMove);
				if (this._Layer1ToolStripMenuItem != null)
				{
					this._Layer1ToolStripMenuItem.MouseMove -= value2;
				}
				this._Layer1ToolStripMenuItem = value;
				if (this._Layer1ToolStripMenuItem != null)
				{
					this._Layer1ToolStripMenuItem.MouseMove += value2;
				}
			}
		}

		internal virtual LanneTecToolStripMenuItem Layer2ToolStripMenuItem
		{
			get
			{
				return this._Layer2ToolStripMenuItem;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				MouseEventHandler value2 = new MouseEventHandler(this.Layer2ToolStripMenuItem_MouseMove);
				if (this._Layer2ToolStripMenuItem != null)
				{
					this._Layer2ToolStripMenuItem.MouseMove -= value2;
				}
				this._Layer2ToolStripMenuItem = value;
				if (this._Layer2ToolStripMenuItem != null)
				{
					this._Layer2ToolStripMenuItem.MouseMove += value2;
				}
			}
		}

		internal virtual LanneTecToolStripMenuItem Layer3ToolStripMenuItem
		{
			get
			{
				return this._Layer3ToolStripMenuItem;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				MouseEventHandler value2 = new MouseEventHandler(this.Layer3ToolStripMenuItem_MouseMove);
				if (this._Layer3ToolStripMenuItem != null)
				{
					this._Layer3ToolStripMenuItem.MouseMove -= value2;
				}
				this._Layer3ToolStripMenuItem = value;
				if (this._Layer3ToolStripMenuItem != null)
				{
					this._Layer3ToolStripMenuItem.MouseMove += value2;
				}
			}
		}

		internal virtual LanneTecToolStripMenuItem Layer4ToolStripMenuItem
		{
			get
			{
				return this._Layer4ToolStripMenuItem;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				MouseEventHandler value2 = new MouseEventHandler(this.Layer4ToolStripMenuItem_MouseMove);
				if (this._Layer4ToolStripMenuItem != null)
				{
					this._Layer4ToolStripMenuItem.MouseMove -= value2;
				}
				this._Layer4ToolStripMenuItem = value;
				if (this._Layer4ToolStripMenuItem != null)
				{
					this._Layer4ToolStripMenuItem.MouseMove += value2;
				}
			}
		}

		internal virtual LanneTecToolStripMenuItem Layer5ToolStripMenuItem
		{
			get
			{
				return this._Layer5ToolStripMenuItem;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value2 = new EventHandler(this.Layer5ToolStripMenuItem_Click);
				MouseEventHandler value3 = new MouseEventHandler(this.Layer5ToolStripMenuItem_MouseMove);
				if (this._Layer5ToolStripMenuItem != null)
				{
					this._Layer5ToolStripMenuItem.Click -= value2;
					this._Layer5ToolStripMenuItem.MouseMove -= value3;
				}
				this._Layer5ToolStripMenuItem = value;
				if (this._Layer5ToolStripMenuItem != null)
				{
					this._Layer5ToolStripMenuItem.Click += value2;
					this._Layer5ToolStripMenuItem.MouseMove += value3;
				}
			}
		}
	}
}
