// Stand-in for the commercial ComponentOne ribbon (C1.Win.C1Ribbon), written from the editor's use of it:
// the items that drop down a list (menus, split buttons, combo boxes, galleries) and the colour picker.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace C1.Win.C1Ribbon
{
    public enum RibbonComboBoxStyle { DropDown, DropDownList }
    /// <summary>
    /// Only two palettes are listed in this stub, while the library's OfficeColorPalette
    /// enumeration names many more.
    /// </summary>
    public enum OfficeColorPalette { Office, Office2007Olive }

    public class RibbonDropDownBase : RibbonItem, IItemOwner
    {
        public RibbonItemCollection Items { get; }
        public event EventHandler DropDown;

        public RibbonDropDownBase() { Items = NewCollection(); }

        internal virtual RibbonItemCollection NewCollection() { return new RibbonItemCollection(this); }
        internal void RaiseDropDown() { DropDown?.Invoke(this, EventArgs.Empty); }

        // Items that are not in the drop-down now (hidden, never opened) are disposed here.
        protected override void Dispose(bool disposing)
        {
            if (disposing)
                foreach (RibbonItem i in Items) i.Dispose();
            base.Dispose(disposing);
        }

        C1Ribbon IItemOwner.Ribbon { get { return Ribbon; } }
        void IItemOwner.Changed(bool structure) { if (structure) FillDropDown(); else ItemChanged(); }
        internal virtual void ItemChanged() { }

        internal virtual void FillDropDown()
        {
            var d = Item as ToolStripDropDownItem;
            if (d != null) Fill(d.DropDownItems, Items, Place.Menu);
        }

        internal override ToolStripItem CreateItem(bool menu)
        {
            return menu ? (ToolStripItem)new ToolStripMenuItem() : new ToolStripDropDownButton();
        }

        internal override void Hook(ToolStripItem it)
        {
            base.Hook(it);
            ((ToolStripDropDownItem)it).DropDownOpening += (s, e) => { RaiseDropDown(); AttachHosts(((ToolStripDropDownItem)it).DropDown); };
            Item = it;
            FillDropDown();
        }

        // Refilling a drop-down's items takes hosted controls (galleries, colour swatches, sliders) off it under
        // Mono, so they are not shown: puts them back before it opens.
        internal static void AttachHosts(ToolStripDropDown d)
        {
            foreach (ToolStripItem i in d.Items)
            {
                var h = i as ToolStripControlHost;
                if (h != null && h.Control.Parent != d) d.Controls.Add(h.Control);
            }
        }

        // Closes the drop-down that holds a hosted control, and the menus it was opened from.
        internal static void CloseDropDowns(ToolStripItem it)
        {
            ToolStripDropDown d = it.Owner as ToolStripDropDown;
            while (d != null)
            {
                d.Close(ToolStripDropDownCloseReason.ItemClicked);
                d = d.OwnerItem != null ? d.OwnerItem.Owner as ToolStripDropDown : null;
            }
        }
    }

    public class RibbonMenu : RibbonDropDownBase
    {
    }

    public class RibbonSplitButton : RibbonDropDownBase
    {
        internal override ToolStripItem CreateItem(bool menu)
        {
            return menu ? (ToolStripItem)new ToolStripMenuItem() : new ToolStripSplitButton();
        }

        internal override void Hook(ToolStripItem it)
        {
            var sb = it as ToolStripSplitButton;
            if (sb == null) { base.Hook(it); return; }
            sb.ButtonClick += (s, e) => OnItemClick();
            sb.DropDownOpening += (s, e) => RaiseDropDown();
            Item = it;
            FillDropDown();
        }
    }

    public class RibbonComboBox : RibbonDropDownBase
    {
        readonly Panel panel = new Panel { BackColor = Color.Transparent };
        readonly Label label = new Label { AutoSize = true, TextAlign = ContentAlignment.MiddleLeft };
        readonly ComboBox combo = new ComboBox { Width = 90, DrawMode = DrawMode.OwnerDrawFixed };
        readonly ToolStripControlHost host;
        int labelWidth;
        bool typed;

        public event EventHandler SelectedIndexChanged;
        public event EventHandler ChangeCommitted;

        public RibbonComboBox()
        {
            panel.Controls.Add(label);
            panel.Controls.Add(combo);
            host = new ToolStripControlHost(panel);
            combo.SelectedIndexChanged += (s, e) => SelectedIndexChanged?.Invoke(this, EventArgs.Empty);
            combo.SelectionChangeCommitted += (s, e) => ChangeCommitted?.Invoke(this, EventArgs.Empty);
            combo.DropDown += (s, e) => RaiseDropDown();
            // A typed value is committed by Enter or by leaving the box.
            combo.TextUpdate += (s, e) => typed = true;
            combo.KeyDown += (s, e) => { if (e.KeyCode == Keys.Enter) Commit(); };
            combo.Leave += (s, e) => Commit();
            combo.DrawItem += DrawItem;
            // The box takes the strip's font once it is shown there.
            combo.FontChanged += (s, e) => FitList();
            Arrange();
        }

        void Commit()
        {
            if (!typed) return;
            typed = false;
            ChangeCommitted?.Invoke(this, EventArgs.Empty);
        }

        public string Label { get { return label.Text; } set { label.Text = value; Arrange(); } }
        public int LabelWidth { get { return labelWidth; } set { labelWidth = value; Arrange(); } }
        // The text area leaves out the drop-down button beside it.
        public int TextAreaWidth
        {
            get { return combo.Width - SystemInformation.VerticalScrollBarWidth; }
            set { combo.Width = value + SystemInformation.VerticalScrollBarWidth; Arrange(); }
        }

        public RibbonComboBoxStyle DropDownStyle
        {
            get { return combo.DropDownStyle == ComboBoxStyle.DropDownList ? RibbonComboBoxStyle.DropDownList : RibbonComboBoxStyle.DropDown; }
            set { combo.DropDownStyle = value == RibbonComboBoxStyle.DropDownList ? ComboBoxStyle.DropDownList : ComboBoxStyle.DropDown; }
        }

        public int SelectedIndex { get { return combo.SelectedIndex; } set { combo.SelectedIndex = value; } }

        public RibbonItem SelectedItem
        {
            get { int i = combo.SelectedIndex; return i >= 0 && i < Items.Count ? Items[i] : null; }
            set { combo.SelectedIndex = Items.List.IndexOf(value); }
        }

        public override string Text
        {
            get { return combo.Text; }
            set
            {
                if (combo.DropDownStyle == ComboBoxStyle.DropDownList)
                    combo.SelectedIndex = Items.List.FindIndex(i => i.Text == value);
                else
                    combo.Text = value;
            }
        }

        void Arrange()
        {
            label.Visible = !string.IsNullOrEmpty(label.Text);
            // The label keeps at least its text's width, so it is never cut.
            label.AutoSize = false;
            label.Width = Math.Max(labelWidth, TextRenderer.MeasureText(label.Text ?? "", label.Font).Width + 10);
            combo.ItemHeight = Math.Max(combo.ItemHeight, combo.Font.Height + 2);
            label.Height = combo.Height;
            int x = label.Visible ? label.Width + 2 : 0;
            combo.Location = new Point(x, 0);
            panel.Size = new Size(x + combo.Width, combo.Height);
            host.Size = panel.Size;
            FitList();
            Sync();
        }

        // The list opens as wide as its longest entry (with its picture), never narrower than the box.
        void FitList()
        {
            int w = combo.Width;
            foreach (RibbonItem i in Items)
            {
                int img = i.SmallImage == null && i.LargeImage == null ? 0 : 19;
                w = Math.Max(w, TextRenderer.MeasureText(i.Text ?? "", combo.Font).Width + img + SystemInformation.VerticalScrollBarWidth + 8);
            }
            combo.DropDownWidth = w;
        }

        void DrawItem(object sender, DrawItemEventArgs e)
        {
            e.DrawBackground();
            if (e.Index >= 0 && e.Index < Items.Count)
            {
                RibbonItem i = Items[e.Index];
                Rectangle r = e.Bounds;
                Image img = i.SmallImage ?? i.LargeImage;
                if (img != null)
                {
                    e.Graphics.DrawImage(img, new Rectangle(r.X + 1, r.Y + (r.Height - 16) / 2, 16, 16));
                    r.X += 19;
                    r.Width -= 19;
                }
                TextRenderer.DrawText(e.Graphics, i.Text, e.Font, r, e.ForeColor, TextFormatFlags.VerticalCenter | TextFormatFlags.Left | TextFormatFlags.SingleLine | TextFormatFlags.EndEllipsis);
            }
            e.DrawFocusRectangle();
        }

        internal override ToolStripItem CreateItem(bool menu) { return host; }
        internal override void Hook(ToolStripItem it) { }

        internal override void Apply(ToolStripItem it) { ApplyHosted(it, ToolTip); }

        internal override void FillDropDown()
        {
            int sel = combo.SelectedIndex;
            combo.BeginUpdate();
            combo.Items.Clear();
            foreach (RibbonItem i in Items) combo.Items.Add(i.Text ?? "");
            combo.EndUpdate();
            if (sel >= 0 && sel < combo.Items.Count && Items.Count > 0) combo.SelectedIndex = sel;
            FitList();
        }

        internal override void ItemChanged()
        {
            for (int n = 0; n < Items.Count && n < combo.Items.Count; n++)
                if ((string)combo.Items[n] != (Items[n].Text ?? "")) combo.Items[n] = Items[n].Text ?? "";
            FitList();
            combo.Invalidate();
        }
    }

    public class RibbonGalleryItem : RibbonItem
    {
        internal RibbonGallery Gallery { get { return Collection == null ? null : Collection.Owner as RibbonGallery; } }

        public bool Selected
        {
            get { return Gallery != null && Gallery.SelectedIndex == Collection.List.IndexOf(this); }
            set
            {
                if (Gallery == null) return;
                if (value) Gallery.SelectedIndex = Collection.List.IndexOf(this);
                else if (Selected) Gallery.SelectedIndex = -1;
            }
        }
    }

    public class RibbonGalleryItemCollection : RibbonItemCollection
    {
        internal RibbonGalleryItemCollection(IItemOwner owner) : base(owner) { }

        public new RibbonGalleryItem this[int index] { get { return (RibbonGalleryItem)List[index]; } }
        public new RibbonGalleryItem Add(string text) { return (RibbonGalleryItem)base.Add(text); }
        internal override RibbonItem NewItem() { return new RibbonGalleryItem(); }
    }

    // A gallery shows its items as a grid of pictures: in the ribbon itself when Expanded, and in its drop-down
    // together with its MenuItems.
    public class RibbonGallery : RibbonDropDownBase
    {
        int selected = -1, visibleItems = 4;
        Size itemSize = new Size(56, 56);
        bool expanded = true;
        readonly GalleryView inline, full;
        readonly Panel inlinePanel = new Panel();
        readonly Button arrow = new Button { Text = "\u25BE", Width = 16, FlatStyle = FlatStyle.Flat };
        readonly ToolStripControlHost inlineHost, fullHost;
        readonly ToolStripDropDownMenu menu = new ToolStripDropDownMenu();

        public RibbonItemCollection MenuItems { get; }
        public event EventHandler SelectedIndexChanged;

        public RibbonGallery()
        {
            inline = new GalleryView(this, true);
            full = new GalleryView(this, false);
            inlinePanel.Controls.Add(inline);
            inlinePanel.Controls.Add(arrow);
            inlineHost = new ToolStripControlHost(inlinePanel);
            fullHost = new ToolStripControlHost(full);
            MenuItems = new RibbonItemCollection(new MenuOwner(this));
            menu.Opening += (s, e) => { RaiseDropDown(); AttachHosts(menu); };
            arrow.Click += (s, e) => menu.Show(arrow, new Point(0, arrow.Height));
            FillMenu();
            Resize();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                inlineHost.Dispose();
                fullHost.Dispose();
                inlinePanel.Dispose();
                full.Dispose();
                menu.Dispose();
            }
            base.Dispose(disposing);
        }

        public new RibbonGalleryItemCollection Items { get { return (RibbonGalleryItemCollection)base.Items; } }
        internal override RibbonItemCollection NewCollection() { return new RibbonGalleryItemCollection(this); }

        public Size ItemSize { get { return itemSize; } set { itemSize = value; Resize(); } }
        public int VisibleItems { get { return visibleItems; } set { visibleItems = Math.Max(1, value); Resize(); } }

        public bool Expanded
        {
            get { return expanded; }
            set
            {
                if (expanded == value) return;
                expanded = value;
                if (Item != null && Item.Owner != null) Item.Owner.Items.Remove(Item);
                Item = null;
                if (Collection != null) Collection.Owner.Changed(true);
            }
        }

        public int SelectedIndex
        {
            get { return selected; }
            set
            {
                if (value < -1 || value >= Items.Count) value = -1;
                if (selected == value) return;
                selected = value;
                inline.Invalidate();
                full.Invalidate();
                SelectedIndexChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        public RibbonGalleryItem SelectedItem { get { return selected >= 0 && selected < Items.Count ? Items[selected] : null; } }

        internal void ItemClicked(int index)
        {
            SelectedIndex = index;
            Items[index].RaiseClick();
            if (menu.Visible) CloseDropDowns(fullHost);
        }

        void Resize()
        {
            inline.Arrange();
            full.Arrange();
            arrow.Location = new Point(inline.Width, 0);
            arrow.Height = inline.Height;
            inlinePanel.Size = new Size(inline.Width + arrow.Width, inline.Height);
            inlineHost.Size = inlinePanel.Size;
            fullHost.Size = full.Size;
            Sync();
        }

        void FillMenu()
        {
            menu.Items.Clear();
            menu.Items.Add(fullHost);
            if (MenuItems.Count > 0) menu.Items.Add(new ToolStripSeparator());
            foreach (RibbonItem i in MenuItems) menu.Items.Add(i.GetItem(Place.Menu));
        }

        internal override void FillDropDown()
        {
            if (selected >= Items.Count) selected = -1;
            Resize();
        }

        internal override void ItemChanged() { inline.Invalidate(); full.Invalidate(); }

        internal override ToolStripItem CreateItem(bool menuPlace)
        {
            if (expanded && !menuPlace) return inlineHost;
            ToolStripDropDownItem d = menuPlace ? (ToolStripDropDownItem)new ToolStripMenuItem() : new ToolStripDropDownButton();
            d.DropDown = menu;
            return d;
        }

        internal override void Hook(ToolStripItem it)
        {
            if (it != inlineHost) it.Click += (s, e) => RaiseClick();
        }

        internal override void Apply(ToolStripItem it)
        {
            if (it == inlineHost)
            {
                it.Name = Name;
                it.AccessibleName = Name;
                it.Enabled = Enabled;
                it.Visible = Visible;
                it.ToolTipText = ToolTip ?? Text;
            }
            else base.Apply(it);
        }

        class MenuOwner : IItemOwner
        {
            readonly RibbonGallery g;
            public MenuOwner(RibbonGallery g) { this.g = g; }
            public C1Ribbon Ribbon { get { return g.Ribbon; } }
            public void Changed(bool structure) { if (structure) g.FillMenu(); }
        }
    }

    // The grid of a gallery's items: inline shows a few columns and scrolls, the drop-down shows them all.
    class GalleryView : Control
    {
        const int InlineHeight = 66;
        readonly RibbonGallery g;
        readonly bool inline;
        int hover = -1, scroll, cols = 1;

        public GalleryView(RibbonGallery g, bool inline)
        {
            this.g = g;
            this.inline = inline;
            DoubleBuffered = true;
            BackColor = SystemColors.Window;
        }

        public void Arrange()
        {
            Size s = g.ItemSize;
            int n = Math.Max(1, g.Items.Count);
            if (inline)
            {
                int rows = Math.Max(1, InlineHeight / s.Height);
                cols = Math.Max(1, Math.Min((g.VisibleItems + rows - 1) / rows, 480 / s.Width));
                Size = new Size(cols * s.Width, Math.Min(rows, (n + cols - 1) / cols) * s.Height);
            }
            else
            {
                cols = Math.Max(1, Math.Min(Math.Max(g.VisibleItems, 4), 640 / s.Width));
                Size = new Size(cols * s.Width, Math.Min(((n + cols - 1) / cols) * s.Height, 480));
            }
            scroll = 0;
            Invalidate();
        }

        Rectangle Cell(int i)
        {
            Size s = g.ItemSize;
            return new Rectangle(i % cols * s.Width, i / cols * s.Height - scroll, s.Width, s.Height);
        }

        int HitTest(Point p)
        {
            for (int i = 0; i < g.Items.Count; i++)
                if (Cell(i).Contains(p)) return i;
            return -1;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            for (int i = 0; i < g.Items.Count; i++)
            {
                Rectangle r = Cell(i);
                if (!r.IntersectsWith(e.ClipRectangle)) continue;
                RibbonGalleryItem it = g.Items[i];
                if (i == g.SelectedIndex) e.Graphics.FillRectangle(SystemBrushes.Highlight, r);
                else if (i == hover) e.Graphics.FillRectangle(SystemBrushes.ControlLight, r);
                Rectangle inner = Rectangle.Inflate(r, -2, -2);
                Image img = it.LargeImage ?? it.SmallImage;
                bool textBelow = img != null && inner.Height >= 40 && !string.IsNullOrEmpty(it.Text);
                if (img != null)
                {
                    Rectangle ir = textBelow ? new Rectangle(inner.X, inner.Y, inner.Width, inner.Height - 14) : inner;
                    float k = Math.Min(1f, Math.Min((float)ir.Width / img.Width, (float)ir.Height / img.Height));
                    int w = (int)(img.Width * k), h = (int)(img.Height * k);
                    e.Graphics.DrawImage(img, ir.X + (ir.Width - w) / 2, ir.Y + (ir.Height - h) / 2, w, h);
                }
                if (img == null || textBelow)
                {
                    Rectangle tr = textBelow ? new Rectangle(inner.X, inner.Bottom - 14, inner.Width, 14) : inner;
                    Color c = i == g.SelectedIndex ? SystemColors.HighlightText : ForeColor;
                    TextRenderer.DrawText(e.Graphics, it.Text, Font, tr, c,
                        TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
                }
            }
            ControlPaint.DrawBorder(e.Graphics, ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid);
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            int h = HitTest(e.Location);
            if (h != hover) { hover = h; Invalidate(); }
            base.OnMouseMove(e);
        }

        protected override void OnMouseLeave(EventArgs e)
        {
            hover = -1;
            Invalidate();
            base.OnMouseLeave(e);
        }

        protected override void OnMouseWheel(MouseEventArgs e)
        {
            int rows = (g.Items.Count + cols - 1) / cols;
            int max = Math.Max(0, rows * g.ItemSize.Height - Height);
            scroll = Math.Max(0, Math.Min(max, scroll - Math.Sign(e.Delta) * g.ItemSize.Height));
            Invalidate();
            base.OnMouseWheel(e);
        }

        protected override void OnMouseClick(MouseEventArgs e)
        {
            int h = HitTest(e.Location);
            if (e.Button == MouseButtons.Left && h >= 0) g.ItemClicked(h);
            base.OnMouseClick(e);
        }
    }

    public class RibbonColorPalette
    {
        internal readonly List<Color> Colors = new List<Color>();
        internal event EventHandler Changed;

        public static RibbonColorPalette GetColorPalette(OfficeColorPalette palette)
        {
            var p = new RibbonColorPalette();
            string[] names = palette == OfficeColorPalette.Office2007Olive
                ? new[] { "White", "Black", "OliveDrab", "DarkOliveGreen", "Olive", "YellowGreen", "Khaki", "Goldenrod", "Sienna", "SteelBlue" }
                : new[] { "White", "Black", "LightGray", "DimGray", "RoyalBlue", "Firebrick", "ForestGreen", "DarkOrchid", "DarkCyan", "DarkOrange" };
            foreach (string n in names) p.Colors.Add(Color.FromName(n));
            return p;
        }

        public RibbonColorPalette Clone(string name)
        {
            var p = new RibbonColorPalette();
            p.Colors.AddRange(Colors);
            return p;
        }

        public void Add(Color c) { Colors.Add(c); Changed?.Invoke(this, EventArgs.Empty); }
        public void Clear() { Colors.Clear(); Changed?.Invoke(this, EventArgs.Empty); }
    }

    // A grid of colour swatches; a click picks the colour. ExpandColors adds lighter and darker rows under the
    // first row of the palette.
    public class RibbonColorPickerItem : RibbonItem
    {
        static readonly float[] Shades = { 0.8f, 0.6f, 0.4f, -0.25f, -0.5f };
        readonly Swatches grid;
        readonly ToolStripControlHost host;
        RibbonColorPalette palette;
        OfficeColorPalette officePalette;
        int colorsPerRow = 10;
        bool expandColors, largeButtons;
        Color color;

        public event EventHandler SelectedColorChanged;

        public RibbonColorPickerItem()
        {
            grid = new Swatches(this);
            host = new ToolStripControlHost(grid);
            Palette = RibbonColorPalette.GetColorPalette(OfficeColorPalette.Office);
        }

        public int ColorsPerRow { get { return colorsPerRow; } set { colorsPerRow = Math.Max(1, value); grid.Arrange(); } }
        public bool ExpandColors { get { return expandColors; } set { expandColors = value; grid.Arrange(); } }
        public bool LargeButtons { get { return largeButtons; } set { largeButtons = value; grid.Arrange(); } }
        public Color Color { get { return color; } set { color = value; grid.Invalidate(); } }

        public OfficeColorPalette OfficeColorPalette
        {
            get { return officePalette; }
            set { officePalette = value; Palette = RibbonColorPalette.GetColorPalette(value); }
        }

        public RibbonColorPalette Palette
        {
            get { return palette; }
            set
            {
                if (palette != null) palette.Changed -= PaletteChanged;
                palette = value;
                if (palette != null) palette.Changed += PaletteChanged;
                grid.Arrange();
            }
        }

        void PaletteChanged(object sender, EventArgs e) { grid.Arrange(); }

        // The colours shown, row by row.
        internal List<Color> Shown()
        {
            var l = new List<Color>(palette == null ? new List<Color>() : palette.Colors);
            if (expandColors)
            {
                int n = Math.Min(colorsPerRow, l.Count);
                foreach (float k in Shades)
                    for (int i = 0; i < n; i++)
                        l.Add(k > 0 ? ControlPaint.Light(l[i], k) : ControlPaint.Dark(l[i], -k));
            }
            return l;
        }

        internal void Pick(Color c)
        {
            color = c;
            grid.Invalidate();
            CloseDropDowns(host);
            SelectedColorChanged?.Invoke(this, EventArgs.Empty);
            RaiseClick();
        }

        static void CloseDropDowns(ToolStripItem it) { RibbonDropDownBase.CloseDropDowns(it); }

        internal override ToolStripItem CreateItem(bool menu) { return host; }
        internal override void Hook(ToolStripItem it) { }

        internal override void Apply(ToolStripItem it) { ApplyHosted(it, ToolTip); }

        class Swatches : Control
        {
            readonly RibbonColorPickerItem p;
            int hover = -1;

            public Swatches(RibbonColorPickerItem p)
            {
                this.p = p;
                DoubleBuffered = true;
            }

            int Cell { get { return p.largeButtons ? 18 : 14; } }

            public void Arrange()
            {
                int n = p.palette == null ? 0 : p.Shown().Count;
                int rows = Math.Max(1, (n + p.colorsPerRow - 1) / p.colorsPerRow);
                Size = new Size(p.colorsPerRow * (Cell + 2) + 2, rows * (Cell + 2) + 2);
                if (p.host != null) p.host.Size = Size;
                Invalidate();
            }

            Rectangle Box(int i)
            {
                return new Rectangle(2 + i % p.colorsPerRow * (Cell + 2), 2 + i / p.colorsPerRow * (Cell + 2), Cell, Cell);
            }

            int HitTest(Point pt)
            {
                List<Color> l = p.Shown();
                for (int i = 0; i < l.Count; i++)
                    if (Box(i).Contains(pt)) return i;
                return -1;
            }

            protected override void OnPaint(PaintEventArgs e)
            {
                List<Color> l = p.Shown();
                for (int i = 0; i < l.Count; i++)
                {
                    Rectangle r = Box(i);
                    using (var b = new SolidBrush(l[i])) e.Graphics.FillRectangle(b, r);
                    Color picked = p.color;
                    bool sel = l[i].ToArgb() == picked.ToArgb();
                    e.Graphics.DrawRectangle(i == hover ? Pens.Orange : sel ? Pens.Red : Pens.Gray, r.X, r.Y, r.Width - 1, r.Height - 1);
                }
            }

            protected override void OnMouseMove(MouseEventArgs e)
            {
                int h = HitTest(e.Location);
                if (h != hover) { hover = h; Invalidate(); }
                base.OnMouseMove(e);
            }

            protected override void OnMouseClick(MouseEventArgs e)
            {
                int h = HitTest(e.Location);
                if (e.Button == MouseButtons.Left && h >= 0) p.Pick(p.Shown()[h]);
                base.OnMouseClick(e);
            }
        }
    }
}
