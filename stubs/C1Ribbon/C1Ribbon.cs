// Stand-in for the commercial ComponentOne ribbon (C1.Win.C1Ribbon, C1.Win.C1Input, C1.Framework), written from
// the editor's use of it: the ribbon (a tab page per RibbonTab, its groups laid out in columns of ToolStrips),
// the application menu, the quick-access row and the status bar.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace C1.Framework
{
    public enum AutoSizeElement { None, Width }
}

namespace C1.Win.C1Input
{
    public class C1NumericEdit : NumericUpDown
    {
    }
}

namespace C1.Win.C1Ribbon
{
    using C1.Framework;

    // A list that tells its holder of each added element.
    public class RibbonList<T> : IEnumerable<T>
    {
        readonly List<T> list = new List<T>();
        readonly Action<T> added;

        internal RibbonList(Action<T> added) { this.added = added; }

        public void Add(T item) { list.Add(item); added(item); }
        public IEnumerator<T> GetEnumerator() { return list.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return list.GetEnumerator(); }
    }

    // An item owner made of two delegates, for panes that are not items themselves.
    internal class PaneOwner : IItemOwner
    {
        readonly Action changed;
        readonly Func<C1Ribbon> ribbon;
        public PaneOwner(Action changed, Func<C1Ribbon> ribbon) { this.changed = changed; this.ribbon = ribbon; }
        public void Changed(bool structure) { if (structure) changed(); }
        public C1Ribbon Ribbon { get { return ribbon(); } }
    }

    // Paints strips flat, in their back colour, so the rows of a group look like one surface.
    internal class FlatRenderer : ToolStripProfessionalRenderer
    {
        protected override void OnRenderToolStripBackground(ToolStripRenderEventArgs e)
        {
            using (var b = new SolidBrush(e.ToolStrip.BackColor)) e.Graphics.FillRectangle(b, e.AffectedBounds);
        }

        protected override void OnRenderToolStripBorder(ToolStripRenderEventArgs e)
        {
        }
    }

    public class C1Ribbon : Control, ISupportInitialize
    {
        internal static readonly Color Back = Color.FromArgb(223, 233, 245);
        readonly ToolStrip top = new ToolStrip { Dock = DockStyle.Top, GripStyle = ToolStripGripStyle.Hidden };
        readonly TabControl tabs = new TabControl { Dock = DockStyle.Fill };
        RibbonApplicationMenu appMenu;
        RibbonConfigToolBar config;

        public RibbonList<RibbonTab> Tabs { get; }
        public VisualStyle VisualStyle { get; set; }
        public AutoSizeElement AutoSizeElement { get; set; }
        public RibbonQat QatHolder { get; set; }
        public RibbonTopToolBar TopToolBarHolder { get; set; }
        public RibbonBottomToolBar BottomToolBarHolder { get; set; }

        public C1Ribbon()
        {
            Tabs = new RibbonList<RibbonTab>(t => { t.Ribbon = this; tabs.TabPages.Add(t.Page); });
            Controls.Add(tabs);
            Controls.Add(top);
            Dock = DockStyle.Top;
            BackColor = Back;
        }

        public RibbonApplicationMenu ApplicationMenuHolder
        {
            get { return appMenu; }
            set { appMenu = value; if (value != null) value.Ribbon = this; FillTop(); }
        }

        public RibbonConfigToolBar ConfigToolBarHolder
        {
            get { return config; }
            set { config = value; if (value != null) value.Ribbon = this; FillTop(); }
        }

        // The top row: the application menu's button, then the quick-access commands.
        internal void FillTop()
        {
            top.Items.Clear();
            if (appMenu != null) top.Items.Add(appMenu.Button);
            if (config != null)
                foreach (RibbonItem i in config.Items) top.Items.Add(i.GetItem(Place.ToolBar));
        }

        internal void Select(RibbonTab t) { tabs.SelectedTab = t.Page; }

        // The application menu and the quick-access commands sit in no group, so the groups' disposal misses them.
        protected override void Dispose(bool disposing)
        {
            if (disposing && appMenu != null)
            {
                foreach (RibbonItem i in appMenu.LeftPaneItems) i.Dispose();
                appMenu.Button.DropDown.Dispose();
            }
            if (disposing && config != null)
                foreach (RibbonItem i in config.Items) i.Dispose();
            base.Dispose(disposing);
        }

        // The height is the ribbon's own: rows, tab headers and one group.
        protected override void SetBoundsCore(int x, int y, int width, int height, BoundsSpecified specified)
        {
            base.SetBoundsCore(x, y, width, 172, specified);
        }

        public void BeginInit() { }
        public void EndInit() { }

        protected override AccessibleObject CreateAccessibilityInstance() { return new Access(this); }

        // Lists every tab and every item of the groups by name; the default action shows the tab and clicks or
        // opens the item.
        class Access : ControlAccessibleObject
        {
            readonly C1Ribbon r;
            public Access(C1Ribbon r) : base(r) { this.r = r; }

            List<AccessibleObject> Children()
            {
                var l = new List<AccessibleObject>();
                foreach (RibbonTab t in r.Tabs)
                {
                    RibbonTab tab = t;
                    l.Add(new Node(tab.Name, () => r.Select(tab)));
                    foreach (RibbonGroup g in tab.Groups) Add(l, tab, g.Items);
                }
                return l;
            }

            void Add(List<AccessibleObject> l, RibbonTab tab, RibbonItemCollection items)
            {
                foreach (RibbonItem i in items)
                {
                    RibbonItem item = i;
                    l.Add(new Node(item.Name, () =>
                    {
                        r.Select(tab);
                        Application.DoEvents();
                        var d = item.Item as ToolStripDropDownItem;
                        if (d != null) d.ShowDropDown();
                        else if (item.Item != null) item.Item.PerformClick();
                    }));
                    var tb = item as RibbonToolBar;
                    if (tb != null) Add(l, tab, tb.Items);
                }
            }

            public override int GetChildCount() { return Children().Count; }
            public override AccessibleObject GetChild(int index) { return Children()[index]; }
        }

        class Node : AccessibleObject
        {
            readonly string name;
            readonly Action action;
            public Node(string name, Action action) { this.name = name; this.action = action; }
            public override string Name { get { return name; } }
            public override int GetChildCount() { return 0; }
            public override void DoDefaultAction() { action(); }
        }
    }

    public class RibbonTab
    {
        internal readonly TabPage Page = new TabPage { BackColor = C1Ribbon.Back };
        readonly FlowLayoutPanel flow = new FlowLayoutPanel { Dock = DockStyle.Fill, WrapContents = false, AutoScroll = true };
        internal C1Ribbon Ribbon;

        public RibbonList<RibbonGroup> Groups { get; }

        public RibbonTab()
        {
            Page.Controls.Add(flow);
            Groups = new RibbonList<RibbonGroup>(g => { g.Tab = this; flow.Controls.Add(g.Panel); });
        }

        public string Name { get { return Page.Name; } set { Page.Name = value; } }
        public string Text { get { return Page.Text; } set { Page.Text = value; } }
        public bool Enabled { get { return flow.Enabled; } set { flow.Enabled = value; } }
    }

    // A group lays its items out in columns: a large item fills a column, small items and tool bars stack three
    // to a column; each row is a ToolStrip. The caption sits below.
    public class RibbonGroup : IItemOwner
    {
        internal const int BodyHeight = 70;
        internal readonly GroupPanel Panel;
        readonly Label caption = new Label { Dock = DockStyle.Bottom, Height = 16, TextAlign = ContentAlignment.MiddleCenter, ForeColor = Color.DimGray };
        readonly List<ToolStrip> rows = new List<ToolStrip>();
        bool visible = true, dirty = true, pending;
        internal RibbonTab Tab;

        public RibbonItemCollection Items { get; }

        public RibbonGroup()
        {
            Panel = new GroupPanel(this);
            Panel.Controls.Add(caption);
            Items = new RibbonItemCollection(this);
        }

        public string Name { get { return Panel.Name; } set { Panel.Name = value; } }
        public string Text { get { return caption.Text; } set { caption.Text = value; Changed(true); } }
        public bool Enabled { get { return Panel.Enabled; } set { Panel.Enabled = value; } }
        public bool Visible { get { return visible; } set { visible = value; Panel.Visible = value; } }

        public Image Image
        {
            get { return caption.Image; }
            set { caption.Image = value; caption.ImageAlign = ContentAlignment.MiddleLeft; }
        }

        public C1Ribbon Ribbon { get { return Tab == null ? null : Tab.Ribbon; } }

        public void Changed(bool structure)
        {
            dirty = true;
            if (!Panel.IsHandleCreated || pending) return;
            pending = true;
            Panel.BeginInvoke(new MethodInvoker(Arrange));
        }

        internal void Arrange()
        {
            pending = false;
            if (!dirty) return;
            dirty = false;
            Panel.SuspendLayout();
            // Row strips are kept and reused, and a row that keeps its items is left alone: a new strip made
            // while a closed dialog is still the active form fails under Mono, and moving a hosted control
            // between strips loses its place on screen.
            int x = 3, y = 2, colW = 0, n = 0, used = 0;
            bool colLarge = false;
            foreach (RibbonItem it in Items)
            {
                if (!it.Visible) continue;
                if (used == rows.Count)
                {
                    var strip = new ToolStrip
                    {
                        GripStyle = ToolStripGripStyle.Hidden, Dock = DockStyle.None, AutoSize = false, CanOverflow = false,
                        Padding = Padding.Empty, BackColor = C1Ribbon.Back, Renderer = new FlatRenderer()
                    };
                    rows.Add(strip);
                    Panel.Controls.Add(strip);
                }
                ToolStrip row = rows[used++];
                row.Visible = true;
                var tb = it as RibbonToolBar;
                var want = new List<ToolStripItem>();
                if (tb != null)
                    foreach (RibbonItem s in tb.Items) want.Add(s.GetItem(Place.ToolBar));
                else
                    want.Add(it.GetItem(Place.Group));
                bool same = row.Items.Count == want.Count;
                for (int k = 0; same && k < want.Count; k++) same = row.Items[k] == want[k];
                if (!same)
                {
                    row.Items.Clear();
                    foreach (ToolStripItem w in want) row.Items.Add(w);
                }
                Size sz = RowSize(row);
                bool large = tb == null && it.IsLarge;
                if (n > 0 && (large || colLarge || n >= 3 || y + sz.Height > BodyHeight))
                {
                    x += colW + 2;
                    y = 2;
                    colW = 0;
                    n = 0;
                }
                row.Bounds = new Rectangle(x, y, sz.Width, large ? BodyHeight : sz.Height);
                // Measured again once the row has laid its items out: a first measure can be short (a drop-down
                // button's lacks its image), which would leave the item in the row's hidden overflow.
                row.PerformLayout();
                sz.Width = Math.Max(sz.Width, RowSize(row).Width);
                row.Width = sz.Width;
                y += sz.Height;
                colW = Math.Max(colW, sz.Width);
                n++;
                colLarge = large;
            }
            for (int k = used; k < rows.Count; k++)
            {
                rows[k].Items.Clear();
                rows[k].Visible = false;
            }
            int width = Math.Max(x + colW + 4, TextRenderer.MeasureText(caption.Text ?? "", caption.Font).Width + 24);
            Panel.Size = new Size(width, BodyHeight + caption.Height + 4);
            Panel.ResumeLayout();
        }

        // Measured here: a strip's own preferred size leaves out tall hosted controls.
        static Size RowSize(ToolStrip row)
        {
            int w = row.Padding.Horizontal + 4, h = 0;
            foreach (ToolStripItem i in row.Items)
            {
                if (!i.Available) continue;
                var host = i as ToolStripControlHost;
                // A hosted check box is shown in the strip's font, as wide as its whole text (under Mono it does not
                // size itself).
                if (host != null && host.Control is CheckBox)
                {
                    host.Control.Font = row.Font;
                    host.Control.Size = host.Control.PreferredSize;
                }
                Size s = i.GetPreferredSize(Size.Empty);
                // A hosted control keeps its height; its width is what the host asks for at least (a check box
                // measures its text only here).
                if (host != null) s = new Size(Math.Max(s.Width, host.Control.Width), host.Control.Height);
                w += s.Width + i.Margin.Horizontal;
                h = Math.Max(h, s.Height + i.Margin.Vertical);
            }
            return new Size(w, h + 2);
        }

        internal class GroupPanel : Panel
        {
            readonly RibbonGroup g;
            public GroupPanel(RibbonGroup g) { this.g = g; Margin = new Padding(1); Height = BodyHeight + 20; }

            protected override void OnHandleCreated(EventArgs e)
            {
                base.OnHandleCreated(e);
                g.Arrange();
            }

            protected override void OnPaint(PaintEventArgs e)
            {
                base.OnPaint(e);
                e.Graphics.DrawLine(SystemPens.ControlDark, Width - 1, 2, Width - 1, Height - 3);
            }

            // Hidden items sit in no row, so the rows' disposal misses them.
            protected override void Dispose(bool disposing)
            {
                if (disposing)
                    foreach (RibbonItem i in g.Items) i.Dispose();
                base.Dispose(disposing);
            }
        }
    }

    // A row of small items inside a group.
    public class RibbonToolBar : RibbonItem, IItemOwner
    {
        public RibbonItemCollection Items { get; }

        public RibbonToolBar() { Items = new RibbonItemCollection(this); }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
                foreach (RibbonItem i in Items) i.Dispose();
            base.Dispose(disposing);
        }

        void IItemOwner.Changed(bool structure) { if (Collection != null) Collection.Owner.Changed(structure); }
        C1Ribbon IItemOwner.Ribbon { get { return Ribbon; } }
    }

    // The quick-access commands shown on the ribbon's top row.
    public class RibbonConfigToolBar
    {
        internal C1Ribbon Ribbon;
        public string Name { get; set; }
        public RibbonItemCollection Items { get; }

        public RibbonConfigToolBar()
        {
            Items = new RibbonItemCollection(new PaneOwner(() => { if (Ribbon != null) Ribbon.FillTop(); }, () => Ribbon));
        }
    }

    public class RibbonQat
    {
        public string Name { get; set; }
        public bool Visible { get; set; }
        public bool BelowRibbon { get; set; }
    }

    public class RibbonTopToolBar
    {
        public string Name { get; set; }
        public bool Visible { get; set; }
    }

    public class RibbonBottomToolBar
    {
        public string Name { get; set; }
        public bool Visible { get; set; }
    }

    // The application menu: a drop-down button at the ribbon's top left; its left pane holds the commands, its
    // right pane (below a separator) the list items.
    public class RibbonApplicationMenu
    {
        internal readonly ToolStripDropDownButton Button = new ToolStripDropDownButton { Font = new Font(SystemFonts.MenuFont, FontStyle.Bold) };
        internal C1Ribbon Ribbon;

        public RibbonItemCollection LeftPaneItems { get; }
        public RibbonItemCollection RightPaneItems { get; }

        public RibbonApplicationMenu()
        {
            LeftPaneItems = new RibbonItemCollection(new PaneOwner(Fill, () => Ribbon));
            RightPaneItems = new RibbonItemCollection(new PaneOwner(Fill, () => Ribbon));
            Button.DropDown.Font = SystemFonts.MenuFont;
        }

        public string Name { get { return Button.Name; } set { Button.Name = value; } }
        public string Text { get { return Button.Text; } set { Button.Text = value; } }

        void Fill()
        {
            ToolStripItemCollection d = Button.DropDownItems;
            d.Clear();
            foreach (RibbonItem i in LeftPaneItems) d.Add(i.GetItem(Place.AppMenu));
            if (RightPaneItems.Count > 0) d.Add(new ToolStripSeparator());
            foreach (RibbonItem i in RightPaneItems) d.Add(i.GetItem(Place.AppMenu));
        }
    }

    // The status bar: left pane items from the left, right pane items at the right end.
    public class C1StatusBar : Control, ISupportInitialize
    {
        readonly StatusStrip strip = new StatusStrip { Dock = DockStyle.Fill, SizingGrip = false };
        readonly ToolStripStatusLabel spring = new ToolStripStatusLabel { Spring = true };

        public RibbonItemCollection LeftPaneItems { get; }
        public RibbonItemCollection RightPaneItems { get; }
        public VisualStyle VisualStyle { get; set; }
        public AutoSizeElement AutoSizeElement { get; set; }

        public C1StatusBar()
        {
            LeftPaneItems = new RibbonItemCollection(new PaneOwner(Fill, () => null));
            RightPaneItems = new RibbonItemCollection(new PaneOwner(Fill, () => null));
            Controls.Add(strip);
            Dock = DockStyle.Bottom;
        }

        protected override void SetBoundsCore(int x, int y, int width, int height, BoundsSpecified specified)
        {
            base.SetBoundsCore(x, y, width, 26, specified);
        }

        void Fill()
        {
            var want = new List<ToolStripItem>();
            foreach (RibbonItem i in LeftPaneItems) want.Add(i.GetItem(Place.StatusBar));
            want.Add(spring);
            foreach (RibbonItem i in RightPaneItems) want.Add(i.GetItem(Place.StatusBar));
            // Items already in place stay: under Mono a hosted control (the zoom bar) taken out and put back
            // is no longer shown.
            int k = 0;
            while (k < want.Count && k < strip.Items.Count && strip.Items[k] == want[k]) k++;
            while (strip.Items.Count > k) strip.Items.RemoveAt(k);
            for (; k < want.Count; k++) strip.Items.Add(want[k]);
        }

        public void BeginInit() { }
        public void EndInit() { }
    }
}
