// Stand-in for the IP.Components Toolbox control: the tabs and items that the editor's frmToolBox uses.
// It draws the categories as headers, the items of an opened category below them (sub-categories
// indented), selects an item on a click and raises SelectItem; Save and Load keep which categories
// are open, one line per category.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace IP.Components
{
	public class Toolbox : Control
	{
		public class Item
		{
			public string Text { get; set; } = "";
			public string Tag { get; set; } = "";
			public string Tooltip { get; set; } = "";
			public Image Image { get; set; }
			public bool Enabled { get; set; } = true;
		}

		public class Tab
		{
			public string Text { get; set; } = "";
			public string Tag { get; set; } = "";
			public bool Opened { get; set; }
			public bool AllowDelete { get; set; } = true;
			public List<Item> Items { get; } = new List<Item>();
			public List<Tab> Categories { get; } = new List<Tab>();
		}

		// One drawn line: a category header or an item, with its indent.
		private class Zeile
		{
			public Tab Tab;
			public Item Item;
			public int Einzug;
		}

		private readonly List<Zeile> m_Zeilen = new List<Zeile>();
		private readonly ToolTip m_ToolTip = new ToolTip();
		private Item m_Hover;

		public List<Tab> Categories { get; } = new List<Tab>();
		public Item SelectedItem { get; private set; }
		public int ItemHeight { get; set; } = 20;
		public Color ItemHoverColor { get; set; } = SystemColors.Highlight;
		public Color ItemSelectBorderColor { get; set; } = SystemColors.HotTrack;
		public Color BackColorGradientStart { get; set; } = SystemColors.Control;
		public Color BackColorGradientEnd { get; set; } = SystemColors.Control;
		public ContextMenuStrip ItemMenu { get; set; }
		public ContextMenuStrip TabMenu { get; set; }
		public bool ShowPointer { get; set; }
		public bool CreateGeneralCategory { get; set; }
		public bool showItemToolTips { get; set; } = true;

		public event EventHandler<ItemSelectionEventArgs> SelectItem;

		public Toolbox() : this(true)
		{
		}

		public Toolbox(bool createGeneral)
		{
			CreateGeneralCategory = createGeneral;
			DoubleBuffered = true;
		}

		private void Aufbauen()
		{
			m_Zeilen.Clear();
			foreach (Tab t in Categories)
				Hinzu(t, 0);
		}

		private void Hinzu(Tab t, int einzug)
		{
			m_Zeilen.Add(new Zeile { Tab = t, Einzug = einzug });
			if (!t.Opened) return;
			foreach (Tab sub in t.Categories)
				Hinzu(sub, einzug + 1);
			foreach (Item i in t.Items)
				m_Zeilen.Add(new Zeile { Item = i, Einzug = einzug + 1 });
		}

		private Zeile ZeileBei(int y)
		{
			Aufbauen();
			int n = y / ItemHeight;
			return n >= 0 && n < m_Zeilen.Count ? m_Zeilen[n] : null;
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			Aufbauen();
			e.Graphics.Clear(BackColorGradientStart);
			int y = 0;
			foreach (Zeile z in m_Zeilen)
			{
				Rectangle r = new Rectangle(z.Einzug * 12, y, Width - z.Einzug * 12 - 1, ItemHeight - 1);
				if (z.Tab != null)
				{
					e.Graphics.FillRectangle(SystemBrushes.ControlDark, r);
					TextRenderer.DrawText(e.Graphics, (z.Tab.Opened ? "- " : "+ ") + z.Tab.Text, Font, r, ForeColor, TextFormatFlags.VerticalCenter);
				}
				else
				{
					if (z.Item == m_Hover && z.Item.Enabled)
						using (Brush b = new SolidBrush(ItemHoverColor)) e.Graphics.FillRectangle(b, r);
					if (z.Item == SelectedItem)
						using (Pen p = new Pen(ItemSelectBorderColor)) e.Graphics.DrawRectangle(p, r);
					int x = r.X + 2;
					if (z.Item.Image != null)
					{
						e.Graphics.DrawImage(z.Item.Image, new Rectangle(x, y + 2, ItemHeight - 4, ItemHeight - 4));
						x += ItemHeight;
					}
					TextRenderer.DrawText(e.Graphics, z.Item.Text, Font, new Rectangle(x, y, Width - x, ItemHeight),
						z.Item.Enabled ? ForeColor : SystemColors.GrayText, TextFormatFlags.VerticalCenter);
				}
				y += ItemHeight;
			}
		}

		protected override void OnMouseDown(MouseEventArgs e)
		{
			base.OnMouseDown(e);
			Zeile z = ZeileBei(e.Y);
			if (z == null) return;
			if (z.Tab != null)
				z.Tab.Opened = !z.Tab.Opened;
			else if (z.Item.Enabled)
			{
				SelectedItem = z.Item;
				SelectItem?.Invoke(this, new ItemSelectionEventArgs(z.Item));
			}
			Invalidate();
		}

		protected override void OnMouseMove(MouseEventArgs e)
		{
			base.OnMouseMove(e);
			Zeile z = ZeileBei(e.Y);
			Item neu = z?.Item;
			if (neu == m_Hover) return;
			m_Hover = neu;
			m_ToolTip.SetToolTip(this, showItemToolTips && neu != null ? neu.Tooltip : null);
			Invalidate();
		}

		// Saves which categories are open, one line each, in the order they are drawn.
		public void Save(string fileName)
		{
			List<string> zeilen = new List<string>();
			foreach (Tab t in Categories) Merken(t, zeilen);
			File.WriteAllLines(fileName, zeilen.ToArray());
		}

		private static void Merken(Tab t, List<string> zeilen)
		{
			zeilen.Add(t.Tag + "=" + t.Opened);
			foreach (Tab sub in t.Categories) Merken(sub, zeilen);
		}

		public void Load(string fileName)
		{
			Dictionary<string, bool> offen = new Dictionary<string, bool>();
			foreach (string l in File.ReadAllLines(fileName))
			{
				int i = l.LastIndexOf('=');
				if (i > 0) offen[l.Substring(0, i)] = l.Substring(i + 1) == bool.TrueString;
			}
			foreach (Tab t in Categories) Setzen(t, offen);
			Invalidate();
		}

		private static void Setzen(Tab t, Dictionary<string, bool> offen)
		{
			if (offen.ContainsKey(t.Tag)) t.Opened = offen[t.Tag];
			foreach (Tab sub in t.Categories) Setzen(sub, offen);
		}
	}
}
