/*
 * Lets the user edit a channel's plain-text password in a modal dialog opened from the property
 * grid. The password is written back to the Channel only when the dialog closes with OK.
 */
using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace ValvoTra
{
	public class PasswordInput : UITypeEditor
	{
		public PasswordInput()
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
				frmPasswortEingabe frmPasswortEingabe1 = new frmPasswortEingabe();
				//transfer current selection to dlg
				frmPasswortEingabe1.Passwort = "";
				// Preloads the dialog with the current password, so closing it without OK leaves
				// the password as it was.
				frmPasswortEingabe1.Passwort = ((Channel) ((ChannelPropertyDescriptorWrapper) context.Instance).Unwrap).PasswordKlartext;
				if (frmPasswortEingabe1.ShowDialog() == DialogResult.OK)
				{
					((Channel) ((ChannelPropertyDescriptorWrapper) context.Instance).Unwrap).PasswordKlartext = frmPasswortEingabe1.Passwort;
				}
				// The grid receives "..." in every case; the password itself travels only through
				// PasswordKlartext.
				return "...";
			}
			else
			{
				return "...";
			}
			
		}
	}
}
