/*
 * Lets the user view and edit a text settings file in a multiline box and save it back. Load picks
 * the file from the project folder for a channel, or from its DotNet subfolder when the number is
 * -1, reads it with the default encoding and decrypts it when the crypt flag is set. Only after
 * filling the box does it hook a one-shot TextChanged handler, so loading never counts as an edit.
 * OK encrypts if needed, deletes both copies when the box is empty, and otherwise writes the
 * channel copy (number not -1) and the DotNet copy before raising the global change flag. Esc asks
 * before discarding edits, and F1 opens help.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.IO;
using System.Text;
using System.Windows.Forms;

namespace ValvoTra
{
	public partial class frmEditIniFile
	{
		/// <summary>
		/// Relative name, joined either to the project path or to its DotNet subfolder.
		/// </summary>
		private string _filename;
		private bool _changeFlag;
		/// <summary>
		/// -1 marks a constant file, read only from the DotNet subfolder; any other value is a
		/// channel number used for the help lookup and the project-folder copy.
		/// </summary>
		private int _dranetraNr;
		/// <summary>
		/// When set, text is decrypted on load and encrypted on save with _PW, or with pw_GLB when
		/// _PW is null or empty.
		/// </summary>
		private bool _CryptFlag;
		private string _PW = "";

		public frmEditIniFile(string title, string filename, int dranetraNr, bool CryptFlag = false, string PW = "") : base()
		{
			FormClosing += frmEditIniFile_FormClosing;
			KeyUp += frmEditIniFile_KeyUp;
			Load += frmEditIniFile_Load;

			this.InitializeComponent();

			this.Text = title;
			this._filename = filename;
			this._changeFlag = false;
			this._dranetraNr = dranetraNr;
			this._CryptFlag = CryptFlag;
			this._PW = PW;
		}

		private void frmEditIniFile_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
		{
			GlobalFile.SaveFormState(this);
		}

		private void frmEditIniFile_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			var KeyCode = e.KeyCode;
			if (KeyCode == Keys.Escape)
			{
				// Close Form with Esc
				e.Handled = true;
				// Asks only after IniTextChanged has fired; No saves through the OK handler before
				// the close below, and Cancel leaves the form open.
				if (this._changeFlag)
				{
					var icK = Interaction.MsgBox(GlobalFile.Language.GetString("*DiscardChanges"), MsgBoxStyle.Question | MsgBoxStyle.YesNoCancel, GlobalFile.Language.GetString("*frmChannels_INIFile"));
					if (icK == MsgBoxResult.Yes)
					{
						// Änderungen ignorieren
						this.Close();
					}
					else if (icK == MsgBoxResult.No)
					{
						// Alles speichern
						btnOK.PerformClick();
					}
					else if (icK == MsgBoxResult.Cancel)
					{
						// Nichts tun
						return;
					}
				}
				this.Close();
			}
			else if (KeyCode == Keys.F1)
			{
				// Hilfe anzeigen
				var HelpTopic = this.getKanalHelpTopic();
				// 0 is the default when no channel matched, so the fallback topic 410 is used.
				if (HelpTopic != 0)
				{
					GlobalFile.CallHelp(this, HelpTopic);
				}
				else
				{
					GlobalFile.CallHelp(this, 410);
				}
			}
		}

		/// <summary>
		/// Linear search of ChannelNames for the entry whose KanalNR equals the stored number;
		/// returns 0 when the number is -1, the array is null or nothing matches.
		/// </summary>
		private int getKanalHelpTopic()
		{
			if (this._dranetraNr != -1 & GlobalFile.ChannelNames is object)
			{
				var loopTo = Information.UBound(GlobalFile.ChannelNames);
				for (int i = 0; i <= loopTo; i++)
				{
					if (GlobalFile.ChannelNames[i].KanalNR == _dranetraNr)
					{
						return GlobalFile.ChannelNames[i].HelpTopic;
					}
				}
			}
			return default;
		}

		private void frmEditIniFile_Load(object sender, System.EventArgs e)
		{
			btnOK.Text = GlobalFile.Language.GetString("*btnOK");
			btnCancel.Text = GlobalFile.Language.GetString("*btnCancel");

			// Dateinamen festlegen
			var text = string.Empty;
			var filePath = string.Empty;
			// If no file is found, filePath stays empty, so nothing is read and the box starts
			// empty or with the template below.
			if (this._dranetraNr != -1)
			{
				// Datei bei den Kanälen gefunden?
				if (File.Exists(Path.Combine(GlobalFile.glbProject.Path, _filename)))
				{
					filePath = Path.Combine(GlobalFile.glbProject.Path, _filename);
				}
			}
			else
			{
				// Bei Konstanten muss der ini-Name + "DotNet" benutzt werden
				var FilePathConst = Path.Combine(GlobalFile.glbProject.Path, "DotNet");
				var FileConst = Path.Combine(FilePathConst, this._filename);
				if (File.Exists(FileConst))
				{
					filePath = FileConst;
				}
			}

			// Datei laden, wenn möglich
			try
			{
				if ((filePath ?? "") != string.Empty)
				{
					var FS = new FileStream(filePath, FileMode.Open, FileAccess.Read);
					// Length - 1 + 1 is the file length; lengths beyond int range throw and are
					// caught below.
					var bytes = new byte[Convert.ToInt32(FS.Length - 1) + 1];
					FS.Read(bytes, 0, bytes.Length);
					FS.Close();
					// Saving uses the same encoding, so text round-trips unchanged.
					text = Encoding.Default.GetString(bytes);
					bytes = null;
				}
			}
			catch (Exception EX)
			{
				// A read failure is reported and saving is disabled, so the existing file is
				// not overwritten.
				ProjectData.SetProjectError(EX);
				Interaction.MsgBox(EX.Message, MsgBoxStyle.Critical, GlobalFile.Language.GetString("*frmChannels_INIFile"));
				btnOK.Enabled = false;
				ProjectData.ClearProjectError();
			}

			// Entschlüsseln, wenn notwendig
			if (this._CryptFlag && text is object && text.Length > 0)
			{
				string key;
				if (this._PW != null && this._PW.Length > 0)
				{
					// Falls ein PW übergeben wurde, wird es benutzt
					key = this._PW;
				}
				else
				{
					// Ansonsten das allgemeine PW benutzen
					key = GlobalFile.pw_GLB;
				}

				var CRYPT = new cCrypt();
				CRYPT.Decrypt(text, key);
				var temp_text = "";
				temp_text = CRYPT.DecryptedString;
				// Trim also strips the space padding that saving adds to short texts.
				text = temp_text.Trim();
			}

			// An empty or missing encrypted file gets a three-key template; it is not counted as a
			// change because the handler is hooked afterwards.
			if (text.Length < 1 && _CryptFlag)
			{
				text = "USERNAME=\r\nPASSWORD=\r\nTRUSTCERTIFICATE=1";
			}

			// INI-File anzeigen
			this.txtINIFile.Text = text;
			// Hooked only after Text is assigned so the load itself does not set the change flag.
			txtINIFile.TextChanged += IniTextChanged;

			// Fensterposition laden
			GlobalFile.LoadFormState(this);
		}

		private void IniTextChanged(object sender, System.EventArgs e)
		{
			this._changeFlag = true;
			// Unhooks itself after the first edit; the flag then stays true for the form's life.
			txtINIFile.TextChanged -= IniTextChanged;
		}

		private void btnCancel_Click(object sender, System.EventArgs e)
		{
			// Close ohne Änderung
			this.Close();
		}

		private void btnOK_Click(object sender, System.EventArgs e)
		{
			var pfadConst = Path.Combine(GlobalFile.glbProject.Path, "DotNet");
			var FileConst = Path.Combine(pfadConst, this._filename);
			var FileChannel = Path.Combine(GlobalFile.glbProject.Path, this._filename);

			var INITEXT = this.txtINIFile.Text;

			// Datei schreiben
			try
			{
				if (this._CryptFlag)
				{
					// Verschlüsseln, wenn notwendig

					string pw = "";
					if (_PW != null && _PW.Length > 0)
					{
						pw = _PW;
					}
					else
					{
						pw = GlobalFile.pw_GLB;
					}

					// Mindestens 16 Stellen bei Crypt
					if (INITEXT.Length > 0)
					{
						// Pads short non-empty text, e.g. 5 characters become 21, so encryption
						// gets at least 16.
						if (INITEXT.Length < 16)
						{
							INITEXT = INITEXT + Strings.Space(16);
						}

						var CRYPT = new cCrypt();
						CRYPT.Encrypt(INITEXT, pw);
						INITEXT = CRYPT.EncryptedString;
					}
				}
				// Tests the box, not INITEXT; an empty box deletes both copies, ignores delete
				// errors and closes without setting the global change flag.
				if ((this.txtINIFile.Text ?? "") == "")
				{
					if (File.Exists(FileChannel))
					{
						try
						{
							File.Delete(FileChannel);
						}
						catch (Exception EX)
						{
							ProjectData.SetProjectError(EX);
							ProjectData.ClearProjectError();
						}
					}
					if (File.Exists(FileConst))
					{
						try
						{
							File.Delete(FileConst);
						}
						catch (Exception EX)
						{
							ProjectData.SetProjectError(EX);
							ProjectData.ClearProjectError();
						}
					}
					this.Close();
					return;
				}
				else if (this._dranetraNr != -1)
				{
					// Speichern (Kanäle)
					using (FileStream FSch = new FileStream(FileChannel, FileMode.Create, FileAccess.Write))
					{
						var bChannel = Encoding.Default.GetBytes(INITEXT);
						FSch.Write(bChannel, 0, bChannel.Length);
					}
				}
			}
			catch (Exception EX)
			{
				ProjectData.SetProjectError(EX);
				Interaction.MsgBox(EX.Message, MsgBoxStyle.Critical, GlobalFile.Language.GetString("*frmChannels_INIFile"));
				ProjectData.ClearProjectError();
				// A failed channel write stops here, so the DotNet copy is not written and the
				// form stays open.
				return;
			}

			// Zusätzlich immer im DotNet-Ordner speichern
			try
			{
				if (!Directory.Exists(pfadConst))
				{
					Directory.CreateDirectory(pfadConst);
				}
				// Runs for channel and constant files alike; FileMode.Create truncates any
				// existing file.
				using (FileStream FScon = new FileStream(FileConst, FileMode.Create, FileAccess.Write))
				{
					var bConst = Encoding.Default.GetBytes(INITEXT);
					FScon.Write(bConst, 0, bConst.Length);
				}
			}
			catch (Exception EX)
			{
				ProjectData.SetProjectError(EX);
				Interaction.MsgBox(EX.Message, MsgBoxStyle.Critical, GlobalFile.Language.GetString("*frmChannels_INIFile"));
				ProjectData.ClearProjectError();
				return;
			}

			// Reached only after every write succeeded.
			GlobalFile.SetChangeFlag(true);
			this.Close();
		}
	}
}
