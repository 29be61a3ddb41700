/*
 * Opens the report browser dialog for a channel and stores the chosen report name on the Channel.
 * Each channel has its own INI file under the project's DotNet folder, named after the channel's
 * 1-based number. The dialog receives that path together with the report folder below the
 * application path.
 */
using System;
using System.Runtime.CompilerServices;
using System.ComponentModel;
using System.Windows.Forms;
using System.IO;
using System.Drawing.Design;
using System.Windows.Forms.Design;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
	public class RDLC_CALL : UITypeEditor
	{
		public RDLC_CALL()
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
				// Only channel types that index into GlobalFile.ChannelNames open the dialog;
				// others return "...".
				if ((vkNr > 0) && (vkNr < GlobalFile.ChannelNames.Length))
				{
					int num2 = checked(((Channel) ((ChannelPropertyDescriptorWrapper) context.Instance).Unwrap).lfdNr + 1);
					string reportName = "DRANETRA_RDLC.ini";
					// The INI name is per channel, e.g. lfdNr 0 gives "dranetra_rdlc_1.ini" in the
					// project's DotNet folder.
					reportName = Strings.Replace(reportName.ToLower(), ".ini", "", 1, -1, CompareMethod.Binary) + "_" + num2.ToString() + ".ini";
					string nam = "";
					nam = ((Channel) ((ChannelPropertyDescriptorWrapper) context.Instance).Unwrap).ReportName;
					// A null ReportName becomes empty, so oldnam is never null.
					if (nam == null)
					{
						nam = "";
					}
					string oldnam = nam;
					string PfadIni = Path.Combine(GlobalFile.glbProject.Path, "DotNet");
					string IniDatei = Path.Combine(PfadIni, reportName);
					frm_Report_Browser FRD = new frm_Report_Browser();
					FRD.KanalNR = Conversions.ToString(num2);
					FRD.IniDatei = IniDatei;
					FRD.ReportPfad = GlobalFile.AppPath + "RDLC_Reports";
					FRD.ReportName = GlobalFile.glbProject.RemoteName[num2];
					FRD.Modus = 1;
					//transfer current selection to dlg
					FRD.ReportName = nam;
					DialogResult lgResult = FRD.ShowDialog();
					if (lgResult == DialogResult.OK)
					{
						nam = FRD.ReportName;
						if ((nam != null) && (nam.Length > 0))
						{
							// "clear" in any case returns an empty name without changing the
							// Channel's ReportName. Whitespace-only names are not stored either.
							if (Operators.CompareString(nam.ToLower(), "clear", false) == 0)
							{
								nam = "";
							}
							if (nam.Trim().Length > 0)
							{
								((Channel) ((ChannelPropertyDescriptorWrapper) context.Instance).Unwrap).ReportName = nam;
							}
							return nam;
						}
						// An empty result, or a dialog closed without OK, returns the previous
						// name.
						return oldnam;
					}
					return oldnam;
				}
			}
			return "...";
		}
	}
}
