/*
 * Supplies a docking panel whose document tabs, tool-window tabs and captions are painted in
 * colours held as properties on the panel. The panel installs LanneTecDockTheme when it is
 * constructed. The theme copies every writable factory from the library's DefaultTheme by
 * reflection and then swaps in three factories of its own, so each pane builds the custom strip
 * and caption controls and the panel builds the custom auto-hide strip. The strip and caption look
 * up the owning panel as LanneTecDockPanel each time they paint, and fall back to system colours
 * when that cast yields null. GetTabBounds lays out the tabs from their text widths, and HitTest,
 * GetOutline and OnPaint all rely on it.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using WeifenLuo.WinFormsUI.Docking;

namespace ValvoTra
{
	/// <summary>
	/// Das DockPanel des Editors: DockPanelSuite 3.1.1 mit den Reiterfarben, die die Designer setzen,
	/// und dem Erscheinungsbild LanneTecDockTheme (ohne Theme zeigt DockPanelSuite 3 nichts an).
	/// </summary>
	public class LanneTecDockPanel : DockPanel
	{
		public Color ActiveDocumentTabColorStart { get; set; } = Color.White;
		public Color ActiveDocumentTabColorEnd { get; set; } = SystemColors.ActiveCaption;
		public Color InactiveDocumentTabColorStart { get; set; } = SystemColors.Control;
		public Color InactiveDocumentTabColorEnd { get; set; } = SystemColors.ControlDark;
		public Color InactiveDocumentMouseOverTabcolorStart { get; set; } = SystemColors.Control;
		public Color InactiveDocumentMouseOverTabcolorEnd { get; set; } = SystemColors.ActiveCaption;
		public Color ActiveToolWindowTabColor { get; set; } = SystemColors.ActiveCaption;
		public Color InactiveToolWindowMouseOverTabcolorStart { get; set; } = SystemColors.Control;
		public Color InactiveToolWindowMouseOverTabcolorEnd { get; set; } = SystemColors.ActiveCaption;
		public Color DockPaneStripBackColor { get; set; } = SystemColors.Control;

		public LanneTecDockPanel()
		{
			// Setting the theme here puts its factories in place before the panel creates any
			// panes or strips.
			Theme = new LanneTecDockTheme();
		}
	}

	/// <summary>
	/// Schlichtes Erscheinungsbild: Reiter und Titelleisten in den Farben des LanneTecDockPanel; alles
	/// andere (Fenster, Trenner, Andockhilfen) nimmt die Grundausstattung von DockPanelSuite.
	/// </summary>
	public class LanneTecDockTheme : ThemeBase
	{
		public LanneTecDockTheme()
		{
			// Passing true lets Activator call a non-public constructor of the type found by name
			// in the library's assembly.
			ThemeBase grund = (ThemeBase)Activator.CreateInstance(typeof(ThemeBase).Assembly.GetType("WeifenLuo.WinFormsUI.Docking.DefaultTheme"), true);
			// The loop copies the defaults for every part. The three factory assignments below
			// must come after it, or the copy would overwrite them.
			foreach (System.Reflection.PropertyInfo fabrik in typeof(DockPanelExtender).GetProperties())
				if (fabrik.CanWrite) fabrik.SetValue(Extender, fabrik.GetValue(grund.Extender, null), null);
			Extender.DockPaneStripFactory = new StripFactory();
			Extender.DockPaneCaptionFactory = new CaptionFactory();
			Extender.AutoHideStripFactory = new AutoHideFactory();
			Skin = new DockPanelSkin();
			// The palette factory's Initialize does nothing, so the palette keeps the values it
			// was constructed with.
			ColorPalette = new DockPanelColorPalette(new PaletteFactory());
		}

		private class PaletteFactory : IPaletteFactory
		{
			public void Initialize(DockPanelColorPalette palette)
			{
			}
		}

		private class StripFactory : DockPanelExtender.IDockPaneStripFactory
		{
			public DockPaneStripBase CreateDockPaneStrip(DockPane pane)
			{
				return new LanneTecDockPaneStrip(pane);
			}
		}

		private class AutoHideFactory : DockPanelExtender.IAutoHideStripFactory
		{
			public AutoHideStripBase CreateAutoHideStrip(DockPanel panel)
			{
				return new LanneTecAutoHideStrip(panel);
			}
		}

		private class CaptionFactory : DockPanelExtender.IDockPaneCaptionFactory
		{
			public DockPaneCaptionBase CreateDockPaneCaption(DockPane pane)
			{
				return new LanneTecDockPaneCaption(pane);
			}
		}
	}

	// Reiter: Dokumente oben mit Farbverlauf, Werkzeugfenster unten.
	internal class LanneTecDockPaneStrip : DockPaneStripBase
	{
		public LanneTecDockPaneStrip(DockPane pane) : base(pane)
		{
			SetStyle(ControlStyles.ResizeRedraw | ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer, true);
		}

		private LanneTecDockPanel Panel
		{
			get { return DockPane.DockPanel as LanneTecDockPanel; }
		}

		protected override int MeasureHeight()
		{
			// The strip is the font height plus 8 px high, so a 13 px font gives 21 px.
			return Font.Height + 8;
		}

		protected override void EnsureTabVisible(IDockContent content)
		{
		}

		protected override int HitTest(Point point)
		{
			// Returns the index of the first tab whose bounds contain the point, or -1 if no tab
			// does.
			for (int i = 0; i < Tabs.Count; i++)
				if (GetTabBounds(Tabs[i]).Contains(point)) return i;
			return -1;
		}

		protected override Rectangle GetTabBounds(Tab tab)
		{
			// Tabs are laid out left to right from x = 2. Each is as wide as its text plus 16 px,
			// with a 1 px gap between tabs. For text widths of 40 and 60 px, the tabs sit at x = 2
			// (w = 56) and x = 59 (w = 76).
			int x = 2;
			foreach (Tab t in Tabs)
			{
				// A null TabText is measured as an empty string, so the tab is 16 px wide.
				int w = TextRenderer.MeasureText(t.Content.DockHandler.TabText ?? string.Empty, Font).Width + 16;
				if (t == tab) return new Rectangle(x, 2, w, Height - 2);
				x += w + 1;
			}
			// A tab that is not in Tabs gets an empty rectangle, which OnPaint skips.
			return Rectangle.Empty;
		}

		public override GraphicsPath GetOutline(int index)
		{
			GraphicsPath path = new GraphicsPath();
			path.AddRectangle(RectangleToScreen(GetTabBounds(Tabs[index])));
			// Both rectangles are converted to screen coordinates, so the outline covers the tab
			// and the pane's display area.
			path.AddRectangle(DockPane.RectangleToScreen(DockPane.DisplayingRectangle));
			return path;
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			LanneTecDockPanel p = Panel;
			using (SolidBrush b = new SolidBrush(p != null ? p.DockPaneStripBackColor : SystemColors.Control))
				e.Graphics.FillRectangle(b, ClientRectangle);
			bool dokument = Appearance == DockPane.AppearanceStyle.Document;
			foreach (Tab t in Tabs)
			{
				Rectangle r = GetTabBounds(t);
				if (r.Width <= 0 || r.Height <= 0) continue;
				bool aktiv = t.Content == DockPane.ActiveContent;
				// Document tabs use a start-to-end gradient chosen by active state. Tool-window
				// tabs use ActiveToolWindowTabColor when active and the strip background
				// otherwise.
				Color c1 = p == null ? SystemColors.Control : (dokument ? (aktiv ? p.ActiveDocumentTabColorStart : p.InactiveDocumentTabColorStart) : (aktiv ? p.ActiveToolWindowTabColor : p.DockPaneStripBackColor));
				// For tool windows c2 equals c1, so the gradient becomes a flat fill.
				Color c2 = p == null ? SystemColors.ControlDark : (dokument ? (aktiv ? p.ActiveDocumentTabColorEnd : p.InactiveDocumentTabColorEnd) : c1);
				using (LinearGradientBrush b = new LinearGradientBrush(r, c1, c2, LinearGradientMode.Vertical))
					e.Graphics.FillRectangle(b, r);
				// Width and height are reduced by 1 so the border stays inside the filled
				// rectangle.
				e.Graphics.DrawRectangle(SystemPens.ControlDark, r.X, r.Y, r.Width - 1, r.Height - 1);
				TextRenderer.DrawText(e.Graphics, t.Content.DockHandler.TabText, Font, r, SystemColors.ControlText, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
			}
		}
	}

	// Leiste der automatisch ausgeblendeten Fenster. Sie liegt über dem ganzen DockPanel und ist nur
	// sichtbar, wenn es solche Fenster gibt (Mono beachtet die Region nicht, die sie sonst durchsichtig macht).
	internal class LanneTecAutoHideStrip : AutoHideStripBase
	{
		public LanneTecAutoHideStrip(DockPanel panel) : base(panel)
		{
		}

		protected override int MeasureHeight()
		{
			return Font.Height + 6;
		}

		protected override IDockContent HitTest(Point point)
		{
			return null;
		}

		protected override Rectangle GetTabBounds(Tab tab)
		{
			return Rectangle.Empty;
		}

		protected override void OnLayout(LayoutEventArgs levent)
		{
			base.OnLayout(levent);
			// The strip stays visible only while at least one content is in one of the four
			// auto-hide states.
			bool sichtbar = false;
			foreach (IDockContent c in DockPanel.Contents)
				if (c.DockHandler.DockState == DockState.DockLeftAutoHide || c.DockHandler.DockState == DockState.DockRightAutoHide || c.DockHandler.DockState == DockState.DockTopAutoHide || c.DockHandler.DockState == DockState.DockBottomAutoHide)
					sichtbar = true;
			// Visible is assigned only when it differs from the computed value.
			if (Visible != sichtbar) Visible = sichtbar;
		}
	}

	// Titelleiste eines Werkzeugfensters.
	internal class LanneTecDockPaneCaption : DockPaneCaptionBase
	{
		public LanneTecDockPaneCaption(DockPane pane) : base(pane)
		{
			SetStyle(ControlStyles.ResizeRedraw | ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer, true);
		}

		protected override int MeasureHeight()
		{
			return Font.Height + 6;
		}

		protected override void OnRefreshChanges()
		{
			// Any refresh request simply repaints the caption.
			Invalidate();
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			LanneTecDockPanel p = DockPane.DockPanel as LanneTecDockPanel;
			// The active colour is used only when the pane is activated and the panel is a
			// LanneTecDockPanel. Otherwise the system inactive caption colour is used.
			Color c = DockPane.IsActivated && p != null ? p.ActiveToolWindowTabColor : SystemColors.InactiveCaption;
			using (SolidBrush b = new SolidBrush(c))
				e.Graphics.FillRectangle(b, ClientRectangle);
			// The caption text is inset 4 px on each side and truncated with an ellipsis when it
			// is too long.
			TextRenderer.DrawText(e.Graphics, DockPane.CaptionText, Font, new Rectangle(4, 0, Width - 8, Height), SystemColors.ControlText, TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
		}
	}
}
