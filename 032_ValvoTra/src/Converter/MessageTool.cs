using System;
using System.Windows.Forms;

namespace Converter
{
	/// <summary>
	/// Summary description for OnMessageTool.
	/// </summary>
	
	internal class MessageTool : NativeWindow
	{
		private const int WM_LBUTTONDOWN = 0x201;
		public event DeActivateEventHandler DeActivate;

		/// <summary>
		/// DeActivate fires before the default processing of the click, and the message is then
		/// passed on to base.WndProc.
		/// </summary>
		protected override void WndProc (ref Message m)
		{
			// Left mouse button clicked
			if (m.Msg == WM_LBUTTONDOWN)
			{
				// Fire the DeActivate event
				if (DeActivate != null)	DeActivate();
			}

			// Pass the message on
			base.WndProc (ref m);
		}
	}
}
