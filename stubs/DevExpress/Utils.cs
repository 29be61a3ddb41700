// Stand-in for DevExpress (not served here): appearance objects, DefaultBoolean and the menu items
// that 140_BelteRix uses.
using System;
using System.Collections.ObjectModel;
using System.Drawing;

namespace DevExpress.Utils
{
    public enum DefaultBoolean { Default, True, False }

    public class AppearanceOptions
    {
        public bool UseFont { get; set; }
        public bool UseBackColor { get; set; }
    }

    public class AppearanceObject
    {
        /// <summary>
        /// Setting Font here leaves Options.UseFont unchanged, unlike DevExpress, which turns
        /// UseFont on when Font is assigned; the same holds for BackColor and UseBackColor.
        /// </summary>
        public Font Font { get; set; }
        public Color BackColor { get; set; }
        public AppearanceOptions Options { get; } = new AppearanceOptions();
    }
}

namespace DevExpress.Utils.Menu
{
    public class DXMenuItem
    {
        public string Caption { get; set; }
        public DXMenuItemCollection Collection { get; internal set; }
        private readonly EventHandler click;

        public DXMenuItem() { }
        public DXMenuItem(string caption, EventHandler click) { Caption = caption; this.click = click; }

        /// <summary>Raises the click handler with the item as sender, as a menu click does.</summary>
        public void PerformClick() { click?.Invoke(this, EventArgs.Empty); }
    }

    public class DXMenuItemCollection : Collection<DXMenuItem>
    {
        public DXSubMenuItem Owner { get; }
        public DXMenuItemCollection(DXSubMenuItem owner) { Owner = owner; }

        protected override void InsertItem(int index, DXMenuItem item)
        {
            item.Collection = this;
            base.InsertItem(index, item);
        }
    }

    public class DXSubMenuItem : DXMenuItem
    {
        public DXMenuItemCollection Items { get; }
        public DXSubMenuItem() { Items = new DXMenuItemCollection(this); }
    }
}
