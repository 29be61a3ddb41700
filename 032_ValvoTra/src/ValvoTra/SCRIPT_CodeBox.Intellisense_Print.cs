/*
 * Drives SCRIPT_CodeBox's line-number sidebar, its two completion lists, the find dialogs,
 * recoloring and printing, all working on the inner rich text editor RTF. ListBox1 completes the
 * part of LetzerBefehl after its first dot. ListBox2 is a virtual list backed by
 * GlobalFile.h_GlobalNames, and the name picked from it is inserted by putting it on the
 * clipboard, pasting, then restoring the earlier clipboard text. Printing runs through a preview
 * dialog whose print button is swapped, on first show, for one that asks for a printer first. Each
 * page is rendered by the native control through EM_FORMATRANGE, and CheckPrint carries the next
 * character offset from one page to the next.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using Microsoft.VisualBasic;

namespace ValvoTra
{

	public partial class SCRIPT_CodeBox : System.Windows.Forms.UserControl
	{

		/// <summary>
		/// Native character range placed inside FORMATRANGE; cpMin and cpMax are character offsets
		/// into the editor text. The struct is marshaled by its field order, so that order must not
		/// change.
		/// </summary>
		private struct CHARRANGE
		{
			public int cpMin;
			public int cpMax;
		}

		/// <summary>
		/// Native rectangle for the printable and page areas, filled by PrintC with bounds scaled
		/// by AnInch; the Left, Top, Right, Bottom order is the layout the native side reads.
		/// </summary>
		private struct RECT
		{
            public int Left;
            public int Top;
            public int Right;
            public int Bottom;
		}

		/// <summary>
		/// Parameter block for EM_FORMATRANGE. PrintC copies it into unmanaged memory with
		/// Marshal.StructureToPtr, so its members must keep this order and these types.
		/// </summary>
		private struct FORMATRANGE
		{
            public System.IntPtr hdc;
            public System.IntPtr hdcTarget; //IntPtr to HDC to format for
            public RECT rc;
            public RECT rcPage;
            public CHARRANGE chrg;
		}

        public enum LinePosition : byte
		{
            LinePosition_End = 0,
            LinePosition_Front = 1
		}

		/// <summary>
		/// Completion context, held as an int in m_Intellisensemode; Listbox2_Gewählt checks
		/// Var_Zuweisung and Var to decide what follows an inserted name.
		/// </summary>
		private enum IntellisenseMode : int
		{
			Nix = 0,
			CALROZO = 1,
			VDF = 2,
			DEBUG = 3,
			Var = 4,
			Var_Zuweisung = 5,
			system = 6
		}

		/// <summary>
		/// Paints one visible row number after another from the top of the sidebar until the panel
		/// height is used up, and resizes the panel on each call to fit the widest number that
		/// could appear.
		/// </summary>
		private void DrawLineNumber(System.Drawing.Graphics g, int LineNumber)
		{
			float DistanceFromTop = 0f;
			const int iPic = 1;
            int LineCount = modRTF_Net.get_LineCount(RTF);

			// The argument is raised by one before drawing, so passing 0 prints "1" in the top
			// row.
			LineNumber += iPic;

			g.Clear(m_Sidebar_BackGroundColor);
            // letzterZoom caches the last zoom, so the font is rebuilt only when the zoom changes. The
            // width is recomputed on every draw.
            if (letzterZoom != RTF.ZoomFactor)
            {
                letzterZoom = RTF.ZoomFactor;
                Panel_LineNumbers.Font = new System.Drawing.Font(RTF.Font.Name, RTF.Font.Size * RTF.ZoomFactor, System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Italic);
            }
            {
                var displayRect =  Panel_LineNumbers.DisplayRectangle;
                // Width is sized for the last number the panel could show: with a 300 px panel, a
                // 15 px font and LineNumber 41, this gives 300 / 15 + 41 = 61, and the panel
                // becomes the measured width of "61" plus 6 px.
                int iPicCount = displayRect.Height / Panel_LineNumbers.Font.Height + LineNumber;
                var textSize = MeasureString(iPicCount.ToString(), Panel_LineNumbers.Font.Name, Panel_LineNumbers.Font.Size);
                int width = (int)Math.Round(textSize.Width + 6f);
                Panel_LineNumbers.Width = width;
            }

			while (true)
			{
				{
					// Rows past the last line are left blank, but the loop still steps down until
					// the panel is full, so no stale numbers stay visible after the Clear above.
					if (LineNumber <= LineCount)
						g.DrawString(LineNumber.ToString(), Panel_LineNumbers.Font, m_Sidebar_Brush, 3f, DistanceFromTop);
				}
				LineNumber += 1;
				DistanceFromTop += Panel_LineNumbers.Font.Height;

				// At zoom exactly 1 or between 1.001 and 1.2, each step is 0.2 px shorter than the
				// font height, so with a 15 px font the rows fall at 0, 14.8, 29.6 and so on.
				// Other zoom levels step by the full font height.
				float zoom = RTF.ZoomFactor;
				if (zoom >= 0.2f && zoom <= 0.999f) { 
					// Do nothing
				}
				else if (zoom == 1f) { 
                    DistanceFromTop += -0.2f;
				}
				else if (zoom >= 1.001f && zoom <= 1.2f) { 
					DistanceFromTop += -0.2f;
				}

                // The check comes after the step, so a row whose top lies exactly on the panel
                // height is still drawn; the next one is not.
                if (DistanceFromTop > Panel_LineNumbers.DisplayRectangle.Height)
                    break;
			}
		}

		/// <summary>
		/// Returns false when the clipboard offers any of the listed non-text formats and true
		/// otherwise. Because the operator is | rather than ||, every format is queried even after
		/// a match.
		/// </summary>
		private bool IsPastedText()
		{
			bool returnValue = false;
			if (System.Windows.Forms.Clipboard.GetDataObject().GetDataPresent(System.Windows.Forms.DataFormats.Bitmap, false) | System.Windows.Forms.Clipboard.GetDataObject().GetDataPresent(System.Windows.Forms.DataFormats.Dib, false) | System.Windows.Forms.Clipboard.GetDataObject().GetDataPresent(System.Windows.Forms.DataFormats.Dif, false) | System.Windows.Forms.Clipboard.GetDataObject().GetDataPresent(System.Windows.Forms.DataFormats.EnhancedMetafile, false) | System.Windows.Forms.Clipboard.GetDataObject().GetDataPresent(System.Windows.Forms.DataFormats.FileDrop, false) | System.Windows.Forms.Clipboard.GetDataObject().GetDataPresent(System.Windows.Forms.DataFormats.MetafilePict, false) | System.Windows.Forms.Clipboard.GetDataObject().GetDataPresent(System.Windows.Forms.DataFormats.Palette, false) | System.Windows.Forms.Clipboard.GetDataObject().GetDataPresent(System.Windows.Forms.DataFormats.PenData, false) | System.Windows.Forms.Clipboard.GetDataObject().GetDataPresent(System.Windows.Forms.DataFormats.Riff, false) | System.Windows.Forms.Clipboard.GetDataObject().GetDataPresent(System.Windows.Forms.DataFormats.Serializable, false) | System.Windows.Forms.Clipboard.GetDataObject().GetDataPresent(System.Windows.Forms.DataFormats.SymbolicLink, false) | System.Windows.Forms.Clipboard.GetDataObject().GetDataPresent(System.Windows.Forms.DataFormats.Tiff, false) | System.Windows.Forms.Clipboard.GetDataObject().GetDataPresent(System.Windows.Forms.DataFormats.WaveAudio, false))
				returnValue = false;
			else
				returnValue = true;
			return returnValue;
		}

		/// <summary>
		/// Recolors the whole text, whatever the argument says.
		/// </summary>
		private void ParsePastedText(bool UpdatePositionVariables)
		{
			m_ColorRTB.RecolorEntireText();
		}

		/// <summary>
		/// Replays the Enter branch of ListBox1_KeyPress, so a double-click inserts the selected
		/// completion exactly as Enter would.
		/// </summary>
		private void ListBox1_DoubleClick(System.Object sender, System.EventArgs e)
		{
            try
            {
				ListBox1_KeyPress(null, new System.Windows.Forms.KeyPressEventArgs(ControlChars.Cr));
			}
			catch (Exception ex)
			{
			}
		}

		/// <summary>
		/// Opens a new non-modal find window on each call, tied to this control through
		/// OwnerCodeBox.
		/// </summary>
		public void ShowFindDialog()
		{
            var findForm = new SCRIPT_FRM_FindReplace();
			// With HideSelection off, the editor keeps showing its selection while the find window
			// has focus, so found text stays visible.
			RTF.HideSelection = false;
			var p_SCRIPT_Find = findForm;
			p_SCRIPT_Find.TopMost = true;
            p_SCRIPT_Find.DialogType = SCRIPT_FRM_FindReplace.DialogTypeValue.Find;
            p_SCRIPT_Find.OwnerCodeBox = this;

            p_SCRIPT_Find.Show();
			p_SCRIPT_Find.txtFind.Focus();
		    p_SCRIPT_Find = null;
		}

		/// <summary>
		/// Same as ShowFindDialog, but opens the dialog in Replace mode and focuses txtFindWhat
		/// instead of txtFind.
		/// </summary>
		public void ShowFindReplaceDialog()
		{
            var findForm = new SCRIPT_FRM_FindReplace();
			RTF.HideSelection = false;
			var p_SCRIPT_Find = findForm;
			p_SCRIPT_Find.TopMost = true;
            p_SCRIPT_Find.DialogType = SCRIPT_FRM_FindReplace.DialogTypeValue.Replace;
            p_SCRIPT_Find.OwnerCodeBox = this;

            p_SCRIPT_Find.Show();
			p_SCRIPT_Find.txtFindWhat.Focus();

		    p_SCRIPT_Find = null;
		}

		/// <summary>
		/// Hidden from the designer; assignments are ignored, and reads return the UserControl's
		/// base value. ForeColor, BackColor and BackgroundImage below behave the same way.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override System.Drawing.Font Font
		{
            get
            {
                return base.Font;
            }
            set
            {
            }
		}

		[System.ComponentModel.Browsable(false)]
		public override System.Drawing.Color ForeColor
		{
            get
            {
                return base.ForeColor;
            }
            set
            {
            }
		}

		[System.ComponentModel.Browsable(false)]
		public override System.Drawing.Color BackColor
		{
            get
            {
                return base.BackColor;
            }
            set
            {
            }
		}

		[System.ComponentModel.Browsable(false)]
		public override System.Drawing.Image BackgroundImage
		{
            get
            {
                return base.BackgroundImage;
            }
            set
            {
            }
		}

		[System.ComponentModel.Browsable(false)]
		public string SelectedText
		{
            get
            {
                return RTF.SelectedText;
            }
            set
            {
                RTF.SelectedText = value;
            }
		}

		[System.ComponentModel.Browsable(false)]
		public string SelectedRTF
		{
            get
            {
                return RTF.SelectedRtf;
            }
            set
            {
                // In das leere Feld als ganzes RTF: Monos RichTextBox scheitert dort an der Auswahl.
                if (RTF.TextLength == 0)
                    RTF.Rtf = value;
                else
                    RTF.SelectedRtf = value;
            }
		}

		/// <summary>
		/// Inserts the name chosen in ListBox2 at the editor caret. One call is skipped and
		/// ÜberF11_Flag is cleared when that flag is set.
		/// </summary>
		private void Listbox2_Gewählt()
		{
			RTF.Focus();
			if (ÜberF11_Flag)
			{
				ÜberF11_Flag = false;
				return;
			}
			string AuswahlZeile = "";
			if (ListBox2.SelectedIndices.Count == 0)
				return;
			int LIndex = ListBox2.SelectedIndices[0];
			GlobalFile.h_GlobalNames_Entry h_Element;
			// The virtual list index is used directly as an index into GlobalFile.h_GlobalNames,
			// the same mapping ListBox2_RetrieveVirtualItem uses when it fills rows.
			var hElement = GlobalFile.h_GlobalNames.GetByIndex(LIndex);
			h_Element = hElement == null ? default : (GlobalFile.h_GlobalNames_Entry)(hElement);
			AuswahlZeile = h_Element.Name;
			LetzerBefehl = "";
			// Anything from the invisible-marker string on is cut off, and the rest is trimmed, so
			// only the visible name is inserted.
			if (Strings.InStr(AuswahlZeile, GlobalFile.glb_Script_GlobalNamen_Invisible, Microsoft.VisualBasic.CompareMethod.Binary) > 0)
				AuswahlZeile = Strings.Left(AuswahlZeile, Strings.InStr(AuswahlZeile, GlobalFile.glb_Script_GlobalNamen_Invisible, Microsoft.VisualBasic.CompareMethod.Binary) - 1).Trim();
			// Var_Zuweisung appends the suffix and " = ", Var appends the suffix and a space, and
			// every other mode appends only the suffix.
			if (m_Intellisensemode == (int)IntellisenseMode.Var_Zuweisung)
				AuswahlZeile += GlobalFile.glb_Script_GlobalNamen_Suffix + " = ";
			else if (m_Intellisensemode == (int)IntellisenseMode.Var)
				AuswahlZeile += GlobalFile.glb_Script_GlobalNamen_Suffix + " ";
			else
				AuswahlZeile += GlobalFile.glb_Script_GlobalNamen_Suffix;

			OldTime = DateTime.Now.Ticks;
			// RTrim then removes the trailing blanks just added, so in Var_Zuweisung the text ends
			// in " =".
			AuswahlZeile = Strings.RTrim(AuswahlZeile);
			// The user's clipboard text is saved here and put back after the paste. When it was
			// empty it is not restored, and the inserted name stays on the clipboard.
			string Clpbrd = System.Windows.Forms.Clipboard.GetText();

			if (AuswahlZeile.Length > 0)
				System.Windows.Forms.Clipboard.SetText(AuswahlZeile);
			RTF.Paste(System.Windows.Forms.DataFormats.GetFormat(System.Windows.Forms.DataFormats.Text));
			if (Clpbrd.Length > 0)
				System.Windows.Forms.Clipboard.SetText(Clpbrd);

			Refresh();

		}

		/// <summary>
		/// Recolors everything, then moves the caret to the start of the line that was first
		/// visible, so the view comes back to where it was.
		/// </summary>
		public void RecolorCode()
		{
			var v_selstart = modRTF_Net.get_LineStartPosition(RTF, FirstVisibleLine());
			m_ColorRTB.RecolorEntireText();
			RTF.SelectionStart = v_selstart;
		}

		public void RecolorCode2()
		{
			// The editor is disabled during the recolor, and the caret offset is saved before it
			// and restored after it. Because disabling takes focus away, Focus is called again
			// once the editor is enabled.
			RTF.Enabled = false;
			int cp = RTF.SelectionStart;
			m_ColorRTB.RecolorEntireText();
			RTF.SelectionStart = cp;
			RTF.Enabled = true;
			RTF.Focus();
		}

		/// <summary>
		/// Keys for the plain completion list: Escape closes it, Enter or Tab completes, and four
		/// character codes move the selection. Every key that is not handled is turned into a null
		/// char.
		/// </summary>
		private void ListBox1_KeyPress(System.Object sender, System.Windows.Forms.KeyPressEventArgs e)
		{

			if (e.KeyChar == 27)
			{ // FertigButton
                ListBox1.Items.Clear();
				RTF.Focus();
				ListBox1.Visible = false;
				return;
			}
			else if (e.KeyChar == ControlChars.Cr | e.KeyChar == ControlChars.Tab)
			{// OK
				e.Handled = false;
				e.KeyChar = ControlChars.NullChar;
				_Lastdate = DateAndTime.Now;

				RTF.Focus();

				string X = "";
				// Needs a selected item: SelectedItem is dereferenced with no check.
				X = ListBox1.SelectedItem.ToString().Trim();

                ListBox1.Items.Clear();
				RTF.Focus();
				ListBox1.Visible = false;

				string LetztenBefehl = LetzerBefehl;
				// Only the part of LetzerBefehl after its first dot is matched. For "motor.st",
				// InStr gives 6, and Substring(6) leaves "st".
				if (Strings.InStr(1, (LetztenBefehl), ".", Microsoft.VisualBasic.CompareMethod.Binary) > 0)
				{
					LetztenBefehl = LetztenBefehl.Substring(LetztenBefehl.Length - (LetztenBefehl.Length - Strings.InStr(1, (LetztenBefehl), ".", Microsoft.VisualBasic.CompareMethod.Binary)));
					// The item is lowercased before the compare but the typed part is not, so an
					// upper-case typed part never matches.
					if (Strings.StrComp(LetztenBefehl, Strings.Left(X.ToLower(), LetztenBefehl.Length), Microsoft.VisualBasic.CompareMethod.Binary) == 0)
					{
						// The characters already typed are dropped and only the rest is inserted.
						// With typed part "st" and item "Start", X becomes "art", which is pasted
						// as "art ".
						X = X.Substring(X.Length - (X.Length - LetztenBefehl.Length));
						X = Strings.RTrim(X);
						if (X.Length > 0)
						{
							string Clpbrd = System.Windows.Forms.Clipboard.GetText();
							int selassembler = RTF.SelectionStart;
							System.Windows.Forms.Clipboard.SetText(X + " ");
							RTF.Paste(System.Windows.Forms.DataFormats.GetFormat(System.Windows.Forms.DataFormats.Text));
							if (Clpbrd.Length > 0)
								System.Windows.Forms.Clipboard.SetText(Clpbrd);
							// The caret goes to the old selection start plus the typed length plus
							// the inserted length; starting at 100 with "st" and "art", that is
							// 100 + 2 + 3 = 105.
							int CursorPos2 = selassembler + LetztenBefehl.Length + X.Length;
							RTF.SelectionStart = CursorPos2;
						}
					}
				}
				return;
			}
			else if (e.KeyChar == 38)
			{ // &
				int li = ListBox1.SelectedIndex;
				if (li - 1 > -1)
				{
                    ListBox1.SelectedIndex = li - 1;
					e.KeyChar = ControlChars.NullChar;
					return;
				}
			}
			else if (e.KeyChar == 33)
			{ // !
				int li = ListBox1.SelectedIndex;
				if (li - 10 > -1)
				{
                    ListBox1.SelectedIndex = li-10;
					e.KeyChar = ControlChars.NullChar;
					return;
				}
			}
			else if (e.KeyChar == 40)
			{ // (
				int li = ListBox1.SelectedIndex;
                int imax = ListBox1.Items.Count;
				if (li + 1 < imax)
				{
                    ListBox1.SelectedIndex = li + 1;
					e.KeyChar = ControlChars.NullChar;
					return;
				}
			}
			else if (e.KeyChar == 34)
			{ // "
				int li = ListBox1.SelectedIndex;
                int imax = ListBox1.Items.Count;
				if (li + 10 < imax)
				{
                    ListBox1.SelectedIndex = li + 10;
					e.KeyChar = ControlChars.NullChar;
					return;
				}
			}

			e.KeyChar = ControlChars.NullChar;

		}

		private void ListBox2_GotFocus(object sender, System.EventArgs e)
		{
		}

		/// <summary>
		/// Keys for the virtual global-names list: Escape returns focus to the editor, and
		/// ListBox2_LostFocus then hides the list. Enter or Tab inserts the selection, and the
		/// other keys navigate or build the type-ahead text.
		/// </summary>
		private void ListBox2_KeyPress(System.Object sender, System.Windows.Forms.KeyPressEventArgs e)
		{

			if (e.KeyChar == 27)
			{ // FertigButton
                RTF.Focus();
				return;
			}
			else if (e.KeyChar == ControlChars.Cr | e.KeyChar == ControlChars.Tab)
			{// OK
                Listbox2_Gewählt();
				e.KeyChar = ControlChars.NullChar;
				return;
			}

			// Navigation and type-ahead only work while the label showing the typed text is
			// visible.
			if (ListboxLabel.Visible == false)
				return;

			_Lastdate = DateAndTime.Now;
			;

			if (e.KeyChar == 38)
			{ // &
				try
				{
					// With nothing selected, reading SelectedIndices[0] throws. The catch then
					// lets the key fall through to the type-ahead code below, so the key is
					// appended as text.
					int li = ListBox2.SelectedIndices[0];
					ListBox2.SelectedIndices.Clear();
					if (li > 0)
						li--;
					ListBox2.SelectedIndices.Add(li);
					ListBox2.EnsureVisible(li);
					e.KeyChar = ControlChars.NullChar;
					return;
				}
				catch (Exception ex2)
				{
					var ex = ex2;
                    string sys = ex.ToString();
				}
			}
			else if (e.KeyChar == 33)
			{ // !
				try
				{
					int li = ListBox2.SelectedIndices[0];
					ListBox2.SelectedIndices.Clear();
					// Jumps up ten only when the index is above 10, so from index 10 or lower the
					// selection stays where it is.
					if (li > 10)
						li -= 10;
					ListBox2.SelectedIndices.Add(li);
					ListBox2.EnsureVisible(li);
					e.KeyChar = ControlChars.NullChar;
					return;
				}
				catch (Exception ex2)
				{
					var ex = ex2;
					string sys = ex.ToString();
				}
			}
			else if (e.KeyChar == 40)
			{ // (
				try
				{
					int li = ListBox2.SelectedIndices[0];
					ListBox2.SelectedIndices.Clear();
					// VirtualListSize is the upper bound here; the index is never moved past the
					// last row.
					if (li < ListBox2.VirtualListSize - 1)
						li++;
					ListBox2.SelectedIndices.Add(li);
					ListBox2.EnsureVisible(li);
					e.KeyChar = ControlChars.NullChar;
					return;
				}
				catch (Exception ex2)
				{
					var ex = ex2;
					string sys = ex.ToString();
				}
			}
			else if (e.KeyChar == 34)
			{ // "
				try
				{
					int li = ListBox2.SelectedIndices[0];
					ListBox2.SelectedIndices.Clear();
					// Jumps down ten only while at least ten rows remain below the current one.
					// Otherwise the selection is re-added unchanged.
					if (li < ListBox2.VirtualListSize - 10)
						li += 10;
					ListBox2.SelectedIndices.Add(li);
					ListBox2.EnsureVisible(li);
					e.KeyChar = ControlChars.NullChar;
					return;
				}
				catch (Exception ex2)
				{
					var ex = ex2;
					string sys = ex.ToString();
				}
			}

			// Backspace, char 8, removes the last typed character, and every other key is
			// appended. The accumulated string is kept in Listbox2_Keystring between key presses.
			if (e.KeyChar == 8)
			{ // Back
				if (Listbox2_Keystring.Length > 0)
					Listbox2_Keystring = Strings.Left(Listbox2_Keystring, Listbox2_Keystring.Length - 1);
			}
			else
			{
				Listbox2_Keystring += e.KeyChar.ToString();
			}
			ListboxLabel.Text = (Listbox2_Keystring);

            e.KeyChar = ControlChars.NullChar;

			// On a virtual list, FindItemWithText raises SearchForVirtualItem, which does the
			// prefix search. When nothing matches, the current selection is kept.
			var foundItem = ListBox2.FindItemWithText(Listbox2_Keystring);
			if (foundItem != null)
			{
				ListBox2.SelectedIndices.Clear();
				ListBox2.SelectedIndices.Add(foundItem.Index);
				ListBox2.EnsureVisible(foundItem.Index);
			}
		}

		/// <summary>
		/// Losing focus hides both the list and its type-ahead label.
		/// </summary>
		private void ListBox2_LostFocus(object sender, System.EventArgs e)
		{
            ListBox2.Visible = false;
            ListboxLabel.Visible = false;
		}

		private System.Windows.Forms.PrintPreviewDialog _Prev;
		private System.Windows.Forms.PrintDialog _pd;

		private System.Windows.Forms.PrintDialog pd
		{
			get
			{
				return _pd;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
                _pd = value;
			}
		}

		private System.Windows.Forms.PrintPreviewDialog Prev
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _Prev;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
                // A fresh delegate for the same method still removes the handler attached earlier,
                // because delegates compare equal by target and method. That keeps one Shown
                // handler per preview dialog.
                var eventHandler = new System.EventHandler(GetControlsFromDialog);
				if (_Prev != null)
				{
					_Prev.Shown -= eventHandler;
				}
                _Prev = value;
				if (_Prev != null)
				{
					_Prev.Shown += eventHandler;
				}
			}
		}

		/// <summary>
		/// Copies the printer settings from pd into PrintDocument1 and then opens the preview
		/// modally; the toolbar print button inside the preview leads to PrintDialog_Show.
		/// </summary>
		public void Print()
		{
            pd.UseEXDialog = true;

            printer = pd.PrinterSettings.PrinterName;

            PrintDocument1.PrinterSettings = pd.PrinterSettings;
            PageSetupDialog1.Document = PrintDocument1;
            var p_prev = this.Prev;
            p_prev.Document = PrintDocument1;
            // The parent form is cast to SCRIPT_FRM_SCRIPT_CLIENT for its Filename, so this throws
            // if the control sits on any other form.
            p_prev.Document.DocumentName = GlobalFile.glbProject.Projectname + " - " + ((SCRIPT_FRM_SCRIPT_CLIENT)this.ParentForm).Filename;
            p_prev.PrintPreviewControl.Zoom = 0.85;
            p_prev.WindowState = System.Windows.Forms.FormWindowState.Maximized;
            p_prev.ShowInTaskbar = true;
            p_prev.ShowDialog();
            p_prev = null;

		}

        /// <summary>
        /// Runs on the preview's Shown event. While PDFirstLoad is set, it takes the tool strip at
        /// Controls[1] and replaces the built-in print button with a copy that calls
        /// PrintDialog_Show. The flag then keeps this from repeating.
        /// </summary>
        private void GetControlsFromDialog(System.Object sender, System.EventArgs e)
		{
			if (PDFirstLoad)
			{
                var toolStrip = (System.Windows.Forms.ToolStrip)Prev.Controls[1];
                var printButton = toolStrip.Items["printToolStripButton"];
                var tempPrintButton = printButton;
                var newButton = toolStrip.Items.Add(tempPrintButton.Text, tempPrintButton.Image, new System.EventHandler(PrintDialog_Show));
                newButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
                toolStrip.Items.Insert(0, newButton);
                toolStrip.Items.Remove(printButton);
				PDFirstLoad = false;
			}
		}

        /// <summary>
        /// Prints only when the user confirms the printer dialog. The settings chosen there are
        /// copied to the document first, and Print starts a new pass through BeginPrint and
        /// PrintPage.
        /// </summary>
        private void PrintDialog_Show(System.Object sender, System.EventArgs e)
		{
			if (pd.ShowDialog() == System.Windows.Forms.DialogResult.OK)
			{
                Prev.Document.PrinterSettings = pd.PrinterSettings;
                Prev.Document.Print();
			}
		}

        /// <summary>
        /// Resets the character offset so every preview or print run starts from the first
        /// character.
        /// </summary>
        private void PrintDocument1_BeginPrint(object sender, System.Drawing.Printing.PrintEventArgs e)
		{
            CheckPrint = 0;
		}

        /// <summary>
        /// Renders as much text as fits, starting at CheckPrint, and gets back where the next page
        /// begins. With 5000 characters where the first page holds 2100, page two starts at 2100,
        /// and pages continue until the offset reaches TextLength.
        /// </summary>
        private void PrintDocument1_PrintPage(object sender, System.Drawing.Printing.PrintPageEventArgs e)
		{
            CheckPrint = PrintC(CheckPrint, RTF.TextLength, e);
            // The header is drawn after PrintC has released the device context, because the
            // Graphics object cannot draw while its HDC is checked out.
            e.Graphics.DrawString(PrintDocument1.DocumentName, new System.Drawing.Font("Times new Roman", 12, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, 40, 1);

            if (CheckPrint < RTF.TextLength)
                e.HasMorePages = true;
            else
                e.HasMorePages = false;
		}

		/// <summary>
		/// Asks the editor's native control to render characters charFrom to charTo into the page's
		/// device context, and returns the value EM_FORMATRANGE gives back. PrintPage uses that
		/// value as the next page's start offset.
		/// </summary>
		public int PrintC(int charFrom, int charTo, System.Drawing.Printing.PrintPageEventArgs e)
		{
            var charRange = new CHARRANGE();
			charRange.cpMin = charFrom;
            charRange.cpMax = charTo;

			//Calculate the area to render and print
            var rectToPrint = new RECT();
			// Margin and page bounds are converted with AnInch into the units FORMATRANGE expects.
			rectToPrint.Top = (int)Math.Round(e.MarginBounds.Top * AnInch);
			rectToPrint.Bottom = (int)Math.Round(e.MarginBounds.Bottom * AnInch);
			rectToPrint.Left = (int)Math.Round(e.MarginBounds.Left * AnInch);
			rectToPrint.Right = (int)Math.Round(e.MarginBounds.Right * AnInch);

			//Calculate the size of the page
			var rectPage = new RECT();
			rectPage.Top = (int)Math.Round(e.PageBounds.Top * AnInch);
			rectPage.Bottom = (int)Math.Round(e.PageBounds.Bottom * AnInch);
			rectPage.Left = (int)Math.Round(e.PageBounds.Left * AnInch);
			rectPage.Right = (int)Math.Round(e.PageBounds.Right * AnInch);

			//Get device context of output device
			System.IntPtr hdc = e.Graphics.GetHdc();

			//Fill in the FORMATRANGE structure
			var fmtRange = new FORMATRANGE();
            fmtRange.chrg = charRange;
            fmtRange.hdc = hdc;
            // The same device context is used both to render and as the formatting target, so line
            // breaks follow the printer's own metrics.
            fmtRange.hdcTarget = hdc;
            fmtRange.rc = rectToPrint;
            fmtRange.rcPage = rectPage;


            //Non-Zero wParam means render, Zero means measure
            System.IntPtr res = System.IntPtr.Zero;
            System.IntPtr wParam = System.IntPtr.Zero;
            wParam = new System.IntPtr((long)1);

            //Allocate the FORMATRANGE structure ourselves 
            System.IntPtr lParam = System.IntPtr.Zero;
			// The struct is copied into unmanaged memory because lParam must be a native pointer.
			// SendMessage is synchronous, so the block can be freed as soon as it returns.
			lParam = Marshal.AllocCoTaskMem(Marshal.SizeOf(fmtRange));
			Marshal.StructureToPtr(fmtRange, lParam, false);

            //Use RichTextBoxes message to do the printing
			res = SendMessage(RTF.Handle, EM_FORMATRANGE, wParam, lParam);

            //Free the block of memory allocated
			Marshal.FreeCoTaskMem(lParam);

            //Release the device context handle obtained by a previous call
			e.Graphics.ReleaseHdc(hdc);

			return res.ToInt32();
		}

        /// <summary>
        /// One-shot timer: it disables itself and clears Auto_Flag, then runs BlockFormat. Editor
        /// focus is read before formatting and is given back only if the editor had it.
        /// </summary>
        private void Timer1_Tick(System.Object sender, System.EventArgs e)
		{
			Timer1.Enabled = false;
			Auto_Flag = false;

			bool RHasFocus = RTF.Focused;
            BlockFormat();
			Refresh();
			if (RHasFocus)
				RTF.Focus();
		}

		/// <summary>
		/// Measures text through a throwaway 1×1 bitmap, used only to get a Graphics object. The
		/// font is built from name and size alone, so its style is regular.
		/// </summary>
		private System.Drawing.SizeF MeasureString(string Text, string FontName, float FontSize)
		{
            var font = new System.Drawing.Font(FontName, FontSize);
            var bitmap = new System.Drawing.Bitmap(1, 1);
            System.Drawing.Graphics graphics = System.Drawing.Graphics.FromImage(bitmap);
            System.Drawing.SizeF stringSize = default(System.Drawing.SizeF);

			// Set string drawing dimensions
			stringSize = graphics.MeasureString(Text, font);

			// Clean Up
			graphics.Dispose();
			bitmap.Dispose();

			return stringSize;
		}

		/// <summary>
		/// Supplies one ListBox2 row on demand: the entry's name, then a detail column made of
		/// GR/PV/Offset/Bitanzahl and a type tag.
		/// </summary>
		private void ListBox2_RetrieveVirtualItem(System.Object sender, System.Windows.Forms.RetrieveVirtualItemEventArgs e)
		{
		    
			if (e.ItemIndex < 0)
				return;
			GlobalFile.h_GlobalNames_Entry h_Element;
			object _h_AwlMarkers1 = GlobalFile.h_GlobalNames.GetByIndex(e.ItemIndex);
			h_Element = _h_AwlMarkers1 == null ? default : (GlobalFile.h_GlobalNames_Entry)(_h_AwlMarkers1);
			// For GR 3, PV 1, Offset 12, Bitanzahl 16 and type E_Int, the column reads "3/1/12/16
			// INT  ". A type not listed below adds no tag.
			string st = h_Element.GR + "/" + h_Element.PV + "/" + h_Element.Offset + "/" + h_Element.Bitanzahl;
			switch ((GlobalFile.E_VarTyp)h_Element.VarTyp)
			{
				case GlobalFile.E_VarTyp.E_NotSet:
					st += "     ";
					break;
				case GlobalFile.E_VarTyp.E_Bit:
					st += " BIT ";
					break;
				case GlobalFile.E_VarTyp.E_Byte:
					st += " BYTE ";
					break;
				case GlobalFile.E_VarTyp.E_Int:
					st += " INT  ";
					break;
				case GlobalFile.E_VarTyp.E_DInt:
					st += " DINT ";
					break;
				case GlobalFile.E_VarTyp.E_Real:
					st += " REAL ";
					break;
				case GlobalFile.E_VarTyp.E_ASCII:
					st += " ASCII";
					break;
				case GlobalFile.E_VarTyp.E_Word:
					st += " Word ";
					break;
			}
			var item = new System.Windows.Forms.ListViewItem(new string[] { h_Element.Name, st });
			e.Item = item;

		}

		/// <summary>
		/// Linear, case-insensitive prefix search from e.StartIndex to the end of
		/// GlobalFile.h_GlobalNames; it does not wrap around to the top.
		/// </summary>
		private void ListBox2_SearchForVirtualItem(System.Object sender, System.Windows.Forms.SearchForVirtualItemEventArgs e)
		{
			int startIndex = -1;
			startIndex = e.StartIndex;
			int ImmediateStartIndex = e.Index;
			bool found = false;
			int i = startIndex;
			int Max = GlobalFile.h_GlobalNames.Count;
            string AktString = "";
            GlobalFile.h_GlobalNames_Entry h_Element = default;
            while (!(found == true | i >= Max))
            {
                object _h_AwlMarkers2 = GlobalFile.h_GlobalNames.GetByIndex(i);
                h_Element = _h_AwlMarkers2 == null ? default : (GlobalFile.h_GlobalNames_Entry)(_h_AwlMarkers2);
                // Entries with no name, or with a name shorter than the search text, are skipped.
                // "mo" matches "Motor1", since both sides are lowercased before the binary
                // compare.
                if (!(h_Element.Name == null) && h_Element.Name.Length >= e.Text.Length)
                {
                    AktString = Strings.Left(h_Element.Name, e.Text.Length).ToLower();
                    if (Strings.StrComp(AktString, e.Text.ToLower(), Microsoft.VisualBasic.CompareMethod.Binary) == 0)
                        found = true;
                }
                if (!found)
                    i++;
            }
            // Only a match sets e.Index; otherwise it keeps the value it came in with, and the
            // list reports nothing found.
            if (found)
                e.Index = i;

        }
    }
}
