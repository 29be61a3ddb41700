/*
 * Runs a step-by-step wizard that creates either a picture (m_Mode 0) or a container (m_Mode 1) in
 * GlobalFile.glbProject. Load relabels the form for the mode, checks that a free number exists,
 * fills the resolution list, restores remembered background settings and calls setStep(1). setStep
 * shows one group box and its description, while btnNext, btnPrevious and Enter move currentStep
 * along. CreatePicture or CreateContainer works out the target size with screen-size fallbacks,
 * renders a solid, gradient or image background into a bitmap, saves it under the project's tmpImg
 * folder and registers the name and template fields. Every close writes the background settings
 * back, and getCreatedPictureNr hands the created number to the caller.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using ValvoTra.My;
using Resources = ValvoTra.My.Resources.Resources;

namespace ValvoTra
{
	public partial class frmPictureWizard : System.Windows.Forms.Form
	{
		/// <summary>
		/// Owns designer components such as the tooltip; the Dispose override releases it when
		/// disposing is true.
		/// </summary>
		private System.ComponentModel.IContainer components;

        /// <summary>
        /// Runs on every close, including Cancel, Escape, an early exit from Load and the Close at
        /// the end of creation, so background settings and window state are persisted even when
        /// nothing was created.
        /// </summary>
        private void frmPictureWizard_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
        {
            storeSettings();
            GlobalFile.SaveFormState(this, "");
        }

        /// <summary>
        /// One-based wizard step from 1 to 5, written only by setStep; the switches in KeyPress and
        /// btnNext use currentStep - 1, so their case 0 means step 1.
        /// </summary>
        private int currentStep;
		/// <summary>
		/// 0 creates a picture and 1 a container; only the byte constructor sets it, so the
		/// parameterless constructor leaves picture mode.
		/// </summary>
		private byte m_Mode;
		/// <summary>
		/// Receives the one-based picture number or the container number once creation succeeds; it
		/// stays 0 if nothing was created.
		/// </summary>
		private int m_createdPicture;
		/// <summary>
		/// Last value of nudNumber that the free-number search accepted; nudNumber_ValueChanged
		/// compares against it to pick the search direction and restores it when no free number is
		/// found. It starts at 0.
		/// </summary>
		private int m_lastValue;
		/// <summary>
		/// Container numbers already taken, filled in Load only in container mode and read only by
		/// the container branch of nudNumber_ValueChanged.
		/// </summary>
		private List<int> m_usedContainers;
		/// <summary>
		/// The form sees keys before the focused control because InitializeComponent sets
		/// KeyPreview, so Enter works as Next from any field and Escape as Cancel.
		/// </summary>
		private void frmPictureWizard_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			if (e.KeyChar == '\r')
			{
				// Marking the key handled up front keeps the focused control from also processing
				// the Enter.
				e.Handled = true;

				// Steps 2 and 4 always advance, step 1 needs a non-empty name and step 3 a checked
				// format radio, matching the conditions under which btnNext is shown; on step 5
				// Enter creates the item.
				switch (currentStep - 1)
				{
					case 0: //Schritt 1
						if (Operators.CompareString(txtName.Text, string.Empty, false) != 0)
						{
							// The finished step gets the OK icon before setStep gives the next
							// step its arrow icon.
							picStep1.BackgroundImage = Resources.button_ok;
							setStep(2);
						}
						break;
					case 1: //Schritt 2
						picStep2.BackgroundImage = Resources.button_ok;
						setStep(3);
						break;
					case 2: //Schritt 3
						if (rdbFormatStandard.Checked || rdbFormatUser.Checked)
						{
							picStep3.BackgroundImage = Resources.button_ok;
							setStep(4);
						}
						break;
					case 3: //Schritt 4
						picStep4.BackgroundImage = Resources.button_ok;
						setStep(5);
						break;
					// On the last step Enter creates the item for the current mode directly and
					// then sets the dialog result to OK.
					case 4:
						if (m_Mode == 1)
						{
							CreateContainer();
						}
						else if (m_Mode == 0)
						{
							CreatePicture();
						}

						DialogResult = System.Windows.Forms.DialogResult.OK;
						break;
				}
				e.Handled = true;
			}
			// Escape, character code 27, closes the form, which still runs FormClosing and stores
			// the settings.
			if (e.KeyChar == 27)
			{
				//Escape
				this.Close();
			}
		}

		private void frmPictureWizard_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			// F1 opens help through GlobalFile.CallHelp with a different topic argument for each
			// mode.
			if (e.KeyCode == System.Windows.Forms.Keys.F1)
			{
				//Help
				if (m_Mode == 0)
				{
					GlobalFile.CallHelp(this, 1510);
				}
				if (m_Mode == 1)
				{
					GlobalFile.CallHelp(this, 1710);
				}
			}

		}

		/// <summary>
		/// Order matters here: mode labels are set before translation, number limits before the
		/// start number, and nudNumber_ValueChanged is attached only near the end.
		/// </summary>
		private void frmPictureWizard_Load(object sender, System.EventArgs e)
		{
			// Restores the saved window state first; Width and Height are overwritten further
			// down.
			GlobalFile.LoadFormState(this, "");

			// Container mode swaps in container text keys and a 0 to 9999 number range; the keys
			// are resolved by the translation loop below, so these assignments must stay ahead of
			// it.
			if (m_Mode == 1)
			{
				chkEndApplication.Visible = false;

				Text = GlobalFile.Language.GetString("*frmContainerWizard");

				lblStep1.Text = "*frmContainerWizard_Step1";
				lblStep2.Text = "*frmContainerWizard_Step2";
				lblStep3.Text = "*frmContainerWizard_Step3";

				grpName.Text = "*frmContainerWizard_grpName";
				grpNumber.Text = "*frmContainerWizard_grpNumber";
				grpResolution.Text = "*frmContainerWizard_grpResolution";

				btnSetResolution.Visible = false;

				nudNumber.Minimum = 0;
				nudNumber.Maximum = 9999;
			}

			// Translation walks three levels of nesting: the form's children, their children and
			// the grandchildren. That reaches the radios inside grpImgMode and pnlGradients; a
			// control nested one level deeper would keep its key text.
			Text = GlobalFile.Language.GetString(Text);
			foreach (System.Windows.Forms.Control ctl in Controls)
			{
				ctl.Text = GlobalFile.Language.GetString(ctl.Text);
				foreach (System.Windows.Forms.Control ctl2 in ctl.Controls)
				{
					ctl2.Text = GlobalFile.Language.GetString(ctl2.Text);
					foreach (System.Windows.Forms.Control ctl3 in ctl2.Controls)
					{
						ctl3.Text = GlobalFile.Language.GetString(ctl3.Text);
					}
				}
			}
			// InitializeComponent spreads the step groups over an 884 by 810 client area, and
			// setStep moves the active one to (240, 10); this fixed outer size shows only the
			// overview, the active group and the buttons below them.
			Width = 647;
			Height = 408;

			// Picture mode stops at once when no number in the version's range is free, and the
			// return skips the rest of Load.
			if (m_Mode == 0)
			{
				//check Picture limitations
				if (!freePicturesAvailable())
				{
					Interaction.MsgBox(GlobalFile.Language.GetString("*maxPicCountReached"), MsgBoxStyle.Exclamation, null);
					Close();
					return;
				}

				// Lower bound for picture numbers; the upper bound follows the version table
				// below.
				nudNumber.Minimum = 1;
				// CALROZOVersion 4 maps to case 0. Example: version 6 gives case 2 with a limit of 8
				// pictures, and any value outside 4 to 8 gets 9999. freePicturesAvailable uses the
				// same table.
				switch ((int)GlobalFile.glbProject.CALROZOVersion - 4)
				{
					case 0:
						nudNumber.Maximum = 256;
						break;
					case 1:
						nudNumber.Maximum = 9999;
						break;
					case 2:
						nudNumber.Maximum = 8;
						break;
					case 3:
						nudNumber.Maximum = 9999;
						break;
					case 4:
						nudNumber.Maximum = 256;
						break;
					default:
						nudNumber.Maximum = 9999;
						break;
				}

				// The start number is set while nudNumber_ValueChanged is still detached, so no
				// search runs and m_lastValue stays 0. The value returned by
				// FrmBild.getFirstFreePicture must lie between the Minimum and the Maximum set
				// just above, or NumericUpDown rejects it.
				nudNumber.Value = FrmBild.getFirstFreePicture(1);
			}
			else if (m_Mode == 1)
			{
				//check Container limitations
				m_usedContainers = global::ValvoTra.Container.getUsedContainers();
				// A result from 0 to 9999 is a usable container number; anything else, such as a
				// negative value, is treated as no free container, so the form shows a message and
				// closes.
				int freeCont = global::ValvoTra.Container.getFirstFreeContainer();

				if ((freeCont >= 0) && (freeCont <= 9999))
				{
					nudNumber.Value = freeCont;
				}
				else
				{
					Interaction.MsgBox(GlobalFile.Language.GetString("*maxCntrCountReached"), MsgBoxStyle.Exclamation, null);
					Close();
					return;
				}
			}


			//Standardoptionen bestimmen
			txtFormatWidth.Text = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width.ToString();
			// Prefilling both text boxes raises WidthHeightChanged, which checks rdbFormatUser;
			// the explicit standard selection further down undoes that.
			txtFormatHeight.Text = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height.ToString();

			// Fills the list from GlobalFile.BildAuflösungen. Selecting item 0 raises
			// lstFormat_SelectedIndexChanged, which checks rdbFormatStandard.
			lstFormat.Items.Clear();
			int min = 0;
			int max = GlobalFile.BildAuflösungen.Length - 1;
			for (int i = min; i <= max; i++)
			{
				lstFormat.Items.Add(GlobalFile.BildAuflösungen[i]);
			}
			if (lstFormat.Items.Count > 0)
			{
				lstFormat.SelectedItem = lstFormat.Items[0];
			}

			// Needed because the text-box assignments above switched to the custom radio.
			rdbFormatStandard.Checked = true;

			// defaultPictureSize uses the form "WxH" with no spaces. List entries are compared
			// after removing spaces, so an entry "1024 x 768" matches "1024x768".
			if (Operators.CompareString(GlobalFile.glbProject.defaultPictureSize, string.Empty, false) != 0)
			{
				//try to select saved resolution
				bool found = false;
				int pos = 0;
				foreach (object item in lstFormat.Items)
				{
					if (Operators.CompareString(item.ToString().Replace(" ", string.Empty), GlobalFile.glbProject.defaultPictureSize, false) == 0)
					{
						found = true;
						lstFormat.SetSelected(pos, true);
						rdbFormatStandard.Checked = true;
						break;
					}
					pos++;
				}
				//if none fits, set resolution as user defined one
				if (!found)
				{
					// No list entry matched, so the saved size is split at its first "x":
					// "1280x1024" gives width "1280" and height "1024", and the custom radio is
					// checked.
					txtFormatWidth.Text = GlobalFile.glbProject.defaultPictureSize.Substring(0, GlobalFile.glbProject.defaultPictureSize.IndexOf("x"));
					txtFormatHeight.Text = GlobalFile.glbProject.defaultPictureSize.Substring(GlobalFile.glbProject.defaultPictureSize.IndexOf("x") + 1);
					rdbFormatUser.Checked = true;
				}
			}

			// Moves the info icon and the description label into the lower part of the area that
			// setStep gives the active group; BringToFront keeps lblDesc drawn above that group
			// box.
			picInfo.Left = 246;
			picInfo.Top = 255;

			lblDesc.Left = 276;
			lblDesc.Top = 255;
			lblDesc.BringToFront();

			//load settings
			loadSettings();
			// loadSettings may select either background mode, so the preview matching the restored
			// mode is drawn now.
			if (rdbColor.Checked) showColorPreview();
			else if (rdbPic.Checked) showPicPreview();

			// Attached only at this point so the programmatic Value assignments above bypass the
			// free-number search.
			nudNumber.ValueChanged += nudNumber_ValueChanged;
			// Setting txtBackground during loadSettings can enable Create through
			// txtBackground_TextChanged, so both buttons are reset here; setStep(1) turns them
			// back on only if txtName already holds non-blank text.
			btnCreatePicture.Enabled = false;
			btnNext.Visible = false;
			setStep(1);
		}

		/// <summary>
		/// Each case moves its group box to (240, 10) at 387 by 322, hides the other groups, bolds
		/// its overview label, gives its step icon the arrow and sets the description for the mode.
		/// Icons of other steps are left alone; callers set the OK marks before calling.
		/// </summary>
		private void setStep(int nr)
		{
			currentStep = nr;
			switch (nr - 1)
			{
				//Schritt 1
				case 0:
					grpName.Location = new System.Drawing.Point(240, 10);
					grpName.Size = new System.Drawing.Size(387, 322);

					grpName.Visible = true;
					grpNumber.Visible = false;
					grpResolution.Visible = false;
					grpBackground.Visible = false;
					grpTemplates.Visible = false;

					picStep1.BackgroundImage = Resources.button_rechts;
					btnPrevious.Visible = false;

					lblStep1.Font = new System.Drawing.Font(lblStep1.Font, System.Drawing.FontStyle.Bold);
					lblStep2.Font = new System.Drawing.Font(lblStep2.Font, System.Drawing.FontStyle.Regular);
					lblStep3.Font = new System.Drawing.Font(lblStep3.Font, System.Drawing.FontStyle.Regular);
					lblStep4.Font = new System.Drawing.Font(lblStep4.Font, System.Drawing.FontStyle.Regular);
					lblStepTemplates.Font = new System.Drawing.Font(lblStep4.Font, System.Drawing.FontStyle.Regular);
					if (m_Mode == 0)
					{
						lblDesc.Text = GlobalFile.Language.GetString("*frmPictureWizard_desc_Bildname");
					}
					else
					{
						lblDesc.Text = GlobalFile.Language.GetString("*frmContainerWizard_desc_Containername");
					}
					// TrimEnd makes a name of only spaces count as empty when returning to step 1,
					// although txtName_TextChanged accepts it while typing.
					if (txtName.Text.TrimEnd().Length > 0)
					{
						btnNext.Visible = true;
						btnCreatePicture.Enabled = true;
					}
					break;
				//Schritt2
				case 1:
					grpNumber.Location = new System.Drawing.Point(240, 10);
					grpNumber.Size = new System.Drawing.Size(387, 322);

					grpNumber.Visible = true;
					grpName.Visible = false;
					grpResolution.Visible = false;
					grpBackground.Visible = false;
					grpTemplates.Visible = false;

					lblStep1.Font = new System.Drawing.Font(lblStep1.Font, System.Drawing.FontStyle.Regular);
					lblStep2.Font = new System.Drawing.Font(lblStep2.Font, System.Drawing.FontStyle.Bold);
					lblStep3.Font = new System.Drawing.Font(lblStep3.Font, System.Drawing.FontStyle.Regular);
					lblStep4.Font = new System.Drawing.Font(lblStep4.Font, System.Drawing.FontStyle.Regular);
					lblStepTemplates.Font = new System.Drawing.Font(lblStep4.Font, System.Drawing.FontStyle.Regular);

					picStep2.BackgroundImage = Resources.button_rechts;
					btnPrevious.Visible = true;
					btnNext.Visible = true;
					if (m_Mode == 0)
					{
						lblDesc.Text = GlobalFile.Language.GetString("*frmPictureWizard_desc_Bildnummer");
					}
					else
					{
						lblDesc.Text = GlobalFile.Language.GetString("*frmContainerWizard_desc_Containernummer");
					}
					break;
				//Schritt3
				case 2:
					// In picture mode the number is checked against the project version's limit on
					// entering step 3; CheckPicLimitations only shows an information box and
					// leaves nudNumber unchanged.
					if (m_Mode == 0)
					{
						//Bei Bedarf Nummer anpassen um Limitationen zu berücksichtigen
						CheckPicLimitations();
					}

					grpResolution.Location = new System.Drawing.Point(240, 10);
					grpResolution.Size = new System.Drawing.Size(387, 322);

					grpResolution.Visible = true;
					grpName.Visible = false;
					grpNumber.Visible = false;
					grpBackground.Visible = false;
					grpTemplates.Visible = false;

					picStep3.BackgroundImage = Resources.button_rechts;

					lblStep1.Font = new System.Drawing.Font(lblStep1.Font, System.Drawing.FontStyle.Regular);
					lblStep2.Font = new System.Drawing.Font(lblStep2.Font, System.Drawing.FontStyle.Regular);
					lblStep3.Font = new System.Drawing.Font(lblStep3.Font, System.Drawing.FontStyle.Bold);
					lblStep4.Font = new System.Drawing.Font(lblStep4.Font, System.Drawing.FontStyle.Regular);
					lblStepTemplates.Font = new System.Drawing.Font(lblStep4.Font, System.Drawing.FontStyle.Regular);
					if (m_Mode == 0)
					{
						lblDesc.Text = GlobalFile.Language.GetString("*frmPictureWizard_desc_Auflösung");
					}
					else
					{
						lblDesc.Text = GlobalFile.Language.GetString("*frmContainerWizard_desc_Auflösung");
					}
					// Load always checks one of the two format radios, so Next is normally visible
					// on this step.
					if (rdbFormatStandard.Checked || rdbFormatUser.Checked)
					{
						btnNext.Visible = true;
					}
					else
					{
						btnNext.Visible = false;
					}
					break;
				//Schritt 4
				case 3:
					btnNext.Visible = true;

					grpBackground.Location = new System.Drawing.Point(240, 10);
					grpBackground.Size = new System.Drawing.Size(387, 322);

					grpBackground.Visible = true;
					grpName.Visible = false;
					grpNumber.Visible = false;
					grpResolution.Visible = false;
					grpTemplates.Visible = false;

					picStep4.BackgroundImage = Resources.button_rechts;

					lblStep1.Font = new System.Drawing.Font(lblStep1.Font, System.Drawing.FontStyle.Regular);
					lblStep2.Font = new System.Drawing.Font(lblStep2.Font, System.Drawing.FontStyle.Regular);
					lblStep3.Font = new System.Drawing.Font(lblStep3.Font, System.Drawing.FontStyle.Regular);
					lblStep4.Font = new System.Drawing.Font(lblStep4.Font, System.Drawing.FontStyle.Bold);
					lblStepTemplates.Font = new System.Drawing.Font(lblStep4.Font, System.Drawing.FontStyle.Regular);
					if (m_Mode == 0)
					{
						lblDesc.Text = GlobalFile.Language.GetString("*frmPictureWizard_desc_Hintergrund");
					}
					else
					{
						lblDesc.Text = GlobalFile.Language.GetString("*frmContainerWizard_desc_Hintergrund");
					}
					// The keep-size preview is scaled by the target resolution, which may have
					// changed in step 3, so it is redrawn on entry.
					if (rdbPic.Checked)
					{
						showPicPreview();
					}
					break;
				//Schritt 5
				case 4:
					// On the last step Next disappears and Create is enabled without a name check,
					// because step 1 shows Next only when a name exists.
					btnCreatePicture.Enabled = true;
					btnNext.Visible = false;

					grpTemplates.Location = new System.Drawing.Point(240, 10);
					grpTemplates.Size = new System.Drawing.Size(387, 322);

					grpTemplates.Visible = true;
					grpBackground.Visible = false;
					grpName.Visible = false;
					grpNumber.Visible = false;
					grpResolution.Visible = false;

					picStepTemplates.BackgroundImage = Resources.button_rechts;

					lblStep1.Font = new System.Drawing.Font(lblStep1.Font, System.Drawing.FontStyle.Regular);
					lblStep2.Font = new System.Drawing.Font(lblStep2.Font, System.Drawing.FontStyle.Regular);
					lblStep3.Font = new System.Drawing.Font(lblStep3.Font, System.Drawing.FontStyle.Regular);
					lblStep4.Font = new System.Drawing.Font(lblStep4.Font, System.Drawing.FontStyle.Regular);
					lblStepTemplates.Font = new System.Drawing.Font(lblStepTemplates.Font, System.Drawing.FontStyle.Bold);
					if (m_Mode == 0)
					{
						lblDesc.Text = GlobalFile.Language.GetString("*frmPictureWizard_desc_Templates");
					}
					else
					{
						lblDesc.Text = GlobalFile.Language.GetString("*frmContainerWizard_desc_Templates");
					}
					break;
			}
		}

		/// <summary>
		/// Only version offsets 0 and 2 are checked, against 256 and 8; offset 1 allows up to 9999,
		/// and any other offset shows nothing.
		/// </summary>
		private void CheckPicLimitations()
		{
			switch ((int)GlobalFile.glbProject.CALROZOVersion - 4)
			{
				case 0: //4.3 CALROZO regulated
					if (decimal.Compare(nudNumber.Value, 256) > 0)
					{
						Interaction.MsgBox(GlobalFile.Language.GetString("*CALROZOWarning_Pic_Net"), MsgBoxStyle.Information, GlobalFile.Language.GetString("*CALROZOWarning_Limitation"));
					}
					break;
				case 1: //5.1
					//9999, Prüfung hier nicht notwendig
					break;
				case 2: //LAN
					if (decimal.Compare(nudNumber.Value, 8) > 0)
					{
						Interaction.MsgBox(GlobalFile.Language.GetString("*CALROZOWarning_Pic_Net"), MsgBoxStyle.Information, GlobalFile.Language.GetString("*CALROZOWarning_Limitation"));
					}
					break;
			}
		}

		private void btnNext_Click(object sender, System.EventArgs e)
		{
			// Only steps 1 to 4 have a successor; the step being left gets the OK icon before the
			// wizard moves on.
			if (currentStep <= 4)
			{
				switch (currentStep - 1)
				{
					case 0:
						picStep1.BackgroundImage = Resources.button_ok;
						break;
					case 1:
						picStep2.BackgroundImage = Resources.button_ok;
						break;
					case 2:
						picStep3.BackgroundImage = Resources.button_ok;
						break;
					case 3:
						picStep4.BackgroundImage = Resources.button_ok;
						break;
				}
				setStep(currentStep + 1);
			}
		}

		private void btnPrevious_Click(object sender, System.EventArgs e)
		{
			// Going back marks the step being left, not the one being entered; for example from
			// step 3 the switch value is 1 and picStep3 gets OK if a format is chosen, otherwise
			// its icon is cleared.
			if (currentStep >= 2)
			{
				switch (currentStep - 2)
				{
					case 0:
						picStep2.BackgroundImage = Resources.button_ok;
						break;
					case 1:
						if (rdbFormatStandard.Checked || rdbFormatUser.Checked)
						{
							picStep3.BackgroundImage = Resources.button_ok;
						}
						else
						{
							picStep3.BackgroundImage = null;
						}
						break;
					case 2:
						if (rdbColor.Checked || rdbPic.Checked)
						{
							picStep4.BackgroundImage = Resources.button_ok;
						}
						else
						{
							picStep4.BackgroundImage = null;
						}
						break;
					case 3:
						// Leaving step 5 marks the templates step as done.
						picStepTemplates.BackgroundImage = Resources.button_ok;
						break;
				}
				setStep(currentStep - 1);
			}
		}

		/// <summary>
		/// Picture mode with an empty path is refused before anything changes; otherwise the
		/// project is flagged as changed and the result set to OK before the creation method runs.
		/// </summary>
		private void btnCreatePicture_Click(object sender, System.EventArgs e)
		{
			//Prüfen auf selektiertes Bild
			if (rdbPic.Checked && Operators.CompareString(txtBackground.Text, string.Empty, false) == 0)
			{
				Interaction.MsgBox(GlobalFile.Language.GetString("*frmPictureWizard_NoImageSelected"), MsgBoxStyle.Exclamation, null);
				return;
			}

			GlobalFile.SetChangeFlag(true);

			DialogResult = System.Windows.Forms.DialogResult.OK;

			if (m_Mode == 1)
			{
				CreateContainer();
			}
			else if (m_Mode == 0)
			{
				CreatePicture();
			}
		}

		/// <summary>
		/// Gets the number, makes sure it is free, works out the size, renders the background into
		/// tmpImg, then records the name, adds the optional template fields and refreshes the open
		/// views. A taken number skips all of this and only closes the form.
		/// </summary>
		private void CreatePicture()
		{
			int imgWidth = default, imgHeight = default;

			//Value = field Nr in array
			int Nr = System.Convert.ToInt32(nudNumber.Value);
			string numer = "";
			//Prüfe für Bildnummer, ob dort noch ein tmpBild oder ein Bild liegt
			numer = CheckForFreePicture(Nr);
			if (Operators.CompareString(numer, "", false) != 0)
			{
				//decrease because of 0 index in array
				Nr--;

				// A custom width must parse to 1 through 16000 and a height to 1 through 3000; any
				// other value falls back to the primary screen's dimension. For example "20000"
				// wide becomes the screen width.
				if (rdbFormatUser.Checked)
				{
					if (!int.TryParse(txtFormatWidth.Text, out imgWidth) || imgWidth <= 0 || imgWidth > 16000)
					{
						imgWidth = Conversions.ToInteger(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width.ToString());
					}
					if (!int.TryParse(txtFormatHeight.Text, out imgHeight) || imgHeight <= 0 || imgHeight > 3000)
					{
						imgHeight = Conversions.ToInteger(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height.ToString());
					}
				}
				else if (rdbFormatStandard.Checked)
				{
					if (!(lstFormat.SelectedIndex == -1))
					{
						if (lstFormat.SelectedItem != null)
						{
							// A list entry such as "800x600" splits into "800" and "600";
							// int.TryParse accepts surrounding spaces, so "800 x 600" also gives
							// 800 and 600.
							string[] WH = lstFormat.SelectedItem.ToString().Split('x');
							if ((WH != null) && (WH.Length == 2))
							{
								if (!int.TryParse(WH[0], out imgWidth) || imgWidth <= 0 || imgWidth > 16000)
								{
									imgWidth = Conversions.ToInteger(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width.ToString());
								}
								if (!int.TryParse(WH[1], out imgHeight) || imgHeight <= 0 || imgHeight > 3000)
								{
									imgHeight = Conversions.ToInteger(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height.ToString());
								}
							}
						}
					}
				}
				else
				{
					imgWidth = Conversions.ToInteger(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width.ToString());
					imgHeight = Conversions.ToInteger(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height.ToString());
				}

				//Kontrollieren ob _tmpImg-Verzeichnis exisitiert
				string tmpImgPath = Path.Combine(GlobalFile.glbProject.Path, "tmpImg");
				if (!Directory.Exists(tmpImgPath))
				{
					Directory.CreateDirectory(tmpImgPath);
				}

				if (rdbColor.Checked)
				{
					// 24 bits per pixel, so the saved background has no alpha channel.
					Bitmap img = new Bitmap(imgWidth, imgHeight, PixelFormat.Format24bppRgb);
					Graphics g = Graphics.FromImage(img);
					Brush b = new System.Drawing.SolidBrush(lblBackgroundColor.BackColor);

					// switch (true) with guards picks the first gradient radio that is checked, in
					// the order shown. The None case keeps the solid brush created above, and
					// default applies only when no gradient radio is checked.
					switch (true)
					{
						case var @case when @case == rdbGradientNone.Checked:
							break;
						case var case1 when case1 == rdbGradientHorizontal.Checked:
							b = new System.Drawing.Drawing2D.LinearGradientBrush(new Rectangle(0, 0, imgWidth, imgHeight), lblBackgroundColor.BackColor, lblSecondaryColor.BackColor, System.Drawing.Drawing2D.LinearGradientMode.Horizontal);
							break;
						case var case2 when case2 == rdbGradientVertical.Checked:
							b = new System.Drawing.Drawing2D.LinearGradientBrush(new Rectangle(0, 0, imgWidth, imgHeight), lblBackgroundColor.BackColor, lblSecondaryColor.BackColor, System.Drawing.Drawing2D.LinearGradientMode.Vertical);
							break;
						case var case3 when case3 == rdbGradientDiagonal1.Checked:
							b = new System.Drawing.Drawing2D.LinearGradientBrush(new Rectangle(0, 0, imgWidth, imgHeight), lblBackgroundColor.BackColor, lblSecondaryColor.BackColor, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal);
							break;
						case var case4 when case4 == rdbGradientDiagonal2.Checked:
							b = new System.Drawing.Drawing2D.LinearGradientBrush(new Rectangle(0, 0, imgWidth, imgHeight), lblBackgroundColor.BackColor, lblSecondaryColor.BackColor, System.Drawing.Drawing2D.LinearGradientMode.BackwardDiagonal);
							break;
						default:
							b = new System.Drawing.SolidBrush(lblBackgroundColor.BackColor);
							break;
					}

					// The brush covers the whole bitmap; a gradient brush built on the same
					// rectangle runs from the primary color at one edge or corner to the secondary
					// color at the opposite one.
					g.FillRectangle(b, 0, 0, imgWidth, imgHeight);
					b = null;

					// The same bitmap is written twice, as BILD_<number>.bmp and as
					// BILD_<number>.png.
					img.Save(Path.Combine(tmpImgPath, "BILD_" + numer + ".bmp"), ImageFormat.Bmp);
					img.Save(Path.Combine(tmpImgPath, "BILD_" + numer + ".png"), ImageFormat.Png);
					img.Dispose();
				}
				else if (rdbPic.Checked)
				{
					// The source image is drawn onto a new bitmap of the target size; the two
					// saves use the same BILD_<number> base name as the color branch.
					string imgName = Path.Combine(GlobalFile.glbProject.Path, "tmpImg/BILD_" + numer);
					try
					{
						FileStream imgFileStream = new FileStream(txtBackground.Text, FileMode.Open, FileAccess.Read);
						Image img = Image.FromStream(imgFileStream);
						imgFileStream.Close();
						Bitmap bmp = new Bitmap(imgWidth, imgHeight, PixelFormat.Format24bppRgb);
						Graphics g = Graphics.FromImage(bmp);
						Rectangle imgRect = new Rectangle(0, 0, img.Width, img.Height);

						// Keep size fills with the primary color and draws the image at its own
						// pixel size from the top-left corner, so an 800 by 600 image in a 1024 by
						// 768 picture leaves 224 pixels on the right and 168 at the bottom in that
						// color, while a larger image is cropped. Adjust size stretches the image
						// over the whole bitmap.
						if (rdbKeepSize.Checked)
						{
							//clear with background color
							g.Clear(lblBackgroundColor.BackColor);
							g.DrawImage(img, new Rectangle(0, 0, img.Width, img.Height), imgRect, GraphicsUnit.Pixel);
						}
						else
						{
							g.DrawImage(img, new Rectangle(0, 0, bmp.Width, bmp.Height), imgRect, GraphicsUnit.Pixel);
						}

						bmp.Save(imgName + ".bmp", ImageFormat.Bmp);
						bmp.Save(imgName + ".png", ImageFormat.Png);
					}
					catch (System.IO.FileNotFoundException ex)
					{
						Interaction.MsgBox(GlobalFile.Language.GetString("*frmPictureWizard_NotFound"), MsgBoxStyle.Exclamation, null);
						return;
					}
					catch (System.ArgumentException ex)
					{
						Interaction.MsgBox(GlobalFile.Language.GetString("*frmPictureWizard_NoValidPic"), MsgBoxStyle.Exclamation, null);
						return;
					}
					catch (Exception ex)
					{
						Interaction.MsgBox(GlobalFile.Language.GetString("*frmPictureWizard_OtherError"), MsgBoxStyle.Exclamation, null);
						return;
					}
				}

				// Registration uses the zero-based index computed above.
				GlobalFile.glbProject.BildNamen[Nr] = txtName.Text;
				GlobalFile.glbProject.BildBackgroundPicture[Nr] = GlobalFile.glbProject.Path + "/BILD_" + numer + ".png";

				//wenn Bildliste nicht neu erstellt wurde, dann neuen Eintrag einfügen
				if (GlobalFile.frmPictureListe0 != null && GlobalFile.frmPictureListe0.Visible)
				{
					GlobalFile.frmPictureListe0.AddProjekt2List();
					GlobalFile.frmPictureListe0.Activate();
				}

				// The end-application field is placed at (0, 0) as field number 0 on the new
				// picture. Its symbol is the shared file 00\00.png under SymbolPath: an existing
				// file lends its size, otherwise the first available source is copied or converted
				// there and the size is set to 48 or 32 pixels square. If no source exists, the
				// field keeps its initial size.
				if (chkEndApplication.Checked)
				{
					Feld_ApplikationEnde FeldApp = new Feld_ApplikationEnde();
					FeldApp.BildNr = System.Convert.ToInt32(nudNumber.Value);
					FeldApp.FeldNummer = 0;
					if (File.Exists(GlobalFile.SymbolPath + "00\\00.png"))
					{
						// The field's size properties are copied into locals because properties
						// cannot be passed by ref; the results are written back afterwards.
						int w2 = FeldApp.Width, h2 = FeldApp.Height; GlobalFile.GetImageWH(GlobalFile.SymbolPath + "00\\00.png", ref w2, ref h2); FeldApp.Height = h2; FeldApp.Width = w2;
					}
					else
					{
						// An empty or null SymbolDirectory falls back to a CALLAROSymbols folder
						// under AppPath; this directory is used only for the second source.
						string symbolDir = GlobalFile.SymbolDirectory;
						if (symbolDir == null || symbolDir.Length < 1)
						{
							symbolDir = Path.Combine(GlobalFile.AppPath, "CALLAROSymbols");
						}
						if (!Directory.Exists(GlobalFile.SymbolPath + "00\\"))
						{
							Directory.CreateDirectory(GlobalFile.SymbolPath + "00\\");
						}
						if (File.Exists(GlobalFile.SysPath + "exit.png"))
						{
							File.Copy(GlobalFile.SysPath + "exit.png", GlobalFile.SymbolPath + "00\\00.png", true);
							FeldApp.Width = 48;
							FeldApp.Height = 48;
						}
						else if (File.Exists(Path.Combine(symbolDir, "Allgemein\\Button\\Style 1\\Blau\\32\\Out_Button_Blue_32px.png")))
						{
							File.Copy(Path.Combine(symbolDir, "Allgemein\\Button\\Style 1\\Blau\\32\\Out_Button_Blue_32px.png"), GlobalFile.SymbolPath + "00\\00.png", true);
							FeldApp.Width = 32;
							FeldApp.Height = 32;
						}
						else if (File.Exists(Path.Combine(GlobalFile.AppPath, "Vissymbo\\24\\15.bmp")))
						{
							ConvertImageAsPNG(Path.Combine(GlobalFile.AppPath, "Vissymbo\\24\\15.bmp"), GlobalFile.SymbolPath + "00\\00.png");
							FeldApp.Width = 32;
							FeldApp.Height = 32;
						}
					}
					FeldApp.AnzeigeAls = 1;
					FeldApp[0] = 0;
					FeldApp.Transparent = true;
					// The symbol at index 0 points at the shared 00\00.png path, whichever source
					// filled it.
					FeldApp.set_SymbolName(0, GlobalFile.SymbolPath + "00\\00.png");
					FeldApp.Left = 0;
					FeldApp.Top = 0;

					GlobalFile.glbProject.fieldProperties.Add(FeldApp);
				}

				// The menu field is placed at x = 60; its field number is 1 when the
				// end-application field already took 0, otherwise 0, so the two never share a
				// number.
				if (chkMenu.Checked)
				{
					Feld_Menü FeldMenü = new Feld_Menü();
					FeldMenü.BildNr = System.Convert.ToInt32(nudNumber.Value);
					if (chkEndApplication.Checked)
					{
						FeldMenü.FeldNummer = 1;
					}
					else
					{
						FeldMenü.FeldNummer = 0;
					}
					//Standardposition = linkes, oberes Bildeck
					FeldMenü.Left = 60;
					FeldMenü.Top = 0;

					GlobalFile.glbProject.fieldProperties.Add(FeldMenü);
				}
				//selektiere neuangelegtes Bild falls möglich
				if (GlobalFile.frmPictureListe0 != null && GlobalFile.frmPictureListe0.Visible)
				{
					//ggf. Bildmode setzen
					if (GlobalFile.frmPictureListe0.CurrentMode != EditingMode.Picture)
					{
						// The list is switched to picture mode first so that setSelected, which
						// gets the one-based number, selects a picture row.
						GlobalFile.frmPictureListe0.setEditingMode(EditingMode.Picture);
					}

					//Selektion
					GlobalFile.frmPictureListe0.setSelected(Nr + 1);
					GlobalFile.frmPictureListe0.Activate();
				}

				//wenn Projektbaum noch existiert dann aktualisieren
				if (GlobalFile.frm_ProjectTreeview0 != null)
				{
					GlobalFile.frm_ProjectTreeview0.VonAussenAktualisieren();
				}
				// Stored one-based again, matching nudNumber.
				m_createdPicture = Nr + 1;
				GlobalFile.SetChangeFlag(true);
			}

			// Reached whenever no exception branch returned, including when the number was taken
			// and nothing was created.
			Close();
		}

		/// <summary>
		/// Reads an image and writes it to destFilename as PNG. A missing source returns quietly,
		/// as do null or empty names and a destination equal to the source ignoring case, so a file
		/// is never rewritten onto itself. Errors are logged, not thrown, and finally releases the
		/// stream and the image.
		/// </summary>
		public static void ConvertImageAsPNG(string srcFilename, string destFilename)
		{
			if (!File.Exists(srcFilename))
			{
				return;
			}
			FileStream imgFileStream = null;
			Image img = null;

			try
			{
				if ((srcFilename != null) && (Operators.CompareString(srcFilename, string.Empty, false) != 0) &&
					(destFilename != null) && (Operators.CompareString(destFilename, string.Empty, false) != 0) &&
					(string.Compare(srcFilename, destFilename, true) != 0))
				{
					imgFileStream = new FileStream(srcFilename, FileMode.Open, FileAccess.Read);
					img = Image.FromStream(imgFileStream);
					img.Save(destFilename, ImageFormat.Png);
				}
			}
			catch (Exception ex)
			{
				GlobalFile.WriteToErrorLog(ex.ToString());
			}
			finally
			{
				if (imgFileStream != null)
				{
					imgFileStream.Close();
					imgFileStream.Dispose();
					imgFileStream = null;
				}
				if (img != null)
				{
					img.Dispose();
					img = null;
				}
			}
		}

		/// <summary>
		/// Unlike CreatePicture this uses the number as is, with 0 allowed in container mode, does
		/// not check CheckForFreePicture, and writes four files per container. It also opens the
		/// new container for editing.
		/// </summary>
		private void CreateContainer()
		{
			int Nr = System.Convert.ToInt32(nudNumber.Value);
			// Width and height start at 1, so a standard selection that is missing or does not
			// split into two parts gives a 1 by 1 bitmap instead of a zero size.
			int imgWidth = 1;
			int imgHeight = 1;
			if (rdbFormatUser.Checked)
			{
				if (!int.TryParse(txtFormatWidth.Text, out imgWidth) || imgWidth <= 0 || imgWidth > 16000)
				{
					imgWidth = Conversions.ToInteger(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width.ToString());
				}
				if (!int.TryParse(txtFormatHeight.Text, out imgHeight) || imgHeight <= 0 || imgHeight > 3000)
				{
					imgHeight = Conversions.ToInteger(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height.ToString());
				}
			}
			else if (rdbFormatStandard.Checked)
			{
				if (!(lstFormat.SelectedIndex == -1))
				{
					if (lstFormat.SelectedItem != null)
					{
						string[] WH = lstFormat.SelectedItem.ToString().Split('x');
						if ((WH != null) && (WH.Length == 2))
						{
							if (!int.TryParse(WH[0], out imgWidth) || imgWidth <= 0 || imgWidth > 16000)
							{
								imgWidth = Conversions.ToInteger(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width.ToString());
							}
							if (!int.TryParse(WH[1], out imgHeight) || imgHeight <= 0 || imgHeight > 3000)
							{
								imgHeight = Conversions.ToInteger(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height.ToString());
							}
						}
					}
				}
			}
			else
			{
				imgWidth = Conversions.ToInteger(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width.ToString());
				imgHeight = Conversions.ToInteger(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height.ToString());
			}

			//Kontrollieren ob _tmpImg-Verzeichnis exisitiert
			string tmpImgPath = GlobalFile.glbProject.Path;
			// The folder path is built with "/", and the saves below append "/tmpImg/" to the
			// project path the same way.
			if (!tmpImgPath.EndsWith("/")) tmpImgPath += "/";
			tmpImgPath += "tmpImg";
			if (!Directory.Exists(tmpImgPath))
			{
				Directory.CreateDirectory(tmpImgPath);
			}

			List<Feld> L_Fields = new List<Feld>();
			//Add Menü field if applicable
			if (chkMenu.Checked)
			{
				L_Fields.Add(new Feld_Menü());
			}

			Bitmap img = new Bitmap(imgWidth, imgHeight, PixelFormat.Format24bppRgb);

			//save as file
			string Nr_S = "";
			// Numbers below 1000 are padded to three digits: 7 becomes "007", 42 becomes "042",
			// and 1234 stays "1234".
			if (Nr < 1000)
			{
				Nr_S = Strings.Format(Nr, "000");
			}
			else
			{
				Nr_S = Nr.ToString();
			}

			if (rdbColor.Checked)
			{
				Graphics g = Graphics.FromImage(img);
				Brush b = new System.Drawing.SolidBrush(lblBackgroundColor.BackColor);

				switch (true)
				{
					case var @case when @case == rdbGradientNone.Checked:
						break;
					case var case1 when case1 == rdbGradientHorizontal.Checked:
						b = new System.Drawing.Drawing2D.LinearGradientBrush(new Rectangle(0, 0, imgWidth, imgHeight), lblBackgroundColor.BackColor, lblSecondaryColor.BackColor, System.Drawing.Drawing2D.LinearGradientMode.Horizontal);
						break;
					case var case2 when case2 == rdbGradientVertical.Checked:
						b = new System.Drawing.Drawing2D.LinearGradientBrush(new Rectangle(0, 0, imgWidth, imgHeight), lblBackgroundColor.BackColor, lblSecondaryColor.BackColor, System.Drawing.Drawing2D.LinearGradientMode.Vertical);
						break;
					case var case3 when case3 == rdbGradientDiagonal1.Checked:
						b = new System.Drawing.Drawing2D.LinearGradientBrush(new Rectangle(0, 0, imgWidth, imgHeight), lblBackgroundColor.BackColor, lblSecondaryColor.BackColor, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal);
						break;
					case var case4 when case4 == rdbGradientDiagonal2.Checked:
						b = new System.Drawing.Drawing2D.LinearGradientBrush(new Rectangle(0, 0, imgWidth, imgHeight), lblBackgroundColor.BackColor, lblSecondaryColor.BackColor, System.Drawing.Drawing2D.LinearGradientMode.BackwardDiagonal);
						break;
					default:
						b = new System.Drawing.SolidBrush(lblBackgroundColor.BackColor);
						break;
				}

				g.FillRectangle(b, 0, 0, imgWidth, imgHeight);
				b = null;

				// Each container is written as Cntr_<number> and CntrV<number>, each in BMP and
				// PNG, from the same bitmap.
				img.Save(GlobalFile.glbProject.Path + "/tmpImg/Cntr_" + Nr_S + ".bmp", ImageFormat.Bmp);
				img.Save(GlobalFile.glbProject.Path + "/tmpImg/Cntr_" + Nr_S + ".png", System.Drawing.Imaging.ImageFormat.Png);
				//LanneTec cannot read containers in format .png, therefore create these files in both Save Format s
				img.Save(GlobalFile.glbProject.Path + "/tmpImg/CntrV" + Nr_S + ".bmp", ImageFormat.Bmp);
				img.Save(GlobalFile.glbProject.Path + "/tmpImg/CntrV" + Nr_S + ".png", System.Drawing.Imaging.ImageFormat.Png);
				img.Dispose();
			}
			else if (rdbPic.Checked)
			{
				try
				{
					FileStream imgFileStream = new FileStream(txtBackground.Text, FileMode.Open, FileAccess.Read);
					Image img2 = Image.FromStream(imgFileStream);
					imgFileStream.Close();
					Graphics g = Graphics.FromImage(img);
					Rectangle imgRect = new Rectangle(0, 0, img2.Width, img2.Height);

					// Same keep-size and adjust-size rules as in CreatePicture, drawn into the
					// bitmap allocated above.
					if (rdbKeepSize.Checked)
					{
						g.Clear(lblBackgroundColor.BackColor);
						g.DrawImage(img2, new Rectangle(0, 0, img2.Width, img2.Height), imgRect, GraphicsUnit.Pixel);
					}
					else
					{
						g.DrawImage(img2, new Rectangle(0, 0, img.Width, img.Height), imgRect, GraphicsUnit.Pixel);
					}

					img.Save(GlobalFile.glbProject.Path + "/tmpImg/Cntr_" + Nr_S + ".bmp", ImageFormat.Bmp);
					img.Save(GlobalFile.glbProject.Path + "/tmpImg/Cntr_" + Nr_S + ".png", System.Drawing.Imaging.ImageFormat.Png);
					//LanneTec cannot read containers in format .png, therefore create these files in both Save Format s
					img.Save(GlobalFile.glbProject.Path + "/tmpImg/CntrV" + Nr_S + ".bmp", ImageFormat.Bmp);
					img.Save(GlobalFile.glbProject.Path + "/tmpImg/CntrV" + Nr_S + ".png", System.Drawing.Imaging.ImageFormat.Png);
				}
				catch (System.IO.FileNotFoundException ex)
				{
					Interaction.MsgBox(GlobalFile.Language.GetString("*frmPictureWizard_NotFound"), MsgBoxStyle.Exclamation, null);
					return;
				}
				catch (System.ArgumentException ex)
				{
					Interaction.MsgBox(GlobalFile.Language.GetString("*frmPictureWizard_NoValidPic"), MsgBoxStyle.Exclamation, null);
					return;
				}
				catch (Exception ex)
				{
					Interaction.MsgBox(GlobalFile.Language.GetString("*frmPictureWizard_OtherError"), MsgBoxStyle.Exclamation, null);
					return;
				}
			}

			//Anzeige speichern
			if (GlobalFile.frmPictureListe0 != null)
			{
				if (GlobalFile.frmPictureListe0.CurrentMode != EditingMode.Container)
				{
					GlobalFile.frmPictureListe0.setEditingMode(EditingMode.Container);
				}
				if (!GlobalFile.frmPictureListe0.Visible)
				{
					GlobalFile.frmPictureListe0.Show();
				}
			}

			//Namen in glbProject speichern
			if (GlobalFile.glbProject.ContainerNames.Length <= Nr)
			{
				GlobalFile.glbProject.ContainerNames = (string[])Utils.CopyArray(GlobalFile.glbProject.ContainerNames, new string[Nr + 1]);

			}

			GlobalFile.glbProject.ContainerNames[Nr] = txtName.Text;

			//add template fields to created container
			Container newCnt = new Container(Nr, false);
			if (chkMenu.Checked)
			{
				if (GlobalFile.glbProject.loadedContainers == null)
				{
					GlobalFile.glbProject.loadedContainers = new List<ContainerData>();
				}
				Feld_Menü FeldMenü = new Feld_Menü();
				FeldMenü.Left = 0;
				FeldMenü.Top = 0;
				FeldMenü.FeldNummer = 0;

				newCnt.getData().FieldList.Add(FeldMenü);

			}

			//wenn Bildliste nicht neu erstellt wurde, dann neuen Eintrag einfügen
			if (GlobalFile.frmPictureListe0 != null)
			{
				// The list is refreshed and the new container selected before it is opened with
				// Edit.
				GlobalFile.frmPictureListe0.AddContainers2List();
				GlobalFile.frmPictureListe0.setSelected(Nr);
			}

			//Container zeichnen
			newCnt.Edit();
			// For containers the stored value is the number itself, which may be 0.
			m_createdPicture = Nr;
			Close();
		}

		/// <summary>
		/// Returns the zero-padded file number for Nr when it is free and an empty string when it
		/// is taken; values below 1 are raised to 1 first.
		/// </summary>
		private string CheckForFreePicture(int Nr)
		{
			if (Nr < 1)
				Nr = 1;
			string Nr_S = string.Empty;

			//Wandlung in 3stellien String
			if (Nr < 1000)
			{
				Nr_S = Strings.Format(Nr, "000");
			}
			else
			{
				Nr_S = Nr.ToString();
			}

			//Prüfung das Bild nicht schon vergeben ist über Bildliste falls vorhanden
			if (GlobalFile.frmPictureListe0 != null)
			{
				// With the picture list open, its grid is the reference: Conversion.Val reads the
				// leading number of each cell in column clmNr, and any row equal to Nr marks it as
				// taken.
				int clmNr = GlobalFile.frmPictureListe0.dgvPictures.Columns["clmNr"].Index;
				long i = 0;
				long loopTo = (long)(GlobalFile.frmPictureListe0.dgvPictures.RowCount - 1);
				for (i = 0; i <= loopTo; i++)
				{
					if (Conversion.Val(GlobalFile.frmPictureListe0.dgvPictures[clmNr, (int)i].Value) == Nr)
					{
						//number taken
						return string.Empty;
					}
					//no number taken, go on
                }
				return Nr_S;
			}
			else
			{
				// Without the list, BildBackgroundPicture index i stands for picture i + 1, so
				// only index Nr - 1 decides. CompareString treats null like an empty string, so
				// empty entries count as free. The loop reads indices 0 to 9998, so the array must
				// hold at least 9999 entries.
				int i = 0;
				do
				{
					if (Operators.CompareString(GlobalFile.glbProject.BildBackgroundPicture[i], null, false) != 0)
					{
						if (i + 1 == Nr)
						{
							//number taken
							return string.Empty;
						}
					}
					i += 1;
				}
				while (i <= 9998);

				return Nr_S;
			}
		}

		/// <summary>
		/// One-based picture number or container number of the item just created, or 0 when the
		/// wizard closed without creating one.
		/// </summary>
		public int getCreatedPictureNr
		{
			get
			{
				return m_createdPicture;
			}
		}

		private void txtName_TextChanged(object sender, System.EventArgs e)
		{
			// Any character counts as text here, spaces included.
			if (txtName.Text.Length > 0)
			{
				btnNext.Visible = true;
				btnCreatePicture.Enabled = true;
			}
			else
			{
				btnNext.Visible = false;
				btnCreatePicture.Enabled = false;
			}
		}

		private void btnCancel_Click(object sender, System.EventArgs e)
		{
			Close();
		}

		/// <summary>
		/// CheckedChanged also fires when the radio is unchecked, so this runs when switching to
		/// the custom format as well; it makes sure a list entry is selected.
		/// </summary>
		private void rdbFormatStandard_CheckedChanged(object sender, System.EventArgs e)
		{
			if (lstFormat.SelectedIndex == -1)
			{
				lstFormat.SelectedIndex = 0;
			}

			btnNext.Visible = true;
		}

		private void rdbFormatUser_CheckedChanged(object sender, System.EventArgs e)
		{
			// Next is shown only when both size boxes hold text; this handler never hides it.
			if (Operators.CompareString(txtFormatHeight.Text, string.Empty, false) != 0 && Operators.CompareString(txtFormatWidth.Text, string.Empty, false) != 0)
			{
				btnNext.Visible = true;
			}
		}

		/// <summary>
		/// True only for an existing file whose extension, compared in lower case, is .bmp or .png;
		/// for example "Back.PNG" passes and "back.jpg" does not.
		/// </summary>
		private bool checkFile(string path)
		{
			if (File.Exists(path))
			{
				if (Operators.CompareString(Path.GetExtension(path).ToLower(), ".bmp", false) == 0 || Operators.CompareString(Path.GetExtension(path).ToLower(), ".png", false) == 0)
				{
					return true;
				}
			}
			return false;
		}

		/// <summary>
		/// Keep size draws the image scaled by preview size over target size, so the preview shows
		/// how much of the picture it will cover. Adjust size copies the image and lets the Zoom
		/// layout shrink it into the box. Without an existing file the box is filled with the
		/// form's gray. Any exception is logged and reported.
		/// </summary>
		private void showPicPreview()
		{
            try
            {
                if (File.Exists(txtBackground.Text))
                {
                    if (rdbKeepSize.Checked)
                    {
                        int w = default, h = default;
                        if (rdbFormatUser.Checked)
                        {
                            if (!int.TryParse(txtFormatWidth.Text, out w) || w <= 0 || w > 16000)
                            {
                                w = Conversions.ToInteger(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width.ToString());
                            }
                            if (!int.TryParse(txtFormatHeight.Text, out h) || h <= 0 || h > 3000)
                            {
                                h = Conversions.ToInteger(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height.ToString());
                            }
                        }
                        else if (rdbFormatStandard.Checked)
                        {
                            if (!(lstFormat.SelectedIndex == -1) && lstFormat.SelectedItem != null)
                            {
                                string[] WH = lstFormat.SelectedItem.ToString().Split('x');
                                if ((WH != null) && (WH.Length == 2))
                                {
                                    if (!int.TryParse(WH[0], out w) || w <= 0 || w > 16000)
                                    {
                                        w = Conversions.ToInteger(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width.ToString());
                                    }
                                    if (!int.TryParse(WH[1], out h) || h <= 0 || h > 3000)
                                    {
                                        h = Conversions.ToInteger(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height.ToString());
                                    }
                                }
                            }
                        }

                        // Example: a 122 by 122 preview and a 1024 by 768 target give factors
                        // 0.119 and 0.159, so a 512 by 384 image is drawn at 61 by 61, half the
                        // box in each direction.
                        double factWPic = picPreview.Width / (double)w;
                        double factHPic = picPreview.Height / (double)h;

                        FileStream fs = new FileStream(txtBackground.Text, FileMode.Open, FileAccess.Read);
                        Image image = Image.FromStream(fs);
                        fs.Close();
                        fs.Dispose();

                        picPreview.BackgroundImage = new Bitmap(picPreview.Width, picPreview.Height);
                        Graphics g = Graphics.FromImage(picPreview.BackgroundImage);
                        g.Clear(lblBackgroundColor.BackColor);
                        checked { g.DrawImage(image, 0, 0, (int)Math.Round(image.Width * factWPic), (int)Math.Round(image.Height * factHPic)); }
                        g.Dispose();
                        g = null;
                        image.Dispose();
                        image = null;

                    }
                    else
                    {
                        FileStream fs = new FileStream(txtBackground.Text, FileMode.Open, FileAccess.Read);
                        Image loaded = Image.FromStream(fs);
                        // new Bitmap(loaded) copies the pixels, so the loaded image and its stream
                        // can be released.
                        picPreview.BackgroundImage = new Bitmap(loaded);
                        loaded.Dispose();
                        fs.Close();
                    }
                }
                else
                {
                    picPreview.BackgroundImage = new Bitmap(picPreview.Width, picPreview.Height, PixelFormat.Format24bppRgb);
                    Graphics g = Graphics.FromImage(picPreview.BackgroundImage);
                    g.FillRectangle(new System.Drawing.SolidBrush(this.BackColor), 0, 0, this.picPreview.BackgroundImage.Width, this.picPreview.BackgroundImage.Height);
                    g.Dispose();

                    picPreview.Refresh();
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
                Interaction.MsgBox(GlobalFile.Language.GetString("*frmPictureWizardErrorLoadingPic"), MsgBoxStyle.OkOnly, null);
            }
        }

		/// <summary>
		/// Uses the same gradient choice as the creation methods, but sized to the preview box;
		/// here the None case builds its own solid brush.
		/// </summary>
		private void showColorPreview()
		{
			picPreview.BackgroundImage = new Bitmap(picPreview.Width, picPreview.Height, PixelFormat.Format24bppRgb);
			Graphics g = Graphics.FromImage(picPreview.BackgroundImage);

			Brush b = null;
			switch (true)
			{
				case var @case when @case == rdbGradientNone.Checked:
					b = new System.Drawing.SolidBrush(lblBackgroundColor.BackColor);
					break;
				case var case1 when case1 == rdbGradientHorizontal.Checked:
					b = new System.Drawing.Drawing2D.LinearGradientBrush(new Rectangle(0, 0, picPreview.BackgroundImage.Width, picPreview.BackgroundImage.Height), lblBackgroundColor.BackColor, lblSecondaryColor.BackColor, System.Drawing.Drawing2D.LinearGradientMode.Horizontal);
					break;
				case var case2 when case2 == rdbGradientVertical.Checked:
					b = new System.Drawing.Drawing2D.LinearGradientBrush(new Rectangle(0, 0, picPreview.BackgroundImage.Width, picPreview.BackgroundImage.Height), lblBackgroundColor.BackColor, lblSecondaryColor.BackColor, System.Drawing.Drawing2D.LinearGradientMode.Vertical);
					break;
				case var case3 when case3 == rdbGradientDiagonal1.Checked:
					b = new System.Drawing.Drawing2D.LinearGradientBrush(new Rectangle(0, 0, picPreview.BackgroundImage.Width, picPreview.BackgroundImage.Height), lblBackgroundColor.BackColor, lblSecondaryColor.BackColor, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal);
					break;
				case var case4 when case4 == rdbGradientDiagonal2.Checked:
					b = new System.Drawing.Drawing2D.LinearGradientBrush(new Rectangle(0, 0, picPreview.BackgroundImage.Width, picPreview.BackgroundImage.Height), lblBackgroundColor.BackColor, lblSecondaryColor.BackColor, System.Drawing.Drawing2D.LinearGradientMode.BackwardDiagonal);
					break;
				default:
					b = new System.Drawing.SolidBrush(lblBackgroundColor.BackColor);
					break;
			}
			if (b != null)
			{
				g.FillRectangle(b, 0, 0, picPreview.BackgroundImage.Width, picPreview.BackgroundImage.Height);
				b = null;
			}
			g.Dispose();

			picPreview.Refresh();
		}

		/// <summary>
		/// Shrinks an image whose longer edge exceeds 216 to that edge length and keeps the
		/// proportions: 800 by 600 becomes 216 by 162, and a square one becomes 216 by 216. Images
		/// no larger than 216 in both directions are returned unchanged.
		/// </summary>
		private Image fitImage(FileStream imgStream)
		{
			//picPreview
			//if image is greater than picPreview => resize to 216
			Image img = Image.FromStream(imgStream);
			int imgWidth = img.Width;
			int imgHeight = img.Height;
			IntPtr imgPtrAbort = default;

			if (imgWidth > 216 | imgHeight > 216)
			{
				//search longer edge
				if (imgWidth > imgHeight)
				{
					//resize to 216 width
					return img.GetThumbnailImage(216, checked((int)Math.Round(imgHeight * (216d / imgWidth))), null, imgPtrAbort);
				}
				else if (imgHeight > imgWidth)
				{
					//resize to 216 height
					return img.GetThumbnailImage(checked((int)Math.Round(imgWidth * (216d / imgHeight))), 216, null, imgPtrAbort);
				}
				else
				{
					//resize to 216 both
					return img.GetThumbnailImage(216, 216, null, imgPtrAbort);
				}
			}
			else
			{
				//resize not needed
				return img;
			}
		}

		/// <summary>
		/// Previews the current path first, then opens the file dialog; Create is enabled only if
		/// the resulting path passes checkFile. Cancelling the dialog keeps the old path.
		/// </summary>
		private void rdbPic_Click(object sender, System.EventArgs e)
		{
			if (rdbPic.Checked)
			{
				showPicPreview();
				SelectImage();
				if (checkFile(txtBackground.Text))
				{
					btnCreatePicture.Enabled = true;
				}
				else
				{
					btnCreatePicture.Enabled = false;
				}
			}
		}

		/// <summary>
		/// InitializeComponent attaches this handler to rdbColor's Click event, so it runs on user
		/// clicks, not when Checked is set in code.
		/// </summary>
		private void rdbColor_CheckedChanged(object sender, System.EventArgs e)
		{
			btnCreatePicture.Enabled = true;
			if (rdbColor.Checked)
			{
				showColorPreview();
			}
		}

		/// <summary>
		/// Picks the primary color with the standard ColorDialog; this handler does not redraw the
		/// preview itself.
		/// </summary>
		private void btnBackgroundColor_Click(object sender, System.EventArgs e)
		{
			var dialog = new System.Windows.Forms.ColorDialog();
			dialog.Color = lblBackgroundColor.BackColor;
			if (dialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
			{
				lblBackgroundColor.BackColor = dialog.Color;
				rdbColor.Checked = true;
			}
		}

		private void btnBackgroundPic_Click(object sender, System.EventArgs e)
		{
			SelectImage();
		}

		private void SelectImage()
		{
			var dialog1 = new System.Windows.Forms.OpenFileDialog();
			// The part before "|" is the localized description and the part after it the patterns
			// the dialog filters on.
			dialog1.Filter = GlobalFile.Language.GetString("*LanneTecPaint_imgfiles") + "(*.bmp;*.jpg;*.jpeg;*.png|*.bmp;*.jpg;*.jpeg;*.png";

			if (dialog1.ShowDialog() == System.Windows.Forms.DialogResult.OK)
			{
				// Setting the text raises txtBackground_TextChanged, which draws the preview when
				// the file passes checkFile.
				txtBackground.Text = dialog1.FileName;
				rdbPic.Checked = true;
			}
			dialog1.Dispose();
			dialog1 = null;
		}

		private void txtBackground_TextChanged(object sender, System.EventArgs e)
		{
			// A valid .bmp or .png path draws the preview, enables Create and selects picture
			// mode; any other text leaves all of them unchanged.
			if (checkFile(txtBackground.Text))
			{
				btnCreatePicture.Enabled = true;
				showPicPreview();
				rdbPic.Checked = true;
			}
		}

		private void lstFormat_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// Picking any list entry switches to the standard format; Load relies on this when it
			// selects entries.
			rdbFormatStandard.Checked = true;
		}

		private void WidthHeightChanged(object sender, System.EventArgs e)
		{
			// Editing either size box switches to the custom format; Load checks the standard
			// radio again after prefilling the boxes.
			rdbFormatUser.Checked = true;
		}

        public frmPictureWizard()
        {
            // Handlers are attached before InitializeComponent; m_Mode keeps its default 0, so
            // this constructor always opens the picture wizard.
            FormClosing += this.frmPictureWizard_FormClosing;
            KeyPress += this.frmPictureWizard_KeyPress;
            KeyUp += this.frmPictureWizard_KeyUp;
            Load += this.frmPictureWizard_Load;
            InitializeComponent();
        }
        /// <summary>
        /// Sets the mode.
        /// </summary>
        /// <param name="mode">0 = Picture,1 = Container</param>
        public frmPictureWizard(byte mode)
        {
            FormClosing += this.frmPictureWizard_FormClosing;
            KeyPress += this.frmPictureWizard_KeyPress;
            KeyUp += this.frmPictureWizard_KeyUp;
            Load += this.frmPictureWizard_Load;
            InitializeComponent();
			// The mode is set after InitializeComponent but before the form is shown, which is
			// when Load reads it.
			m_Mode = mode;
		}

		private void chkEndApplication_MouseEnter(object sender, System.EventArgs e)
		{
			// The title is shared by every tooltip of the form, so it is set again each time the
			// pointer enters a checkbox.
			tooltip.ToolTipTitle = GlobalFile.Language.GetString("*field_type_applikationende");
			tooltip.SetToolTip(chkEndApplication, GlobalFile.Language.GetString("*frmPictureWizard_tooltip_ApplikationEnde"));
		}

		private void chkMenu_MouseEnter(object sender, System.EventArgs e)
		{
			tooltip.ToolTipTitle = GlobalFile.Language.GetString("*field_type_menu");
			tooltip.SetToolTip(chkMenu, GlobalFile.Language.GetString("*frmPictureWizard_tooltip_Menu"));
		}

		/// <summary>
		/// When the new number is taken, a free one is searched for in the direction of the change
		/// and assigned, or m_lastValue is restored when none is found. Assigning Value raises this
		/// handler again; the nested call then finds a free number and does nothing more.
		/// </summary>
		private void nudNumber_ValueChanged(object sender, System.EventArgs e)
		{
			//Kontrolle ob Nummer noch frei
			if (m_Mode == 0)
			{
				// Picture mode: a number below m_lastValue makes FrmBild.getFirstFreePicture
				// search from the new value with its second argument true, any other number makes
				// it search upward; -1 means nothing was found.
				if (Operators.CompareString(CheckForFreePicture(System.Convert.ToInt32(nudNumber.Value)), "", false) == 0)
				{
					//wenn kleiner als letzter Wert nach unten suchen
					if (decimal.Compare(m_lastValue, nudNumber.Value) > 0)
					{
						int newVal = FrmBild.getFirstFreePicture(System.Convert.ToInt32(nudNumber.Value), true);
						if (newVal > -1)
						{
							nudNumber.Value = newVal;
							m_lastValue = newVal;
						}
						else
						{
							nudNumber.Value = m_lastValue;
						}
					}
					else
					{
						int newVal = FrmBild.getFirstFreePicture(System.Convert.ToInt32(nudNumber.Value));
						if (newVal > -1)
						{
							nudNumber.Value = newVal;
							m_lastValue = newVal;
						}
						else
						{
							nudNumber.Value = m_lastValue;
						}
					}
				}
				else
				{
					// A free number entered by the user becomes the new reference value.
					m_lastValue = System.Convert.ToInt32(nudNumber.Value);
				}
			}
			else if (m_Mode == 1)
			{
				// Container mode works on m_usedContainers directly. Example with {3, 4, 5} taken:
				// stepping up from 2 to 3 moves on to 6, and stepping down from 6 to 5 moves down
				// to 2.
				if (m_usedContainers.Contains(System.Convert.ToInt32(nudNumber.Value)))
				{
					if (decimal.Compare(m_lastValue, nudNumber.Value) > 0)
					{
						int newVal = m_usedContainers.IndexOf(System.Convert.ToInt32(nudNumber.Value));
						if (newVal >= 0)
						{
							// Checks each lower number down to 0; if all are taken, the last
							// accepted value is restored.
							for (int i = System.Convert.ToInt32(nudNumber.Value); i >= 0; i--)
							{
								//check for each lower number
								if (!m_usedContainers.Contains(i))
								{
									//found free
									nudNumber.Value = i;
									m_lastValue = i;
										return;
								}
							}
							//no free container found
							nudNumber.Value = m_lastValue;
						}
						else
						{
							nudNumber.Value = m_lastValue;
						}
					}
					else
					{
						//search upwards for free
						int newVal = System.Convert.ToInt32(nudNumber.Value);
						// The upward search may run past Maximum, so the result is checked against
						// it before being accepted.
						while (m_usedContainers.Contains(newVal))
						{
							newVal++;
						}
						if (decimal.Compare(newVal, nudNumber.Maximum) <= 0 && !m_usedContainers.Contains(newVal))
						{
							//found free
							nudNumber.Value = newVal;
							m_lastValue = System.Convert.ToInt32(nudNumber.Value);
						}
						else
						{
							//no free container found
							nudNumber.Value = m_lastValue;
						}
					}
				}
			}
		}

		/// <summary>
		/// Uses the same version table as Load. A number from 1 to the limit is free when none of
		/// its four files exist, BMP and PNG in the project folder and in tmpImg; with version 6
		/// the limit is 8, so eight occupied numbers give false. A null project path also gives
		/// false.
		/// </summary>
		private bool freePicturesAvailable()
		{
			int MaxPics = 0;
			switch ((int)GlobalFile.glbProject.CALROZOVersion - 4)
			{
				case 0: //4.3 CALROZO regulated
					MaxPics = 256;
					break;
				case 1: //5.1
					MaxPics = 9999;
					break;
				case 2: //LAN
					MaxPics = 8;
					break;
				case 3: //5.3
					MaxPics = 9999;
					break;
				case 4: //4.3 CALROZO regulated PLUS
					MaxPics = 256;
					break;
				default:
					MaxPics = 9999;
					break;
			}

			if (GlobalFile.glbProject.Path != null)
			{
				for (int i = 1; i <= MaxPics; i++)
				{
					string strNr = string.Empty;
					if (i > 999)
					{
						strNr = i.ToString();
					}
					else
					{
						strNr = Strings.Format(i, "000");
					}

					string bmpFile = Path.Combine(GlobalFile.glbProject.Path, "BILD_" + strNr + ".bmp");
					string pngFile = Path.Combine(GlobalFile.glbProject.Path, "BILD_" + strNr + ".png");
					string tmp_bmpFile = Path.Combine(GlobalFile.glbProject.Path, "tmpImg/BILD_" + strNr + ".bmp");
					string tmp_pngFile = Path.Combine(GlobalFile.glbProject.Path, "tmpImg/BILD_" + strNr + ".png");

					if (!File.Exists(bmpFile) && !File.Exists(pngFile) &&
						!File.Exists(tmp_bmpFile) && !File.Exists(tmp_pngFile))
					{
						//nr free
						return true;
					}
				}
			}

			return false;
		}

		/// <summary>
		/// Works out the size by the same rules as the creation methods and stores it as "WxH", the
		/// form Load compares against, in memory, in ProjektInfo.xml and in a defPicSize file in
		/// the project folder.
		/// </summary>
		private void btnSetResolution_Click(object sender, System.EventArgs e)
		{
			//get set resolution
			int imgWidth = default(int);
			int imgHeight = default(int);
			if (rdbFormatUser.Checked)
			{
				if (!int.TryParse(txtFormatWidth.Text, out imgWidth) || imgWidth <= 0 || imgWidth > 16000)
				{
					imgWidth = Conversions.ToInteger(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width.ToString());
				}
				if (!int.TryParse(txtFormatHeight.Text, out imgHeight) || imgHeight <= 0 || imgHeight > 3000)
				{
					imgHeight = Conversions.ToInteger(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height.ToString());
				}
			}
			else if (rdbFormatStandard.Checked)
			{
				if (!(lstFormat.SelectedIndex == -1))
				{
					if (lstFormat.SelectedItem != null)
					{
						string[] WH = lstFormat.SelectedItem.ToString().Split('x');
						if ((WH != null) && (WH.Length == 2))
						{
							if (!int.TryParse(WH[0], out imgWidth) || imgWidth <= 0 || imgWidth > 16000)
							{
								imgWidth = Conversions.ToInteger(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width.ToString());
							}
							if (!int.TryParse(WH[1], out imgHeight) || imgHeight <= 0 || imgHeight > 3000)
							{
								imgHeight = Conversions.ToInteger(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height.ToString());
							}
						}
					}
				}
			}
			else
			{
				imgWidth = Conversions.ToInteger(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width.ToString());
				imgHeight = Conversions.ToInteger(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height.ToString());
			}

			//set default in memory
			GlobalFile.glbProject.defaultPictureSize = imgWidth + "x" + imgHeight;

			//and into XML
			SaveDefaultResolutionXML();

			//and into old defPicSize.txt
			string projPath = GlobalFile.glbProject.Path;
			// This path ends with a backslash, while CreateContainer builds its folder path with
			// "/".
			if (!projPath.EndsWith(@"\")) projPath += @"\";
            // FileMode.Create truncates an existing file; the size text is written in the system's
            // default ANSI encoding.
            FileStream fs = new FileStream(projPath + "defPicSize", FileMode.Create, FileAccess.Write);
			try
			{
				byte[] byWrite = System.Text.Encoding.Default.GetBytes(GlobalFile.glbProject.defaultPictureSize);
				fs.Write(byWrite, 0, byWrite.Length);
				fs.Close();
				fs.Dispose();
				fs = null;
			}
			catch (Exception ex)
			{
				GlobalFile.WriteToErrorLog(ex.ToString());
				Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, null);
			}
		}

		/// <summary>
		/// Runs only when ProjektInfo.xml already exists. Its Resolution element is created or
		/// overwritten with defaultPictureSize, and any error is shown and logged.
		/// </summary>
		private void SaveDefaultResolutionXML()
		{
			string Filepath = Path.Combine(GlobalFile.glbProject.Path, "ProjektInfo.xml");

			try
			{
				if (File.Exists(Filepath))
				{
					System.Xml.XmlDocument XmlDoc = new System.Xml.XmlDocument();
					// With no resolver, loading the document fetches no external DTDs or entities.
					XmlDoc.XmlResolver = null;
					try
					{
						XmlDoc.Load(Filepath);
                    }
					catch (Exception ex)
					{
						// A file that fails to parse is only logged; the code goes on with an
						// empty document, so the save below writes a file holding only ProjektInfo
						// and Resolution.
						GlobalFile.WriteToErrorLog(ex.ToString());
					}
					System.Xml.XmlNode mainNode = XmlDoc["ProjektInfo"];
					if (mainNode == null)
					{
						mainNode = XmlDoc.CreateElement("ProjektInfo");
						XmlDoc.AppendChild(mainNode);
					}
					System.Xml.XmlNode node = mainNode["Resolution"];
					if (node != null)
					{
						node.InnerText = GlobalFile.glbProject.defaultPictureSize;
					}
					else
					{
						node = XmlDoc.CreateElement("Resolution");
						node.InnerText = GlobalFile.glbProject.defaultPictureSize;
						mainNode.AppendChild(node);
					}
					//Save
					XmlDoc.Save(Filepath);
				}
			}
			catch (Exception ex)
			{
				Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, null);
				GlobalFile.WriteToErrorLog(ex.ToString());
			}
		}

		private void lblBackgroundColor_Click(object sender, System.EventArgs e)
		{
			// Selecting a color also switches to color mode and redraws the preview.
			CustomColorDialog ccd = new CustomColorDialog(lblBackgroundColor.BackColor, false);
			if (ccd.ShowDialog() == System.Windows.Forms.DialogResult.OK)
			{
				lblBackgroundColor.BackColor = ccd.SelectedColor;
				rdbColor.Checked = true;
				showColorPreview();
			}
		}

		private void lblSecondaryColor_Click(object sender, System.EventArgs e)
		{
			CustomColorDialog ccd = new CustomColorDialog(lblSecondaryColor.BackColor, false);
			if (ccd.ShowDialog() == System.Windows.Forms.DialogResult.OK)
			{
				lblSecondaryColor.BackColor = ccd.SelectedColor;
				rdbColor.Checked = true;
				showColorPreview();
			}
		}

		/// <summary>
		/// CheckedChanged fires for the radio losing its check and the one gaining it, so switching
		/// gradients redraws twice; each gradient handler also forces color mode, including when
		/// loadSettings sets a gradient.
		/// </summary>
		private void rdbGradientNone_CheckedChanged(object sender, System.EventArgs e)
		{
			showColorPreview();
			rdbColor.Checked = true;
		}

		private void rdbGradientHorizontal_CheckedChanged(object sender, System.EventArgs e)
		{
			showColorPreview();
			rdbColor.Checked = true;
		}

		private void rdbGradientVertical_CheckedChanged(object sender, System.EventArgs e)
		{
			showColorPreview();
			rdbColor.Checked = true;
		}

		private void rdbGradientDiagonal1_CheckedChanged(object sender, System.EventArgs e)
		{
			showColorPreview();
			rdbColor.Checked = true;
		}

		private void rdbGradientDiagonal2_CheckedChanged(object sender, System.EventArgs e)
		{
			showColorPreview();
			rdbColor.Checked = true;
		}
		/// <summary>
		/// Reads the mode's section of VSettings.xml under SysPath. The order matters: ImgPath and
		/// Gradient can change the background mode through their handlers, so BackgrndMode is read
		/// last and wins. A missing node leaves the value from InitializeComponent, and read errors
		/// are only logged.
		/// </summary>
		private void loadSettings()
		{
			string path = Path.Combine(GlobalFile.SysPath, "VSettings.xml");
			string Section = string.Empty;
			switch (m_Mode)
			{
				case 1:
					Section = "CntrWizardSettings";
					break;
				default:
					Section = "PicWizardSettings";
					break;
			}

			try
			{
				if (File.Exists(path))
				{
					System.Xml.XmlDocument XmlDoc = new System.Xml.XmlDocument();
					XmlDoc.XmlResolver = null;
					XmlDoc.Load(path);
					System.Xml.XmlNode mainNode = XmlDoc["ValvoTra_Settings"];
					if (mainNode != null && mainNode[Section] != null)
					{
						System.Xml.XmlNode subNode = mainNode[Section];
						//laden
						//Pfad
						System.Xml.XmlNode node = subNode["ImgPath"];
						if (node != null)
						{
							txtBackground.Text = node.InnerText.Trim();
						}

						//Gradient
						node = subNode["Gradient"];
						string s;
						if (node != null)
						{
							s = node.InnerText;
							// The text is compared with the member names of
							// LanneTecPaint.ColorGradient, the same names storeSettings writes; an
							// unknown name selects no gradient.
							if (Operators.CompareString(s, LanneTecPaint.ColorGradient.Horizontal.ToString(), false) == 0)
							{ //Horizontal
								rdbGradientHorizontal.Checked = true;
							}
							else if (Operators.CompareString(s, LanneTecPaint.ColorGradient.Vertical.ToString(), false) == 0)
							{ //Vertical
								rdbGradientVertical.Checked = true;
							}
							else if (Operators.CompareString(s, LanneTecPaint.ColorGradient.DiagonalForward.ToString(), false) == 0)
							{  //Diag1 
								rdbGradientDiagonal1.Checked = true;
							}
							else if (Operators.CompareString(s, LanneTecPaint.ColorGradient.DiagonalBackward.ToString(), false) == 0)
							{ //Diag2
								rdbGradientDiagonal2.Checked = true;
							}
							else
							{ //none
								rdbGradientNone.Checked = true;
							}
						}

						//PicMode
						node = subNode["PicMode"];
						int i;
						if (node != null)
						{
							// 0 selects keep size, any other integer adjust size, and non-numeric
							// text falls back to keep size.
							if (int.TryParse(node.InnerText, out i))
							{
								if (i == 0)
								{ //keepsize
									rdbKeepSize.Checked = true;
								}
								else
								{ //adjustsize
									rdbAdjustSize.Checked = true;
								}
							}
							else
							{
								rdbKeepSize.Checked = true;
							}
						}

						//BGColor
						node = subNode["PrimaryColor"];
						int bColor;
						if (node != null && int.TryParse(node.InnerText, out bColor))
						{
							// Colors are stored as ToArgb integers, so Color.FromArgb restores
							// them with alpha included.
							lblBackgroundColor.BackColor = Color.FromArgb(bColor);
						}

						//LTGColor
						node = subNode["SecondaryColor"];
						int stgColor;
						if (node != null && int.TryParse(node.InnerText, out stgColor))
						{
							lblSecondaryColor.BackColor = Color.FromArgb(stgColor);
						}

						//BGMode
						node = subNode["BackgrndMode"];
						if (node != null)
						{
							int pMode;
							// 0 selects color mode and any other integer picture mode; the empty
							// text written when neither radio was checked fails to parse and falls
							// back to color mode.
							if (int.TryParse(node.InnerText, out pMode))
							{
								if (pMode == 0)
								{
									rdbColor.Checked = true;
								}
								else
								{
									rdbPic.Checked = true;
								}
							}
							else
							{
								rdbColor.Checked = true;
							}
						}
					}
				}
			}
			catch (UnauthorizedAccessException ex)
			{
				GlobalFile.WriteToErrorLog(ex.ToString());
			}
			catch (Exception ex)
			{
				GlobalFile.WriteToErrorLog(ex.ToString());
			}
			Section = null;
		}
		/// <summary>
		/// Rewrites the mode's section in VSettings.xml, cleared with RemoveAll when it exists,
		/// created otherwise, and creates the whole file when it is missing. Element names and
		/// value encodings match what loadSettings reads back. Errors are logged and reported but
		/// do not stop the close.
		/// </summary>
		private void storeSettings()
		{
			string path = Path.Combine(GlobalFile.SysPath, "VSettings.xml");
			string Section = string.Empty;
            switch (m_Mode)
			{
				case 1:
					Section = "CntrWizardSettings";
					break;
				default:
					Section = "PicWizardSettings";
					break;
			}

			System.Xml.XmlDocument XmlDoc = new System.Xml.XmlDocument();
			XmlDoc.XmlResolver = null;
			System.Xml.XmlNode mainNode = null;
			System.Xml.XmlNode node = null;
			System.Xml.XmlNode subNode = null;
			try
			{
				if (File.Exists(path))
				{
					XmlDoc.Load(path);
					mainNode = XmlDoc["ValvoTra_Settings"];
					if (mainNode != null)
					{
						node = mainNode[Section];
						if (node == null)
						{
							node = mainNode.AppendChild(XmlDoc.CreateElement(Section));
						}
						else
						{
							node.RemoveAll();
						}
					}
				}
				else
				{
					mainNode = XmlDoc.AppendChild(XmlDoc.CreateElement("ValvoTra_Settings"));
					node = mainNode.AppendChild(XmlDoc.CreateElement(Section));
				}

				//BGMode
				subNode = node.AppendChild(XmlDoc.CreateElement("BackgrndMode"));
                // When neither background radio is checked the element is written empty.
                if (rdbColor.Checked)
                {
                    subNode.InnerText = "0";
                }
                else if (rdbPic.Checked)
                {
                    subNode.InnerText = "1";
                }

                //BGColor
                subNode = node.AppendChild(XmlDoc.CreateElement("PrimaryColor"));
                subNode.InnerText = lblBackgroundColor.BackColor.ToArgb().ToString();

                //LTGColor
                subNode = node.AppendChild(XmlDoc.CreateElement("SecondaryColor"));
                subNode.InnerText = lblSecondaryColor.BackColor.ToArgb().ToString();

                //LTGMode
                subNode = node.AppendChild(XmlDoc.CreateElement("Gradient"));
                switch (true)
                {
                    case var @case when @case == rdbGradientHorizontal.Checked:
                        subNode.InnerText = LanneTecPaint.ColorGradient.Horizontal.ToString(); break;
                    case var case1 when case1 == rdbGradientVertical.Checked:
                        subNode.InnerText = LanneTecPaint.ColorGradient.Vertical.ToString(); break;
                    case var case2 when case2 == rdbGradientDiagonal1.Checked:
                        subNode.InnerText = LanneTecPaint.ColorGradient.DiagonalForward.ToString(); break;
                    case var case3 when case3 == rdbGradientDiagonal2.Checked:
                        subNode.InnerText = LanneTecPaint.ColorGradient.DiagonalBackward.ToString(); break;
                    default:
                        subNode.InnerText = LanneTecPaint.ColorGradient.None.ToString(); break;
                }

                //PicPath
                subNode = node.AppendChild(XmlDoc.CreateElement("ImgPath"));
                subNode.InnerText = txtBackground.Text;

                //ImgMode
                subNode = node.AppendChild(XmlDoc.CreateElement("PicMode"));
                if (rdbKeepSize.Checked)
                {
                    subNode.InnerText = (0).ToString();
                }
                else
                {
                    subNode.InnerText = (1).ToString();
                }
                //Save
                XmlDoc.Save(path);
			}
			catch (UnauthorizedAccessException ex)
			{
				GlobalFile.WriteToErrorLog(ex.ToString());
				Interaction.MsgBox(GlobalFile.Language.GetString("*AccessErrorSettings"), MsgBoxStyle.Exclamation, null);
			}
			catch (Exception ex)
			{
				GlobalFile.WriteToErrorLog(ex.ToString());
				Interaction.MsgBox(GlobalFile.Language.GetString("*UnknownErrorSettings"), MsgBoxStyle.Exclamation, null);
			}
			Section = null;
		}

		/// <summary>
		/// Both size-mode radios raise CheckedChanged on every switch, so the preview is redrawn
		/// twice and picture mode is forced, including when loadSettings restores PicMode.
		/// </summary>
		private void rdbKeepSize_CheckedChanged(object sender, System.EventArgs e)
		{
			showPicPreview();
            if (!rdbPic.Checked)
            {
                rdbPic.Checked = true;
            }
		}

		private void rdbAdjustSize_CheckedChanged(object sender, System.EventArgs e)
		{
			showPicPreview();
            if (!rdbPic.Checked)
            {
                rdbPic.Checked = true;
            }
        }
    }
}
