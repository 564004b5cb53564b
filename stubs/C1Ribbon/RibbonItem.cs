// Stand-in for the commercial ComponentOne ribbon (C1.Win.C1Ribbon), written from the editor's use of it:
// the ribbon items, each shown through a Windows Forms ToolStripItem.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace C1.Win.C1Ribbon
{
    public enum TextImageRelation { ImageBeforeText, ImageAboveText }
    public enum SupportedGroupSizing { LargeOnly, SupportedLargeSmall }
    /// <summary>
    /// Only Office2010Blue is defined in this stub, while the library's VisualStyle enumeration
    /// also lists other Office and Windows styles.
    /// </summary>
    public enum VisualStyle { Office2010Blue }

    // Where an item is shown; it decides the ToolStripItem kind and the image size.
    internal enum Place { Group, ToolBar, Menu, AppMenu, StatusBar }

    // What holds a RibbonItemCollection: told when the list or an item in it changes.
    internal interface IItemOwner
    {
        void Changed(bool structure);
        C1Ribbon Ribbon { get; }
    }

    public class RibbonItem : Component
    {
        string name, text, toolTip;
        bool enabled = true, visible = true;
        Image smallImage, largeImage;
        TextImageRelation relation;
        internal RibbonItemCollection Collection;
        internal ToolStripItem Item;
        internal Place Place;

        public object Tag { get; set; }
        public SupportedGroupSizing SupportedGroupSizing { get; set; }
        public event EventHandler Click;

        public string Name { get { return name; } set { name = value; Sync(); } }
        public virtual string Text { get { return text; } set { text = value; Sync(); } }
        public string ToolTip { get { return toolTip; } set { toolTip = value; Sync(); } }
        public bool Enabled { get { return enabled; } set { enabled = value; Sync(); } }
        public bool Visible { get { return visible; } set { visible = value; Sync(); } }
        public Image SmallImage { get { return smallImage; } set { smallImage = value; Sync(); } }
        public Image LargeImage { get { return largeImage; } set { largeImage = value; Sync(); } }
        public TextImageRelation TextImageRelation { get { return relation; } set { relation = value; Sync(); } }
        public C1Ribbon Ribbon { get { return Collection == null ? null : Collection.Owner.Ribbon; } }

        internal bool IsLarge { get { return Place == Place.Group && relation == TextImageRelation.ImageAboveText && largeImage != null; } }
        internal static bool IsMenu(Place p) { return p == Place.Menu || p == Place.AppMenu; }

        // The ToolStripItem that shows this item at place p; a new one when it moves between a menu and a strip.
        internal ToolStripItem GetItem(Place p)
        {
            if (Item == null || IsMenu(p) != IsMenu(Place))
            {
                if (Item != null && Item.Owner != null) Item.Owner.Items.Remove(Item);
                Item = CreateItem(IsMenu(p));
                Hook(Item);
            }
            Place = p;
            Apply(Item);
            return Item;
        }

        internal virtual ToolStripItem CreateItem(bool menu)
        {
            return menu ? (ToolStripItem)new ToolStripMenuItem() : new ToolStripButton();
        }

        internal virtual void Hook(ToolStripItem it)
        {
            it.Click += (s, e) => OnItemClick();
        }

        internal virtual void OnItemClick() { RaiseClick(); }

        internal void RaiseClick()
        {
            Click?.Invoke(this, EventArgs.Empty);
        }

        // Pushes the state onto the ToolStripItem and tells the owner, whose layout may change.
        internal void Sync()
        {
            if (Item != null) Apply(Item);
            if (Collection != null) Collection.Owner.Changed(false);
        }

        internal virtual void Apply(ToolStripItem it)
        {
            it.Name = name;
            it.AccessibleName = name;
            it.Enabled = enabled;
            it.Visible = visible;
            it.Text = text;
            it.ToolTipText = toolTip;
            bool menu = IsMenu(Place);
            Image img = IsLarge || Place == Place.AppMenu ? largeImage ?? smallImage : smallImage ?? largeImage;
            it.Image = img;
            it.ImageScaling = IsLarge || Place == Place.AppMenu ? ToolStripItemImageScaling.None : ToolStripItemImageScaling.SizeToFit;
            if (!menu)
            {
                it.TextImageRelation = IsLarge ? System.Windows.Forms.TextImageRelation.ImageAboveText : System.Windows.Forms.TextImageRelation.ImageBeforeText;
                it.DisplayStyle = string.IsNullOrEmpty(text) ? ToolStripItemDisplayStyle.Image
                    : img == null ? ToolStripItemDisplayStyle.Text : ToolStripItemDisplayStyle.ImageAndText;
                if (string.IsNullOrEmpty(toolTip)) it.ToolTipText = text;
            }
        }

        // The state an item showing a control of its own takes: the control shows its own text.
        internal void ApplyHosted(ToolStripItem it, string toolTip)
        {
            it.Name = name;
            it.AccessibleName = name;
            it.Enabled = enabled;
            it.Visible = visible;
            it.ToolTipText = toolTip;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && Item != null)
            {
                if (Item.Owner != null) Item.Owner.Items.Remove(Item);
                // Mono's items leave undisposed a hosted control whose handle is gone and a drop-down list, which
                // then fail when finalized after its X11 driver has shut down.
                var h = Item as ToolStripControlHost;
                if (h != null) h.Control.Dispose();
                var d = Item as ToolStripDropDownItem;
                if (d != null) d.DropDown.Dispose();
                Item.Dispose();
                Item = null;
            }
            base.Dispose(disposing);
        }

        // Fills a ToolStrip's or menu's item list from a collection.
        internal static void Fill(ToolStripItemCollection dst, RibbonItemCollection src, Place p)
        {
            dst.Clear();
            foreach (RibbonItem i in src) dst.Add(i.GetItem(p));
        }
    }

    public class RibbonItemCollection : IEnumerable
    {
        internal readonly List<RibbonItem> List = new List<RibbonItem>();
        internal readonly IItemOwner Owner;

        internal RibbonItemCollection(IItemOwner owner) { Owner = owner; }

        public int Count { get { return List.Count; } }
        public RibbonItem this[int index] { get { return List[index]; } }
        public IEnumerator GetEnumerator() { return List.GetEnumerator(); }

        public void Add(RibbonItem item)
        {
            if (item.Collection != null) item.Collection.Remove(item);
            List.Add(item);
            item.Collection = this;
            Owner.Changed(true);
        }

        public RibbonItem Add(string text)
        {
            RibbonItem i = NewItem();
            i.Text = text;
            Add(i);
            return i;
        }

        internal virtual RibbonItem NewItem() { return new RibbonButton(); }

        public void Remove(RibbonItem item)
        {
            if (List.Remove(item))
            {
                item.Collection = null;
                if (item.Item != null && item.Item.Owner != null) item.Item.Owner.Items.Remove(item.Item);
                Owner.Changed(true);
            }
        }

        public void Clear()
        {
            foreach (RibbonItem i in List)
            {
                i.Collection = null;
                if (i.Item != null && i.Item.Owner != null) i.Item.Owner.Items.Remove(i.Item);
            }
            List.Clear();
            Owner.Changed(true);
        }

        public void ClearAndDisposeItems()
        {
            RibbonItem[] old = List.ToArray();
            Clear();
            foreach (RibbonItem i in old) i.Dispose();
        }
    }

    public class RibbonButton : RibbonItem
    {
    }

    public class RibbonToggleButton : RibbonItem
    {
        bool pressed;
        public string ToggleGroupName { get; set; }
        public event EventHandler PressedChanged;

        public bool Pressed
        {
            get { return pressed; }
            set
            {
                if (pressed == value) return;
                pressed = value;
                Sync();
                // Pressing one button of a toggle group releases the others beside it.
                if (pressed && !string.IsNullOrEmpty(ToggleGroupName) && Collection != null)
                    foreach (RibbonItem i in Collection.List.ToArray())
                    {
                        var t = i as RibbonToggleButton;
                        if (t != null && t != this && t.ToggleGroupName == ToggleGroupName) t.Pressed = false;
                    }
                PressedChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        internal override void OnItemClick()
        {
            // A pressed button of a toggle group stays pressed, like a radio button.
            if (!(pressed && !string.IsNullOrEmpty(ToggleGroupName))) Pressed = !pressed;
            RaiseClick();
        }

        internal override void Apply(ToolStripItem it)
        {
            base.Apply(it);
            var b = it as ToolStripButton;
            if (b != null) b.Checked = pressed;
            var m = it as ToolStripMenuItem;
            if (m != null) m.Checked = pressed;
        }
    }

    public class RibbonCheckBox : RibbonItem
    {
        readonly CheckBox box = new CheckBox { AutoSize = true, BackColor = Color.Transparent };
        public event EventHandler CheckedChanged;

        public RibbonCheckBox()
        {
            box.CheckedChanged += (s, e) => CheckedChanged?.Invoke(this, EventArgs.Empty);
            box.Click += (s, e) => RaiseClick();
        }

        public bool Checked { get { return box.Checked; } set { box.Checked = value; } }

        internal override ToolStripItem CreateItem(bool menu) { return new ToolStripControlHost(box); }
        internal override void Hook(ToolStripItem it) { }

        internal override void Apply(ToolStripItem it)
        {
            box.Text = Text;
            ApplyHosted(it, ToolTip);
        }
    }

    public class RibbonLabel : RibbonItem
    {
        string description;
        public string Description { get { return description; } set { description = value; Sync(); } }

        internal override ToolStripItem CreateItem(bool menu) { return new ToolStripLabel(); }

        internal override void Apply(ToolStripItem it)
        {
            base.Apply(it);
            if (!string.IsNullOrEmpty(description) && string.IsNullOrEmpty(ToolTip)) it.ToolTipText = description;
        }
    }

    public class RibbonSeparator : RibbonItem
    {
        internal override ToolStripItem CreateItem(bool menu) { return new ToolStripSeparator(); }
    }

    // A row of recent-file style entries in the application menu: its labels make up one clickable entry.
    public class RibbonListItem : RibbonItem, IItemOwner
    {
        public RibbonItemCollection Items { get; }

        public RibbonListItem() { Items = new RibbonItemCollection(this); }

        void IItemOwner.Changed(bool structure) { Sync(); }
        C1Ribbon IItemOwner.Ribbon { get { return Ribbon; } }

        internal override void Apply(ToolStripItem it)
        {
            base.Apply(it);
            var texts = new List<string>();
            foreach (RibbonItem i in Items)
            {
                if (!string.IsNullOrEmpty(i.Text)) texts.Add(i.Text);
                if (it.Image == null) it.Image = i.SmallImage;
                var l = i as RibbonLabel;
                if (string.IsNullOrEmpty(it.ToolTipText)) it.ToolTipText = l != null && l.Description != null ? l.Description : i.ToolTip;
            }
            if (string.IsNullOrEmpty(Text)) it.Text = string.Join("  ", texts.ToArray());
        }
    }

    public class RibbonTrackBar : RibbonItem
    {
        readonly TrackBar bar = new TrackBar { AutoSize = false, Width = 120, Height = 22, TickStyle = TickStyle.None };
        public event EventHandler ValueChanged;

        public RibbonTrackBar()
        {
            bar.ValueChanged += (s, e) => ValueChanged?.Invoke(this, EventArgs.Empty);
        }

        public int Minimum { get { return bar.Minimum; } set { bar.Minimum = value; } }
        public int Maximum { get { return bar.Maximum; } set { bar.Maximum = value; } }
        public int Value { get { return bar.Value; } set { bar.Value = value; } }
        public int StepFrequency { get { return bar.SmallChange; } set { bar.SmallChange = value; } }

        public int TickFrequency
        {
            get { return bar.TickStyle == TickStyle.None ? 0 : bar.TickFrequency; }
            set
            {
                bar.TickStyle = value > 0 ? TickStyle.BottomRight : TickStyle.None;
                if (value > 0) bar.TickFrequency = value;
            }
        }

        internal override ToolStripItem CreateItem(bool menu) { return new ToolStripControlHost(bar); }
        internal override void Hook(ToolStripItem it) { }

        internal override void Apply(ToolStripItem it) { ApplyHosted(it, ToolTip ?? Text); }
    }

    // Hosts any Windows Forms control as a ribbon item.
    public class RibbonControlHost : RibbonItem
    {
        readonly ToolStripControlHost host;

        public RibbonControlHost(Control control)
        {
            host = new Host(control);
            control.Click += (s, e) => RaiseClick();
        }

        // Shows the control at its own size, not at its preferred one (a docked slider's is 0 wide).
        class Host : ToolStripControlHost
        {
            public Host(Control c) : base(c) { }
            public override Size GetPreferredSize(Size constrainingSize) { return Control.Size; }
        }

        public Control Control { get { return host.Control; } }
        public Font Font { get { return Control.Font; } set { Control.Font = value; Sync(); } }
        public Color ForeColor { get { return Control.ForeColor; } set { Control.ForeColor = value; } }
        public int Width { get { return Control.Width; } set { Control.Width = value; Sync(); } }

        // A transparent colour means "the ribbon's own background": the control keeps its colour then.
        public Color BackColor
        {
            get { return Control.BackColor; }
            set { if (value.A == 255) Control.BackColor = value; }
        }

        public override string Text
        {
            get { return Control.Text; }
            set { Control.Text = value; Sync(); }
        }

        internal override ToolStripItem CreateItem(bool menu) { return host; }
        internal override void Hook(ToolStripItem it) { }

        internal override void Apply(ToolStripItem it) { ApplyHosted(it, ToolTip); }
    }
}
