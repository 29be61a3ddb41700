/*
 * Opens the INI file editor dialog for a channel from the property grid. The file name comes from
 * the channel type's entry in GlobalFile.ChannelNames, and two channel types get a separate file
 * for each channel.
 */
using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms.Design;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
	public class IniFileEditor : UITypeEditor
	{
		public IniFileEditor()
		{
		}

		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
		{
			return UITypeEditorEditStyle.Modal;
		}

		public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
		{
            if (context.Instance is ChannelPropertyDescriptorWrapper)
            {
				int vkNr = ((Channel) ((ChannelPropertyDescriptorWrapper) context.Instance).Unwrap).dranetraNr;
				// Requires a valid channel type index with a non-empty IniFileName; otherwise only
				// "..." is returned.
				if ((vkNr > 0) && (vkNr < GlobalFile.ChannelNames.Length) && ((object) GlobalFile.ChannelNames[vkNr].IniFileName != null) && (Operators.CompareString(GlobalFile.ChannelNames[vkNr].IniFileName, string.Empty, false) != 0))
				{
					int num2 = checked(((Channel) ((ChannelPropertyDescriptorWrapper) context.Instance).Unwrap).lfdNr + 1);
					string IniFileName = GlobalFile.ChannelNames[vkNr].IniFileName;
					// Types 102 and 103 get the 1-based channel number appended, so "Dev.ini" with
					// lfdNr 2 becomes "dev_3.ini". All other types use the name unchanged.
					switch (vkNr - 102)
					{
					case 0:
						IniFileName = Strings.Replace(IniFileName.ToLower(), ".ini", "", 1, -1, CompareMethod.Binary) + "_" + num2.ToString() + ".ini";
						break;
					case 1:
						IniFileName = Strings.Replace(IniFileName.ToLower(), ".ini", "", 1, -1, CompareMethod.Binary) + "_" + num2.ToString() + ".ini";
						break;
					}
					frmEditIniFile frmEditIniFile1 = new frmEditIniFile(GlobalFile.Language.GetString("*frmChannels_INIFile"), 
                        IniFileName, vkNr, false, "");
					// The dialog result is not checked, and the editor returns "..." in every
					// case.
					frmEditIniFile1.ShowDialog();
				}
			}
			return "...";
		}
	}
}
