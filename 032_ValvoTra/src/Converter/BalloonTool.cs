using System;
using System.Windows.Forms;

namespace Converter
{
	/// <summary>
	/// Native window hosting the balloon tooltip.
	/// </summary>
	internal class BalloonTool : NativeWindow
	{
		/// <summary>
		/// Adds no message handling of its own; HoverBalloon creates and destroys its handle.
		/// </summary>
		public BalloonTool()
		{
		}

	}
}
