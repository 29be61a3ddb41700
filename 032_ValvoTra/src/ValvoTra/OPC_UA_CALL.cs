/*
 * Opens an external OPC UA server browser for a channel from the property grid and stores the
 * client ID it returns. The clipboard carries the result back: the editor saves the user's
 * clipboard text, starts the browser, waits for it to exit, reads the result from the clipboard
 * and then restores the saved text.
 */
using System;
using System.Runtime.CompilerServices;
using System.Diagnostics;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing.Design;
using System.Windows.Forms.Design;
using System.IO;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
	public class OPC_UA_CALL : UITypeEditor
	{
		public OPC_UA_CALL()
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
				// The channel type must be a positive index inside GlobalFile.ChannelNames;
				// otherwise nothing is launched.
				if ((vkNr > 0) && (vkNr < GlobalFile.ChannelNames.Length))
				{
					string Pfad_Server_Browser = Path.Combine(GlobalFile.AppPath, "OpcUaServerBrowser.exe");
					if (File.Exists(Pfad_Server_Browser))
					{
						string clipText = "";
						// Saved so the user's clipboard content survives the exchange with the
						// browser.
						clipText = Clipboard.GetText();
						Process VI_SPS_Decoder = new Process();
						ProcessStartInfo ProcStartInfo = VI_SPS_Decoder.StartInfo;
						string Arg_SPS_Data = string.Empty;
						Arg_SPS_Data = Arg_SPS_Data + ((Channel) ((ChannelPropertyDescriptorWrapper) context.Instance).Unwrap).ServerName;
						if ((Arg_SPS_Data == null) || (Arg_SPS_Data.Length < 1))
						{
							// An empty ServerName is replaced by a fixed default server string.
							Arg_SPS_Data = "127.0.0.1#51210";
						}
						int LfdNr = checked(((Channel) ((ChannelPropertyDescriptorWrapper) context.Instance).Unwrap).lfdNr + 1);
						// The channel number passed is 1-based (lfdNr + 1). Example: lfdNr 0,
						// language value 1 and ServerName "srv#4840" give
						// "OPC_UA_SERVER_BROWSER#1#1#srv#4840".
						Arg_SPS_Data = "OPC_UA_SERVER_BROWSER#" + LfdNr.ToString() + "#" + ((int)GlobalFile.Language.Sprache).ToString() + "#" + Arg_SPS_Data;
						ProcStartInfo.FileName = Pfad_Server_Browser;
						ProcStartInfo.Arguments = Arg_SPS_Data;
						ProcStartInfo.UseShellExecute = true;
						ProcStartInfo.RedirectStandardOutput = false;
						ProcStartInfo = null;
						VI_SPS_Decoder.Start();
						// Polls until the browser exits, so the editor does not return until the
						// clipboard holds the result.
						while (!VI_SPS_Decoder.HasExited)
						{
						}
						var result_clipText = Clipboard.GetText();
						if ((result_clipText != null) && (result_clipText.Length > 0))
						{
							// "clear" in any case becomes empty. An empty or whitespace-only
							// result leaves ClientID unchanged.
							if (Operators.CompareString(result_clipText.ToLower(), "clear", false) == 0)
							{
								result_clipText = "";
							}
							if (result_clipText.Trim().Length > 0)
							{
								((Channel) ((ChannelPropertyDescriptorWrapper) context.Instance).Unwrap).ClientID = result_clipText;
							}
						}
						// Puts the saved text back, or empties the clipboard if there was none.
						if ((clipText != null) && (clipText.Length > 0))
						{
							Clipboard.SetText(clipText);
						}
						else
						{
							Clipboard.Clear();
						}
					}
					else
					{
						Interaction.MsgBox(Pfad_Server_Browser + "\r\n\r\nnot found");
					}
				}
			}
			// The grid always receives "...", whatever the browser produced.
			return "...";
		}
	}
}
