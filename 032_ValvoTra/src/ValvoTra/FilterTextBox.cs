/*
 * Shows a gray placeholder, looked up from the language resources, in a text box while it is empty
 * and unfocused. Each text or focus change recomputes whether user painting is on; when it is,
 * OnPaint draws only the placeholder, and otherwise the standard text box drawing applies.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
namespace ValvoTra
{
	public class FilterTextBox : TextBox
	{

		 public FilterTextBox() : base()
		 {
			 // Starts in placeholder mode, matching a new box that is empty and unfocused.
			 SetStyle(ControlStyles.UserPaint, true);
		 }

		 protected override void OnTextChanged(EventArgs e)
		 {
			 base.OnTextChanged(e);
			 SetStyle(ControlStyles.UserPaint, string.IsNullOrEmpty(Text) && !Focused);
		 }

		 protected override void OnGotFocus(EventArgs e)
		 {
			 base.OnGotFocus(e);
			 SetStyle(ControlStyles.UserPaint, string.IsNullOrEmpty(Text) && !Focused);
		 }

		 protected override void OnLostFocus(EventArgs e)
		 {
			 base.OnLostFocus(e);
			 SetStyle(ControlStyles.UserPaint, string.IsNullOrEmpty(Text) && !Focused);
		 }

		 protected override void OnPaint(PaintEventArgs e)
		 {
			 SolidBrush brsForeground = null;
			 try
			 {
				 e.Graphics.DrawString(GlobalFile.Language.GetString("*FilterTextBoxDefaultText"), Font, Brushes.Gray, ClientRectangle, StringFormat.GenericTypographic);
			 }
			 catch (Exception ex)
			 {
				 ProjectData.SetProjectError(ex);
				 base.OnPaint(e);
				 ProjectData.ClearProjectError();
			 }
			 finally
			 {
				 if (brsForeground != null)
				 {
					 brsForeground.Dispose();
					 brsForeground = null;
				 }
			 }
		 }

	}
}
