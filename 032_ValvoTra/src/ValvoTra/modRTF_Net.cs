/*
 * Gives line-oriented access to a RichTextBox: the caret's line number and text, line starts and
 * lengths, line count, the visible line range, the modified flag and jumping to a numbered line.
 * Each public helper packs its request as a Windows edit-message constant and passes it, with the
 * control's handle, to a private SendMessage that answers from the RichTextBox's own API rather
 * than user32. Lines are zero-based inside, and only GoToLine takes a one-based number.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.IO;
using System.Windows.Forms;

using System.Runtime.InteropServices;

namespace ValvoTra
{

	internal static class modRTF_Net
	{
		public enum LinePosition: byte
		{
			LinePosition_End = 0,
			LinePosition_Front = 1
		}

		private const short EM_LINEINDEX = 0xBB;
		private const short EM_LINELENGTH = 0xC1;
		private const short EM_LINEFROMCHAR = 0xC9;
		private const short EM_GETLINECOUNT = 0xBA;
		private const short EM_GETFIRSTVISIBLELINE = 0xCE;
		private const short EM_GETMODIFY = 0xB8;
		private const short EM_SETMODIFY = 0xB9;

		// user32 gibt es unter Mono nicht: die Nachrichten beantwortet das Textfeld selbst.
		private static int SendMessage(int hwnd, int wMsg, int wParam, int lParam)
		{
			RichTextBox rtf = (RichTextBox)Control.FromHandle(new IntPtr(hwnd));
			int zeile = rtf.GetLineFromCharIndex(rtf.SelectionStart);
			switch (wMsg)
			{
				case EM_LINEFROMCHAR:
					return wParam == -1 ? zeile : rtf.GetLineFromCharIndex(wParam);
				case EM_LINEINDEX:
					return rtf.GetFirstCharIndexFromLine(wParam == -1 ? zeile : wParam);
				// Here wParam is a character index; a line past the end of Lines reports length 0.
				case EM_LINELENGTH:
					zeile = rtf.GetLineFromCharIndex(wParam);
					return zeile < rtf.Lines.Length ? rtf.Lines[zeile].Length : 0;
				case EM_GETLINECOUNT:
					// An empty box still counts as one line.
					return Math.Max(1, rtf.Lines.Length);
				case EM_GETFIRSTVISIBLELINE:
					return rtf.GetLineFromCharIndex(rtf.GetCharIndexFromPosition(new System.Drawing.Point(1, 1)));
				case EM_GETMODIFY:
					return rtf.Modified ? 1 : 0;
				case EM_SETMODIFY:
					rtf.Modified = wParam != 0;
					return 0;
			}
			return 0;
		}

		// Das Neuzeichnen sperrt Windows; hier zeichnet das Feld wie sonst.
		private static int LockWindowUpdate(int hWndLock)
		{
			return 1;
		}

		[DllImport("user32", CharSet = CharSet.Ansi, SetLastError = true, ExactSpelling = true)]
		private static extern int GetDesktopWindow();

		/// <summary>
		/// Locking passes the window handle and unlocking passes 0, and both reach the stub above.
		/// </summary>
		public static void LockUpdate(bool LockIt, int hWnd)
		{
			if (LockIt)
			{
				LockWindowUpdate(hWnd);
			}
			else
			{
				LockWindowUpdate(0);
			}
		}

		public static int get_LineNumber(RichTextBox rtf)
		{
			return SendMessage(rtf.Handle.ToInt32(), EM_LINEFROMCHAR, -1, 0);
		}

		public static string get_LineText(RichTextBox rtf)
		{
			// The caret's line index is the count of '\n' before it: in "ab\ncd" with the caret at
			// 4, "ab\nc" splits into 2 parts, giving index 1 and the text "cd"; any exception
			// yields "".
			string result;
			try
			{

				result = Conversions.ToString(rtf.Lines.GetValue(rtf.Text.Substring(0, rtf.SelectionStart).Split('\n').Length - 1));

			}
			catch (Exception exc)
			{
				ProjectData.SetProjectError(exc);
				Exception ex = exc;

				result = "";
				ProjectData.ClearProjectError();
			}
			return result;
		}

		public static int get_LineStartPosition(RichTextBox rtf, int pLinenumber = -1)
		{
			if (pLinenumber == -1)
			{
				return SendMessage(rtf.Handle.ToInt32(), EM_LINEINDEX, get_LineNumber(rtf), 0);
			}
			else
			{
				return SendMessage(rtf.Handle.ToInt32(), EM_LINEINDEX, pLinenumber, 0);
			}
		}

		public static bool get_HasChanged(RichTextBox rtf)
		{
			return SendMessage(rtf.Handle.ToInt32(), EM_GETMODIFY, 0, 0) != 0;
		}

		public static void set_HasChanged(RichTextBox rtf, bool value)
		{
			SendMessage(rtf.Handle.ToInt32(), EM_SETMODIFY, -(value ? 1 : 0), 0);
		}

		public static int get_LineLength(RichTextBox rtf)
		{
			return SendMessage(rtf.Handle.ToInt32(), EM_LINELENGTH, rtf.SelectionStart, 0);
		}

		public static int get_LineCount(RichTextBox rtf)
		{
			return SendMessage(rtf.Handle.ToInt32(), EM_GETLINECOUNT, 0, 0);
		}

		public static int get_FirstVisibleLine(RichTextBox rtf)
		{
			return SendMessage(rtf.Handle.ToInt32(), EM_GETFIRSTVISIBLELINE, 0, 0);
		}

		public static int get_LastVisibleLine(RichTextBox rtf)
		{
			int value = checked((int)Math.Round(get_FirstVisibleLine(rtf) + Conversions.ToDouble(rtf.Height) / Conversions.ToDouble(rtf.Font.Height)));
			// A result beyond the text, or 0, is replaced by the line count.
			if (value > rtf.Lines.Length | value == 0)
			{
				value = rtf.Lines.Length;
			}
			return value;
		}

		/// <summary>
		/// LineNumber is one-based and must lie between 1 and get_LineCount, else an error box is
		/// shown and the caret stays.
		/// </summary>
		public static void GoToLine(RichTextBox rtf1, int LineNumber, LinePosition LinePosition = LinePosition.LinePosition_End)
		{
            if (Information.IsNumeric(LineNumber))
			{
				int num = get_LineCount(rtf1);
				if (LineNumber > num | LineNumber < 1)
				{
					MessageBox.Show(GlobalFile.Language.GetString("*frmScriptEditor_Main_Script_Line_Invalid"), "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly);
				}
				else
				{
					rtf1.SelectionStart = SendMessage(rtf1.Handle.ToInt32(), EM_LINEINDEX, checked(LineNumber - 1), 0);

					// get_LineLength reads the SelectionStart just set, so the caret must be moved
					// to the line start before this step.
					if (LinePosition == LinePosition.LinePosition_End)
					{
						rtf1.SelectionStart = checked(rtf1.SelectionStart + get_LineLength(rtf1));
					}
				}
			}
			else
			{
				MessageBox.Show(GlobalFile.Language.GetString("*frmScriptEditor_Main_Script_Line_Invalid"), "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly);
			}
			rtf1.Focus();
		}

		private static void WriteFile(string FilePath, string FileContent)
		{
			// FileMode.Create truncates the file, so the seek to its end lands at 0 and the
			// content replaces what was there.
			FileStream fileStream = new FileStream(FilePath, FileMode.Create, FileAccess.Write);
			StreamWriter streamWriter = new StreamWriter(fileStream);
			StreamWriter streamWriter2 = streamWriter;
			streamWriter2.BaseStream.Seek(0, SeekOrigin.End);
			streamWriter2.Write(FileContent);
			streamWriter2.Flush();
			streamWriter2.Close();
			streamWriter2 = null;
			fileStream.Close();
			streamWriter = null;
			fileStream = null;
		}
	}
}
