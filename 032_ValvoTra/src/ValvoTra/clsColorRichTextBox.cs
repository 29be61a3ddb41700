/*
 * Colours keywords and comments in a RichTextBox by selecting text ranges and setting their
 * colour. clsColorSchema.PrepareSchema turns the four keyword arrays into a lower-case
 * word-to-colour map, so it must run after the arrays are filled. clsColorRichTextBox looks each
 * word up in that map while colouring either the cursor's line or the whole text. HasChanged is
 * set by TextChanged, and RecolorEntireText restores the flag's earlier value when it finishes.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace ValvoTra.ColorRichTextBox
{
	// Färbt die Schlüsselwörter im Skripteditor (SCRIPT_CodeBox).
	public class clsColorRichTextBox
	{
		private readonly RichTextBox m_RTB;
		public clsColorSchema ColorSchema = new clsColorSchema();
		public bool HasChanged;

		public clsColorRichTextBox(RichTextBox rtb)
		{
			m_RTB = rtb;
			m_RTB.TextChanged += (s, e) => HasChanged = true;
		}

		public string GetCurrentLineString()
		{
			int zeile = m_RTB.GetLineFromCharIndex(m_RTB.SelectionStart);
			return zeile < m_RTB.Lines.Length ? m_RTB.Lines[zeile] : string.Empty;
		}

		// Färbt die Zeile mit dem Cursor; text ist ihr Inhalt.
		public void ProcessString(string text)
		{
			int zeile = m_RTB.GetLineFromCharIndex(m_RTB.SelectionStart);
			Färben(m_RTB.GetFirstCharIndexFromLine(zeile), text);
		}

		public void RecolorEntireText()
		{
			bool geändert = HasChanged;
			int pos = m_RTB.SelectionStart;
			Färben(0, m_RTB.Text);
			m_RTB.Select(pos, 0);
			HasChanged = geändert;
		}

		private void Färben(int start, string text)
		{
			// GetFirstCharIndexFromLine returns -1 for a line that does not exist.
			if (start < 0 || text == null) return;
			m_RTB.Select(start, text.Length);
			m_RTB.SelectionColor = ColorSchema.TextColor;
			// A word is a run of letters, digits, underscores and dots, so "a.b" is looked up as a
			// whole. The lookup is case-insensitive because map keys are lower case.
			foreach (Match m in Regex.Matches(text, @"[\w\.]+"))
			{
				Color c;
				if (ColorSchema.Farben.TryGetValue(m.Value.ToLower(), out c))
				{
					m_RTB.Select(start + m.Index, m.Length);
					m_RTB.SelectionColor = c;
				}
			}
			// From the first apostrophe to the end of the text everything gets the comment colour.
			// This runs after the keyword pass, so it overrides keywords there.
			int kommentar = text.IndexOf('\'');
			if (kommentar >= 0)
			{
				m_RTB.Select(start + kommentar, text.Length - kommentar);
				m_RTB.SelectionColor = ColorSchema.CommentColor;
			}
			// Leaves the caret at the end of the range with the plain text colour, so new typing
			// is not coloured as a keyword.
			m_RTB.Select(start + text.Length, 0);
			m_RTB.SelectionColor = ColorSchema.TextColor;
		}
	}

	// Schlüsselwortlisten und ihre Farben.
	public class clsColorSchema
	{
		public string[] DEBUGKeywords = new string[0];
		public string[] CALROZOKeywords = new string[0];
		public string[] VDFKeywords = new string[0];
		public string[] FCKeywords = new string[0];
		public Color TextColor = Color.Black;
		public Color CommentColor = Color.Green;
		internal Dictionary<string, Color> Farben = new Dictionary<string, Color>();

		public void PrepareSchema()
		{
			// The map is cleared before it is rebuilt. Later lists overwrite earlier ones for the
			// same word, so DEBUG beats VDF, which beats CALROZO, which beats FC.
			Farben.Clear();
			Eintragen(FCKeywords, Color.Blue);
			Eintragen(CALROZOKeywords, Color.DarkBlue);
			Eintragen(VDFKeywords, Color.DarkMagenta);
			Eintragen(DEBUGKeywords, Color.Red);
		}

		private void Eintragen(string[] wörter, Color c)
		{
			foreach (string w in wörter)
				if (!string.IsNullOrEmpty(w)) Farben[w.ToLower()] = c;
		}
	}
}
