/*
 * Sends mouse-wheel messages to a scrollable panel whenever the cursor is over it, even when
 * keyboard focus is elsewhere. The constructor hooks focus events on the panel's leaf controls to
 * track whether something inside the panel has focus. As an application message filter,
 * PreFilterMessage checks each wheel message against that flag and the panel's on-screen bounds.
 * It then resends the message to the panel's handle and swallows the original, unless another
 * active form or an open texture drop-down lies under the cursor.
 */
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace ValvoTra
{
	public class ScrollPanelMessageFilter : IMessageFilter
	{
		/// <summary>
		/// Numeric value of the Windows WM_MOUSEWHEEL message.
		/// </summary>
		private int WM_MOUSEWHEEL = 522;
		private Panel panel;
		/// <summary>
		/// True while one of the hooked child controls has focus; in that case the panel already
		/// gets wheel input itself, so no redirect is needed.
		/// </summary>
		private bool panelHasFocus = false;
		[DllImport("user32.dll", EntryPoint = "GetCursorPos")]
		public static extern bool GetCursorPos(ref Point lpPoint);
		[DllImport("user32.dll", EntryPoint = "SendMessage")]
		public static extern int SendMessage(int hWnd, int Msg, int wParam, int lParam);
		public ScrollPanelMessageFilter(Panel panel)
		{
			this.panel = panel;
			this.AddFocusEvent(panel);
		}
		/// <summary>
		/// Recurses through the tree and hooks only controls with no children; containers are
		/// descended into but not hooked themselves.
		/// </summary>
		private void AddFocusEvent(Control parentControl)
		{
			checked
			{
				Control control;
				IEnumerator enumerator = default(IEnumerator);
				try
				{
					enumerator = parentControl.Controls.GetEnumerator();
					while (enumerator.MoveNext())
					{
						control = (Control)enumerator.Current;
						if (control.Controls.Count == 0)
						{
							control.GotFocus += new EventHandler(this.control_GotFocus);
							control.LostFocus += new EventHandler(this.control_LostFocus);
						}
						else
						{
							this.AddFocusEvent(control);
						}
					}
				}
				finally
				{
					if (enumerator is IDisposable)
					{
						(enumerator as IDisposable).Dispose();
					}
				}
			}
		}
		public void control_GotFocus(object sender, EventArgs e)
		{
			this.panelHasFocus = true;
		}
		public void control_LostFocus(object sender, EventArgs e)
		{
			this.panelHasFocus = false;
		}
		/// <summary>
		/// Returning true consumes the message after resending it to the panel; returning false
		/// lets normal dispatch continue.
		/// </summary>
		public bool PreFilterMessage(ref Message m)
		{
			Rectangle value;
			bool result;
			try
			{
				// Redirects only when the panel can take focus, none of its children has focus,
				// and its vertical scrollbar is showing.
				if (checked(m.Msg == this.WM_MOUSEWHEEL && this.panel.CanFocus & !this.panelHasFocus & this.panel.VerticalScroll.Visible))
				{
					value = this.panel.RectangleToScreen(this.panel.ClientRectangle);
					Point point = default(Point);
					ScrollPanelMessageFilter.GetCursorPos(ref point);
					// Strict comparisons leave the panel's border pixels outside the hit area.
					if (checked(point.X > value.X & point.X < value.X + value.Width & point.Y > value.Y & point.Y < value.Y + value.Height) && !this.CursorIsOverOtherWindow(point))
					{
						// A handle or parameter that does not fit in an int makes the checked cast
						// throw, which the catch below turns into a false result.
						ScrollPanelMessageFilter.SendMessage((int)checked((long)this.panel.Handle), m.Msg, (int)checked((long)m.WParam), (int)checked((long)m.LParam));
						result = true;
						return result;
					}
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				ProjectData.ClearProjectError();
			}
			return false;
		}
		/// <summary>
		/// True when the point falls inside a visible, active form other than the main, splash or
		/// FrmBild windows, or when a combo box on the paint window is dropped down.
		/// </summary>
		private bool CursorIsOverOtherWindow(Point cursorPoint)
		{
			FormCollection openForms = Application.OpenForms;
			if (openForms != null && openForms.Count > 0)
			{
                foreach (Form current in openForms)
				{
					if (checked(cursorPoint.X > current.Left && cursorPoint.Y > current.Top && cursorPoint.X < current.Left + current.Width && cursorPoint.Y < current.Top + current.Height))
					{
						if (!current.Name.Equals("frmMain") && !current.Name.Equals("frmSplash") && !(current is FrmBild) && current.Visible && Form.ActiveForm == current)
						{
							return true;
						}
						// Checked only for forms containing the cursor, so an open texture
						// drop-down keeps the wheel from scrolling the panel.
						if (frmLanneTecPaint.HasInstance() != null)
						{
							if (frmLanneTecPaint.HasInstance().cmbTexture.DroppedDown || frmLanneTecPaint.HasInstance().cmbImageTexture.DroppedDown)
							{
								return true;
							}
						}
					}
				}
			}
			return false;
		}
	}
}
