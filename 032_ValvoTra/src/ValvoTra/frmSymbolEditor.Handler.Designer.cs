using Microsoft.VisualBasic.CompilerServices;
namespace ValvoTra
{
	public partial class frmSymbolEditor : global::System.Windows.Forms.Form
	{
		internal virtual global::System.Windows.Forms.ToolStripMenuItem CopyToolStripMenuItem
		{
			get
			{
				return _CopyToolStripMenuItem;
			}
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				global::System.EventHandler value2 = CopyToolStripMenuItem_Click;
				var copyToolStripMenuItem = _CopyToolStripMenuItem;
				if (copyToolStripMenuItem != null)
				{
					copyToolStripMenuItem.Click -= value2;
				}
				_CopyToolStripMenuItem = value;
				copyToolStripMenuItem = _CopyToolStripMenuItem;
				if (copyToolStripMenuItem != null)
				{
					copyToolStripMenuItem.Click += value2;
				}
			}
		}

		internal virtual global::System.Windows.Forms.ToolStripMenuItem CutToolStripMenuItem
		{
			get
			{
				return _CutToolStripMenuItem;
			}
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				global::System.EventHandler value2 = CutToolStripMenuItem_Click;
				var cutToolStripMenuItem = _CutToolStripMenuItem;
				if (cutToolStripMenuItem != null)
				{
					cutToolStripMenuItem.Click -= value2;
				}
				_CutToolStripMenuItem = value;
				cutToolStripMenuItem = _CutToolStripMenuItem;
				if (cutToolStripMenuItem != null)
				{
					cutToolStripMenuItem.Click += value2;
				}
			}
		}

		internal virtual global::System.Windows.Forms.ToolStripMenuItem DeleteToolStripMenuItem
		{
			get
			{
				return _DeleteToolStripMenuItem;
			}
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				global::System.EventHandler value2 = DeleteToolStripMenuItem_Click;
				var deleteToolStripMenuItem = _DeleteToolStripMenuItem;
				if (deleteToolStripMenuItem != null)
				{
					deleteToolStripMenuItem.Click -= value2;
				}
				_DeleteToolStripMenuItem = value;
				deleteToolStripMenuItem = _DeleteToolStripMenuItem;
				if (deleteToolStripMenuItem != null)
				{
					deleteToolStripMenuItem.Click += value2;
				}
			}
		}

		internal virtual global::System.Windows.Forms.ToolStripSeparator ToolStripSeparator6
		{
			get
			{
				return _ToolStripSeparator6;
			}
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_ToolStripSeparator6 = value;
			}
		}

		internal virtual global::System.Windows.Forms.ToolStripMenuItem HorizontalToolStripMenuItem
		{
			get
			{
				return _HorizontalToolStripMenuItem;
			}
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				global::System.EventHandler value2 = HorizontalToolStripMenuItem_Click;
				var horizontalToolStripMenuItem = _HorizontalToolStripMenuItem;
				if (horizontalToolStripMenuItem != null)
				{
					horizontalToolStripMenuItem.Click -= value2;
				}
				_HorizontalToolStripMenuItem = value;
				horizontalToolStripMenuItem = _HorizontalToolStripMenuItem;
				if (horizontalToolStripMenuItem != null)
				{
					horizontalToolStripMenuItem.Click += value2;
				}
			}
		}

		internal virtual global::System.Windows.Forms.ToolStripMenuItem VertikalToolStripMenuItem
		{
			get
			{
				return _VertikalToolStripMenuItem;
			}
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				global::System.EventHandler value2 = VertikalToolStripMenuItem_Click;
				var vertikalToolStripMenuItem = _VertikalToolStripMenuItem;
				if (vertikalToolStripMenuItem != null)
				{
					vertikalToolStripMenuItem.Click -= value2;
				}
				_VertikalToolStripMenuItem = value;
				vertikalToolStripMenuItem = _VertikalToolStripMenuItem;
				if (vertikalToolStripMenuItem != null)
				{
					vertikalToolStripMenuItem.Click += value2;
				}
			}
		}

		internal virtual global::System.Windows.Forms.ToolStripSeparator ToolStripSeparator7
		{
			get
			{
				return _ToolStripSeparator7;
			}
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_ToolStripSeparator7 = value;
			}
		}

		internal virtual global::System.Windows.Forms.ToolStripMenuItem RotateToolStripMenuItem
		{
			get
			{
				return _RotateToolStripMenuItem;
			}
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_RotateToolStripMenuItem = value;
			}
		}

		internal virtual global::System.Windows.Forms.ToolStripMenuItem Rotate90
		{
			get
			{
				return _Rotate90;
			}
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				global::System.EventHandler value2 = Rotate90_Click;
				var rotate90 = _Rotate90;
				if (rotate90 != null)
				{
					rotate90.Click -= value2;
				}
				_Rotate90 = value;
				rotate90 = _Rotate90;
				if (rotate90 != null)
				{
					rotate90.Click += value2;
				}
			}
		}

		internal virtual global::System.Windows.Forms.ToolStripMenuItem Rotate180
		{
			get
			{
				return _Rotate180;
			}
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				global::System.EventHandler value2 = Rotate180_Click;
				var rotate180 = _Rotate180;
				if (rotate180 != null)
				{
					rotate180.Click -= value2;
				}
				_Rotate180 = value;
				rotate180 = _Rotate180;
				if (rotate180 != null)
				{
					rotate180.Click += value2;
				}
			}
		}

		internal virtual global::System.Windows.Forms.ToolStripMenuItem Rotate270
		{
			get
			{
				return _Rotate270;
			}
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				global::System.EventHandler value2 = Rotate270_Click;
				var rotate270 = _Rotate270;
				if (rotate270 != null)
				{
					rotate270.Click -= value2;
				}
				_Rotate270 = value;
				rotate270 = _Rotate270;
				if (rotate270 != null)
				{
					rotate270.Click += value2;
				}
			}
		}

		internal virtual global::System.Windows.Forms.Timer tmrSelection
		{
			get
			{
				return _tmrSelection;
			}
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				global::System.EventHandler value2 = tmrSelection_Tick;
				var tmrSelection = _tmrSelection;
				if (tmrSelection != null)
				{
					tmrSelection.Tick -= value2;
				}
				_tmrSelection = value;
				tmrSelection = _tmrSelection;
				if (tmrSelection != null)
				{
					tmrSelection.Tick += value2;
				}
			}
		}

		internal virtual global::System.Windows.Forms.Panel pnlLayout
		{
			get
			{
				return _pnlLayout;
			}
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_pnlLayout = value;
			}
		}

		internal virtual global::System.Windows.Forms.StatusStrip statusBar
		{
			get
			{
				return _statusBar;
			}
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_statusBar = value;
			}
		}

		internal virtual global::System.Windows.Forms.ToolStripStatusLabel lblCursor
		{
			get
			{
				return _lblCursor;
			}
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_lblCursor = value;
			}
		}

		internal virtual global::System.Windows.Forms.ToolStripStatusLabel lblExtension
		{
			get
			{
				return _lblExtension;
			}
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_lblExtension = value;
			}
		}

		internal virtual global::System.Windows.Forms.ToolStripStatusLabel lblSize
		{
			get
			{
				return _lblSize;
			}
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				global::System.EventHandler value2 = lblSize_Click;
				var lblSize = _lblSize;
				if (lblSize != null)
				{
					lblSize.Click -= value2;
				}
				_lblSize = value;
				lblSize = _lblSize;
				if (lblSize != null)
				{
					lblSize.Click += value2;
				}
			}
		}

		internal virtual global::System.Windows.Forms.ToolStripButton tlbZoom8X
		{
			get
			{
				return _tlbZoom8X;
			}
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				global::System.EventHandler value2 = tlbZoom8X_Click;
				var tlbZoom8X = _tlbZoom8X;
				if (tlbZoom8X != null)
				{
					tlbZoom8X.Click -= value2;
				}
				_tlbZoom8X = value;
				tlbZoom8X = _tlbZoom8X;
				if (tlbZoom8X != null)
				{
					tlbZoom8X.Click += value2;
				}
			}
		}

		internal virtual global::System.Windows.Forms.ToolStripButton tlbZoom16X
		{
			get
			{
				return _tlbZoom16X;
			}
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				global::System.EventHandler value2 = tlbZoom16X_Click;
				var tlbZoom16X = _tlbZoom16X;
				if (tlbZoom16X != null)
				{
					tlbZoom16X.Click -= value2;
				}
				_tlbZoom16X = value;
				tlbZoom16X = _tlbZoom16X;
				if (tlbZoom16X != null)
				{
					tlbZoom16X.Click += value2;
				}
			}
		}

		internal virtual global::System.Windows.Forms.ToolStripButton tlbSave
		{
			get
			{
				return _tlbSave;
			}
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				global::System.EventHandler value2 = tlbSave_Click;
				var tlbSave = _tlbSave;
				if (tlbSave != null)
				{
					tlbSave.Click -= value2;
				}
				_tlbSave = value;
				tlbSave = _tlbSave;
				if (tlbSave != null)
				{
					tlbSave.Click += value2;
				}
			}
		}

		internal virtual global::System.Windows.Forms.ToolStripButton tlbChangeSize
		{
			get
			{
				return _tlbChangeSize;
			}
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				global::System.EventHandler value2 = tlbChangeSize_Click;
				var tlbChangeSize = _tlbChangeSize;
				if (tlbChangeSize != null)
				{
					tlbChangeSize.Click -= value2;
				}
				_tlbChangeSize = value;
				tlbChangeSize = _tlbChangeSize;
				if (tlbChangeSize != null)
				{
					tlbChangeSize.Click += value2;
				}
			}
		}

		internal virtual global::System.Windows.Forms.ToolStripSeparator ToolStripSeparator9
		{
			get
			{
				return _ToolStripSeparator9;
			}
			[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				_ToolStripSeparator9 = value;
			}
		}

		private void frmSymbolEditor_FormClosing(object sender, global::System.Windows.Forms.FormClosingEventArgs e)
		{
			GlobalFile.SaveFormState(this, "");
			if (_changeFlag)
			{
				frmSaveDialog frmSaveDialog = null;
				try
				{
					frmSaveDialog = new frmSaveDialog(GlobalFile.glbProject.Path, 2);
					global::Microsoft.VisualBasic.MsgBoxResult msgBoxResult = (global::Microsoft.VisualBasic.MsgBoxResult)frmSaveDialog.ShowDialog();
					if (msgBoxResult == global::Microsoft.VisualBasic.MsgBoxResult.Yes)
					{
						SaveImage();
						DialogResult = global::System.Windows.Forms.DialogResult.OK;
					}
					else if (msgBoxResult == global::Microsoft.VisualBasic.MsgBoxResult.Cancel)
					{
						e.Cancel = true;
					}
				}
				catch (global::System.Exception ex)
				{
					ProjectData.SetProjectError((global::System.Exception)ex);
					global::System.Exception ex2 = ex;
					global::Microsoft.VisualBasic.Interaction.MsgBox(ex2.ToString(), global::Microsoft.VisualBasic.MsgBoxStyle.OkOnly);
					GlobalFile.WriteToErrorLog(ex2.ToString());
					ProjectData.ClearProjectError();
				}
				finally
				{
					if (frmSaveDialog != null)
					{
						((global::System.IDisposable)frmSaveDialog).Dispose();
						frmSaveDialog = null;
					}
				}
			}
			else if (_savedFlag)
			{
				DialogResult = global::System.Windows.Forms.DialogResult.OK;
			}
		}

		private void frmSymbolEditor_HelpRequested(object sender, global::System.Windows.Forms.HelpEventArgs hlpevent)
		{
			GlobalFile.CallHelp(this, 4120);
		}

		private void frmSymbolEditor_Load(object sender, global::System.EventArgs e)
		{
			GlobalFile.LoadFormState(this, "");
			lblCursor.Text = "-/-";
			Text = GlobalFile.Language.GetString(Text);
			global::System.Windows.Forms.Form form = this;
			form.Text = Text + " - " + GlobalFile.Language.GetString("*symbGroup") + " " + _gr;
			string text = _groupName;
			if (text != null && global::Microsoft.VisualBasic.CompilerServices.Operators.CompareString(text, string.Empty, TextCompare: false) != 0)
			{
				Text = Text + " (" + _groupName.Trim() + ")";
			}
			form = this;
			form.Text = Text + ", " + GlobalFile.Language.GetString("*symbNr") + " " + _nr;
			if (_symbol != null)
			{
				global::ValvoTra.DoubleBufferedPanel pnlSymbol = this.pnlSymbol;
				pnlSymbol.SetImage(_symbol);
				pnlSymbol.BorderStyle = global::System.Windows.Forms.BorderStyle.None;
				global::System.Drawing.Size size = pnlLayout.ClientSize;
				double width = size.Width;
				pnlSymbol.Left = checked((int)global::System.Math.Round(width / 2.0 - this.pnlSymbol.Width / 2.0));
				size = pnlLayout.ClientSize;
				double height = size.Height;
				pnlSymbol.Top = checked((int)global::System.Math.Round(height / 2.0 - this.pnlSymbol.Height / 2.0));
			}
			foreach (global::System.Windows.Forms.Control item in this.Controls)
			{
				item.Text = GlobalFile.Language.GetString(item.Text);
				foreach (global::System.Windows.Forms.Control item2 in item.Controls)
				{
					item2.Text = GlobalFile.Language.GetString(item2.Text);
				}
			}
			foreach (global::System.Windows.Forms.ToolStripItem item3 in SelectionMenu.Items)
			{
				item3.Text = GlobalFile.Language.GetString(item3.Text);
				if (item3 is global::System.Windows.Forms.ToolStripMenuItem)
				{
					foreach (global::System.Windows.Forms.ToolStripItem dropDownItem in ((global::System.Windows.Forms.ToolStripMenuItem)(object)item3).DropDownItems)
					{
						dropDownItem.Text = GlobalFile.Language.GetString(dropDownItem.Text);
					}
				}
			}
			foreach (global::System.Windows.Forms.ToolStripItem item4 in ImageMenu.Items)
			{
				item4.Text = GlobalFile.Language.GetString(item4.Text);
			}
			foreach (global::System.Windows.Forms.ToolStripItem item5 in tlsPaintingTools.Items)
			{
				if (item5 is global::System.Windows.Forms.ToolStripButton)
				{
					((global::System.Windows.Forms.ToolStripButton)(object)item5).ToolTipText = GlobalFile.Language.GetString(((global::System.Windows.Forms.ToolStripButton)(object)item5).ToolTipText);
				}
			}
			global::System.Drawing.Text.InstalledFontCollection installedFontCollection = new global::System.Drawing.Text.InstalledFontCollection();
			global::System.Drawing.FontFamily[] families = installedFontCollection.Families;
			foreach (global::System.Drawing.FontFamily fontFamily in families)
			{
				cmbFont.Items.Add(fontFamily.Name);
			}
			installedFontCollection = null;
			if (cmbFont.Items.Count > 0)
			{
				cmbFont.SelectedIndex = 0;
			}
			InitComboBoxes();
			tlbPen.Checked = true;
			_selectedTool = LanneTecPaint.PaintItem.Pen;
			_lastSelectedTool = LanneTecPaint.PaintItem.Pen;
			LoadPaintingToolSettings(LanneTecPaint.PaintItem.Pen);
			if (!tlbZoom2X.Checked || tlbZoom4X.Checked)
			{
				tlbZoomNone.Checked = true;
			}
			global::System.IntPtr handle = ModApi.LoadCursorFromFile(global::System.IO.Path.Combine(GlobalFile.SysPath, "Cursors\\LanneTecPaint_Pen.cur"));
			if (handle != global::System.IntPtr.Zero)
			{
				_cursor = new global::System.Windows.Forms.Cursor(handle);
			}
		}

		private void frmSymbolEditor_Resize(object sender, global::System.EventArgs e)
		{
			global::ValvoTra.DoubleBufferedPanel doubleBufferedPanel = this.pnlSymbol;
			global::ValvoTra.DoubleBufferedPanel doubleBufferedPanel2 = doubleBufferedPanel;
			global::System.Drawing.Size size = pnlLayout.ClientSize;
			double width = size.Width;
			doubleBufferedPanel2.Left = checked((int)global::System.Math.Round(width / 2.0 - this.pnlSymbol.Width / 2.0));
			global::ValvoTra.DoubleBufferedPanel doubleBufferedPanel3 = doubleBufferedPanel;
			size = pnlLayout.ClientSize;
			double height = size.Height;
			doubleBufferedPanel3.Top = checked((int)global::System.Math.Round(height / 2.0 - this.pnlSymbol.Height / 2.0));
			if (doubleBufferedPanel.Left < 0)
			{
				doubleBufferedPanel.Left = 0;
			}
			if (doubleBufferedPanel.Top < 0)
			{
				doubleBufferedPanel.Top = 0;
			}
		}

		private void pnlSymbol_MouseEnter(object sender, global::System.EventArgs e)
		{
			pnlSymbol.Cursor = _cursor;
		}

		private void nudLineWidth_ValueChanged(object sender, global::System.EventArgs e)
		{
			if (_selectedTool == LanneTecPaint.PaintItem.Rubber)
			{
				_cursor = GetRubberCursor(global::System.Convert.ToInt32(nudLineWidth.Value), lblSecondaryColor.BackColor);
			}
			else if (_selectedTool == LanneTecPaint.PaintItem.Polygon)
			{
				finishPolygon();
			}
		}

		private void tlbUndo_Click(object sender, global::System.EventArgs e)
		{
			PopFromUndoStack(true);
			pnlSymbol.Invalidate();
			_changeFlag = true;
		}

		private void tlbRedo_Click(object sender, global::System.EventArgs e)
		{
			PopFromRedoStack();
			pnlSymbol.Invalidate();
			_changeFlag = true;
		}

		private void tlbDiscard_Click(object sender, global::System.EventArgs e)
		{
			if (global::Microsoft.VisualBasic.Interaction.MsgBox(GlobalFile.Language.GetString("*LanneTecPaint_Discard") + "?", global::Microsoft.VisualBasic.MsgBoxStyle.Question | global::Microsoft.VisualBasic.MsgBoxStyle.YesNo) != global::Microsoft.VisualBasic.MsgBoxResult.Yes)
			{
				return;
			}
			try
			{
				_symbol.Dispose();
				_imgGraphics.Dispose();
				_symbol = new global::System.Drawing.Bitmap(_backupSymbol);
				_imgGraphics = global::System.Drawing.Graphics.FromImage(_symbol);
				pnlSymbol.SetImage(_symbol);
				pnlSymbol.Invalidate();
				if (checked(_symbol.Width * _zoomfactor) != pnlSymbol.Width)
				{
					pnlSymbol.Width = checked(_symbol.Width * _zoomfactor);
				}
				if (checked(_symbol.Height * _zoomfactor) != pnlSymbol.Height)
				{
					pnlSymbol.Height = checked(_symbol.Height * _zoomfactor);
				}
				lblSize.Text = global::Microsoft.VisualBasic.CompilerServices.Conversions.ToString(_symbol.Width) + "x" + global::Microsoft.VisualBasic.CompilerServices.Conversions.ToString(_symbol.Height);
				_UndoStack.Clear();
				_RedoStack.Clear();
				_undoCount = 0;
				tlbUndo.Enabled = false;
				tlbRedo.Enabled = false;
				string path = global::System.IO.Path.Combine(GlobalFile.glbProject.Path, "PaintUndoRedo");
				if (global::System.IO.Directory.Exists(path))
				{
					global::System.IO.Directory.Delete(path, recursive: true);
				}
				_changeFlag = false;
				if (_Selection != null)
				{
					pnlSymbol.Controls.Remove(_Selection);
					_Selection = null;
					_FirstSelectionMove = true;
				}
			}
			catch (global::System.Exception ex)
			{
				ProjectData.SetProjectError((global::System.Exception)ex);
				global::System.Exception ex2 = ex;
				GlobalFile.WriteToErrorLog(ex2.ToString());
				ProjectData.ClearProjectError();
			}
		}

		private void tlbSave_Click(object sender, global::System.EventArgs e)
		{
			if (_changeFlag)
			{
				SaveImage();
				_savedFlag = true;
				_changeFlag = false;
			}
		}

		private void lblSize_Click(object sender, global::System.EventArgs e)
		{
			ResizeSymbol();
		}

		private void tlbChangeSize_Click(object sender, global::System.EventArgs e)
		{
			ResizeSymbol();
		}

		private void tlbPen_Click(object sender, global::System.EventArgs e)
		{
			SetToolboxItemUnchecked();
			if (_selectedTool == LanneTecPaint.PaintItem.Polygon)
			{
				finishPolygon();
			}
			if (_Selection != null)
			{
				EndSelectionMode(true);
			}
			if (_selectedTool == LanneTecPaint.PaintItem.Text)
			{
				EndTextMode(true);
			}
			if (_selectedTool != LanneTecPaint.PaintItem.Pen)
			{
				SavePaintingToolSettings(_selectedTool);
				LoadPaintingToolSettings(LanneTecPaint.PaintItem.Pen);
			}
			if (_selectedTool == LanneTecPaint.PaintItem.Text)
			{
				SetTextMode(false);
			}
			tlbPen.Checked = true;
			_selectedTool = LanneTecPaint.PaintItem.Pen;
			_lastSelectedTool = LanneTecPaint.PaintItem.Pen;
			global::System.IntPtr handle = ModApi.LoadCursorFromFile(global::System.IO.Path.Combine(GlobalFile.SysPath, "Cursors\\LanneTecPaint_Pen.cur"));
			if (handle != global::System.IntPtr.Zero)
			{
				_cursor = new global::System.Windows.Forms.Cursor(handle);
			}
			if (!grpPenSize.Enabled)
			{
				grpPenSize.Enabled = true;
			}
			if (grpBorderFilling.Enabled)
			{
				grpBorderFilling.Enabled = false;
			}
			if (grpColorGradient.Enabled)
			{
				grpColorGradient.Enabled = false;
			}
			if (grpFont.Enabled)
			{
				grpFont.Enabled = false;
			}
		}

		private void tlbRectangleSelect_Click(object sender, global::System.EventArgs e)
		{
			SetToolboxItemUnchecked();
			if (_selectedTool == LanneTecPaint.PaintItem.Polygon)
			{
				finishPolygon();
			}
			if (_Selection != null)
			{
				EndSelectionMode(true);
			}
			if (_selectedTool == LanneTecPaint.PaintItem.Text)
			{
				EndTextMode(true);
			}
			if (_selectedTool != LanneTecPaint.PaintItem.RectangleSelect)
			{
				SavePaintingToolSettings(_selectedTool);
				LoadPaintingToolSettings(LanneTecPaint.PaintItem.RectangleSelect);
			}
			if (_selectedTool == LanneTecPaint.PaintItem.Text)
			{
				SetTextMode(false);
			}
			tlbRectangleSelect.Checked = true;
			_selectedTool = LanneTecPaint.PaintItem.RectangleSelect;
			_cursor = GetCrossCursor();
			if (grpPenSize.Enabled)
			{
				grpPenSize.Enabled = false;
			}
			if (grpBorderFilling.Enabled)
			{
				grpBorderFilling.Enabled = false;
			}
			if (grpColorGradient.Enabled)
			{
				grpColorGradient.Enabled = false;
			}
			if (grpFont.Enabled)
			{
				grpFont.Enabled = false;
			}
		}

		private void tlbFreeHandSelect_Click(object sender, global::System.EventArgs e)
		{
			SetToolboxItemUnchecked();
			if (_selectedTool == LanneTecPaint.PaintItem.Polygon)
			{
				finishPolygon();
			}
			if (_Selection != null)
			{
				EndSelectionMode(true);
			}
			if (_selectedTool == LanneTecPaint.PaintItem.Text)
			{
				EndTextMode(true);
			}
			if (_selectedTool != LanneTecPaint.PaintItem.FreeHandSelect)
			{
				SavePaintingToolSettings(_selectedTool);
				LoadPaintingToolSettings(LanneTecPaint.PaintItem.FreeHandSelect);
			}
			if (_selectedTool == LanneTecPaint.PaintItem.Text)
			{
				SetTextMode(false);
			}
			tlbFreeHandSelect.Checked = true;
			_selectedTool = LanneTecPaint.PaintItem.FreeHandSelect;
			_cursor = GetCrossCursor();
			if (grpPenSize.Enabled)
			{
				grpPenSize.Enabled = false;
			}
			if (grpBorderFilling.Enabled)
			{
				grpBorderFilling.Enabled = false;
			}
			if (grpColorGradient.Enabled)
			{
				grpColorGradient.Enabled = false;
			}
			if (grpFont.Enabled)
			{
				grpFont.Enabled = false;
			}
		}

		private void tlbLine_Click(object sender, global::System.EventArgs e)
		{
			SetToolboxItemUnchecked();
			if (_selectedTool == LanneTecPaint.PaintItem.Polygon)
			{
				finishPolygon();
			}
			if (_Selection != null)
			{
				EndSelectionMode(true);
			}
			if (_selectedTool == LanneTecPaint.PaintItem.Text)
			{
				EndTextMode(true);
			}
			if (_selectedTool != LanneTecPaint.PaintItem.Line)
			{
				SavePaintingToolSettings(_selectedTool);
				LoadPaintingToolSettings(LanneTecPaint.PaintItem.Line);
			}
			if (_selectedTool == LanneTecPaint.PaintItem.Text)
			{
				SetTextMode(false);
			}
			tlbLine.Checked = true;
			_selectedTool = LanneTecPaint.PaintItem.Line;
			_lastSelectedTool = LanneTecPaint.PaintItem.Line;
			_cursor = GetCrossCursor();
			if (!grpPenSize.Enabled)
			{
				grpPenSize.Enabled = true;
			}
			if (grpBorderFilling.Enabled)
			{
				grpBorderFilling.Enabled = false;
			}
			if (grpColorGradient.Enabled)
			{
				grpColorGradient.Enabled = false;
			}
			if (grpFont.Enabled)
			{
				grpFont.Enabled = false;
			}
		}

		private void tlbRectangle_Click(object sender, global::System.EventArgs e)
		{
			SetToolboxItemUnchecked();
			if (_selectedTool == LanneTecPaint.PaintItem.Polygon)
			{
				finishPolygon();
			}
			if (_Selection != null)
			{
				EndSelectionMode(true);
			}
			if (_selectedTool == LanneTecPaint.PaintItem.Text)
			{
				EndTextMode(true);
			}
			if (_selectedTool != LanneTecPaint.PaintItem.Rectangle)
			{
				SavePaintingToolSettings(_selectedTool);
				LoadPaintingToolSettings(LanneTecPaint.PaintItem.Rectangle);
			}
			if (_selectedTool == LanneTecPaint.PaintItem.Text)
			{
				SetTextMode(false);
			}
			tlbRectangle.Checked = true;
			_selectedTool = LanneTecPaint.PaintItem.Rectangle;
			_lastSelectedTool = LanneTecPaint.PaintItem.Rectangle;
			_cursor = GetCrossCursor();
			if (!grpPenSize.Enabled)
			{
				grpPenSize.Enabled = true;
			}
			if (!grpBorderFilling.Enabled)
			{
				grpBorderFilling.Enabled = true;
			}
			if (!grpColorGradient.Enabled)
			{
				grpColorGradient.Enabled = true;
			}
			if (grpFont.Enabled)
			{
				grpFont.Enabled = false;
			}
		}

		private void tlbEllipse_Click(object sender, global::System.EventArgs e)
		{
			SetToolboxItemUnchecked();
			if (_selectedTool == LanneTecPaint.PaintItem.Polygon)
			{
				finishPolygon();
			}
			if (_Selection != null)
			{
				EndSelectionMode(true);
			}
			if (_selectedTool == LanneTecPaint.PaintItem.Text)
			{
				EndTextMode(true);
			}
			if (_selectedTool != LanneTecPaint.PaintItem.Ellipse)
			{
				SavePaintingToolSettings(_selectedTool);
				LoadPaintingToolSettings(LanneTecPaint.PaintItem.Ellipse);
			}
			if (_selectedTool == LanneTecPaint.PaintItem.Text)
			{
				SetTextMode(false);
			}
			tlbEllipse.Checked = true;
			_selectedTool = LanneTecPaint.PaintItem.Ellipse;
			_lastSelectedTool = LanneTecPaint.PaintItem.Ellipse;
			_cursor = GetCrossCursor();
			if (!grpPenSize.Enabled)
			{
				grpPenSize.Enabled = true;
			}
			if (!grpBorderFilling.Enabled)
			{
				grpBorderFilling.Enabled = true;
			}
			if (!grpColorGradient.Enabled)
			{
				grpColorGradient.Enabled = true;
			}
			if (grpFont.Enabled)
			{
				grpFont.Enabled = false;
			}
		}
	}
}
