/*
 * Base for the ribbon panels that edit a selection of GraphicsObject instances. SetObjects stores
 * the selection and calls the overridable UpdateUI; the undo helpers reach the shared undo stack
 * through the first object's root composition. CreateColorPicker builds a colour group of a main
 * palette, a recent-colours palette, an alpha slider and a "more colours" button. Every route from
 * those controls converts through GetColorUI and ends in the overridable SetColor. SetColorUI
 * writes to the controls inside BeginUpdate/EndUpdate, and the change handlers check Updating so
 * that writes made from code are not passed back to SetColor.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using C1.Win.C1Input;
using C1.Win.C1Ribbon;
using D2DEngine;
using GraphicsEngine;
using GraphicsUI;
using TitleEditor.My;

namespace TitleEditor
{
    //ベースとなるUI
    public class UIManagerBase : IDisposable
    {
        /// <summary>
        /// Nesting counter behind Updating; BeginUpdate raises it and EndUpdate lowers it, and any
        /// value above zero means the controls are being set from code.
        /// </summary>
        int m_UpdatingCount;
        /// <summary>
        /// Starts as an empty array and SetObjects replaces null with an empty array, so the undo
        /// methods can read Length without a null check.
        /// </summary>
        protected GraphicsObject[] m_Objects = new GraphicsObject[0];
        /// <summary>
        /// Upper end of the alpha slider; GetColorUI divides the slider value by 100, so 0..100
        /// maps to alpha 0.0..1.0 (for example 40 gives 0.4).
        /// </summary>
        protected const int ALPHA_MAX = 100;
        protected const int LINEHEIGHT_MAX = 200;

        //有効/無効
        protected RibbonGroup[] m_Groups;

        //色ピッカ
        RibbonColorPickerItem _m_ColorPicker;
        /// <summary>
        /// Each setter like this one detaches the handler from the old control before attaching it
        /// to the new one. A newly created delegate still removes the old subscription, because
        /// delegates compare equal by target and method. The main picker's SelectedColorChanged
        /// goes to the same handler as the alpha slider, and that handler tells the two apart by
        /// sender.
        /// </summary>
        protected virtual RibbonColorPickerItem m_ColorPicker
        {
            get
            {
                return _m_ColorPicker;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var handler = new System.EventHandler(m_ColorPickerAlpha_ValueChanged);
                RibbonColorPickerItem withBlock = _m_ColorPicker;
                if (withBlock != null)
                {
                    withBlock.SelectedColorChanged -= handler;
                }
                _m_ColorPicker = value;
                withBlock = _m_ColorPicker;
                if (withBlock != null)
                {
                    withBlock.SelectedColorChanged += handler;
                }
            }
        }

        UITrackTextBar _m_ColorPickerAlpha;
        protected virtual UITrackTextBar m_ColorPickerAlpha
        {
            get
            {
                return _m_ColorPickerAlpha;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // BeginChange is wired as well, so an undo entry is recorded once before the
                // slider starts moving rather than on every value step.
                var valueChangedHandler = new UITrackTextBar.ValueChangedEventHandler(m_ColorPickerAlpha_ValueChanged);
                var beginChangeHandler = new UITrackTextBar.BeginChangeEventHandler(m_ColorPickerAlpha_BeginChange);

                var withBlock = _m_ColorPickerAlpha;
                if (withBlock != null)
                {
                    withBlock.ValueChanged -= valueChangedHandler;
                    withBlock.BeginChange -= beginChangeHandler;
                }
                _m_ColorPickerAlpha = value;
                withBlock = _m_ColorPickerAlpha;
                if (withBlock != null)
                {
                    withBlock.ValueChanged += valueChangedHandler;
                    withBlock.BeginChange += beginChangeHandler;
                }
            }
        }

        protected UITrackBarControlHost m_ColorPickerAlphaHost;

        RibbonButton _m_ColorPickerMore;
        protected virtual RibbonButton m_ColorPickerMore
        {
            get
            {
                return _m_ColorPickerMore;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var handler = new System.EventHandler(m_ColorPickerMore_Click);
                var withBlock = _m_ColorPickerMore;
                if (withBlock != null)
                {
                    withBlock.Click -= handler;
                }
                _m_ColorPickerMore = value;
                withBlock = _m_ColorPickerMore;
                if (withBlock != null)
                {
                    withBlock.Click += handler;
                }
            }
        }

        RibbonColorPickerItem _m_ColorPickerRecent;
        protected virtual RibbonColorPickerItem m_ColorPickerRecent
        {
            get
            {
                return _m_ColorPickerRecent;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var handler = new System.EventHandler(m_ColorPickerRecent_SelectedColorChanged);
                var withBlock = _m_ColorPickerRecent;
                if (withBlock != null)
                {
                    withBlock.SelectedColorChanged -= handler;
                }
                _m_ColorPickerRecent = value;
                withBlock = _m_ColorPickerRecent;
                if (withBlock != null)
                {
                    withBlock.SelectedColorChanged += handler;
                }
            }
        }

        frmColorDialog _m_ColorDialog;
        /// <summary>
        /// Public so the dialog created in m_ColorPickerMore_Click can be held here; while it is
        /// assigned, its ColorApplied event pushes colours into the selection before the dialog
        /// closes.
        /// </summary>
        public virtual frmColorDialog m_ColorDialog
        {
            get
            {
                return _m_ColorDialog;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var handler = new GraphicsUI.frmColorDialog.ColorAppliedEventHandler(m_ColorDialog_ColorApplied);
                var withBlock = _m_ColorDialog;
                if (withBlock != null)
                {
                    withBlock.ColorApplied -= handler;
                }
                _m_ColorDialog = value;
                withBlock = _m_ColorDialog;
                if (withBlock != null)
                {
                    withBlock.ColorApplied += handler;
                }
            }
        }

        /// <summary>
        /// Enables or disables every ribbon group at once; does nothing when no groups have been
        /// assigned.
        /// </summary>
        protected void SetGroups(bool enabled)
        {
            if (m_Groups != null)
            {
                foreach (var g in m_Groups)
                    g.Enabled = enabled;
            }
        }

        public virtual void SetupContextMenu(ContextMenuStrip ctx)
        {
        }

        /// <summary>
        /// A null selection becomes an empty array; UpdateUI then lets the subclass refresh its
        /// controls from the new objects.
        /// </summary>
        public virtual void SetObjects(GraphicsObject[] o)
        {
            if (o == null)
                m_Objects = new GraphicsObject[0];
            else
                m_Objects = o;

            UpdateUI();
        }

        /// <summary>
        /// Sorts ascending by ZIndex into a new array. List.Sort is not stable, so objects with
        /// equal ZIndex may swap places.
        /// </summary>
        protected void SortObjects()
        {
            var l = new List<GraphicsObject>();
            l.AddRange(m_Objects);
            l.Sort(new ZIndexComparer());
            m_Objects = l.ToArray();
        }

        /// <summary>
        /// Orders by ZIndex alone: lower values come first, and equal values compare as 0.
        /// </summary>
        class ZIndexComparer : IComparer<GraphicsObject>
        {
            public int Compare(GraphicsObject x, GraphicsObject y)
            {
                if (x.ZIndex > y.ZIndex)
                {
                    return 1;
                }
                else if (x.ZIndex < y.ZIndex)
                {
                    return -1;
                }
                return 0;
            }
        }

        /// <summary>
        /// Order matters here: m_ColorPickerRecent has to be assigned before UpdateRecentColors,
        /// which reads its Palette. Black and white are appended after the cloned Office palette.
        /// Assigning through the properties is what hooks up each control's event.
        /// </summary>
        public void CreateColorPicker(RibbonItemCollection dst)
        {
            m_ColorPicker = new RibbonColorPickerItem();
            m_ColorPicker.ColorsPerRow = 12;
            m_ColorPicker.Palette = RibbonColorPalette.GetColorPalette(OfficeColorPalette.Office).Clone("GT");
            m_ColorPicker.ExpandColors = true;
            m_ColorPicker.LargeButtons = false;
            m_ColorPicker.Palette.Add(System.Drawing.Color.Black);
            m_ColorPicker.Palette.Add(System.Drawing.Color.White);
            dst.Add(m_ColorPicker);

            m_ColorPickerRecent = new RibbonColorPickerItem();
            m_ColorPickerRecent.ColorsPerRow = 12;
            m_ColorPickerRecent.ExpandColors = false;
            m_ColorPickerRecent.LargeButtons = false;
            m_ColorPickerRecent.Palette = RibbonColorPalette.GetColorPalette(OfficeColorPalette.Office).Clone("GTRecent");
            UpdateRecentColors();
            dst.Add(m_ColorPickerRecent);

            m_ColorPickerAlphaHost = new UITrackBarControlHost();
            // The slider is the control held by the ribbon host; the cast assumes the host always
            // holds a UITrackTextBar.
            m_ColorPickerAlpha = (UITrackTextBar)m_ColorPickerAlphaHost.Control;
            m_ColorPickerAlpha.Maximum = ALPHA_MAX;
            dst.Add(m_ColorPickerAlphaHost);

            m_ColorPickerMore = new RibbonButton();
            m_ColorPickerMore.Text = Lang.GetText("MoreColors", "");
            dst.Add(m_ColorPickerMore);
        }

        /// <summary>
        /// Shared by the main picker and the alpha slider, and skipped while Updating. Only a pick
        /// in the main picker adds to the recent-colours setting and asks SetColor for an undo.
        /// Slider changes pass false because BeginChange has already recorded the undo.
        /// </summary>
        private void m_ColorPickerAlpha_ValueChanged(object sender, System.EventArgs e)
        {

            if (Updating == false)
            {
                GraphicsEngine.ColorF c = GetColorUI();
                if (ReferenceEquals(m_ColorPicker, sender))
                {
                    // Rebuilds the stored recent list with the new colour and the previous
                    // entries; the setting changes in memory only, since Save is not called here.
                    My.MySettingsProperty.Settings.RecentColors = UIColorHelper.RecentColorsToString(D2DEngine.GDIHelper.ToColor(c), GraphicsUI.UIColorHelper.RecentColorsFromString(My.MySettingsProperty.Settings.RecentColors));
                }
                SetColor(c, ReferenceEquals(sender, m_ColorPicker));
            }
        }

        private void m_ColorPickerAlpha_BeginChange(object sender, System.EventArgs e)
        {
            AddUndo("Color Alpha");
        }

        /// <summary>
        /// A recent colour is loaded into the main controls first, so the alpha slider is reset
        /// from the converted colour's alpha. The colour is then read back and applied with an
        /// undo.
        /// </summary>
        private void m_ColorPickerRecent_SelectedColorChanged(object sender, System.EventArgs e)
        {

            if (Updating == false)
            {
                SetColorUI(D2DEngine.GDIHelper.FromColor(m_ColorPickerRecent.Color));
                SetColor(GetColorUI(), true);
            }
        }

        /// <summary>
        /// The dialog is modal; colours it applies while open reach the selection through
        /// m_ColorDialog_ColorApplied. The recent list is written and saved only when the dialog
        /// reports HasApplied.
        /// </summary>
        private void m_ColorPickerMore_Click(object sender, System.EventArgs e)
        {
            using (var f = new GraphicsUI.frmColorDialog())
            {
                m_ColorDialog = f;
                f.RecentColors = GraphicsUI.UIColorHelper.RecentColorsFromString(My.MySettingsProperty.Settings.RecentColors);
                f.SelectedColor = D2DEngine.GDIHelper.ToColor(GetColorUI());
                f.ShowDialog();
                if (f.HasApplied)
                {
                    My.MySettingsProperty.Settings.RecentColors = UIColorHelper.RecentColorsToString(f.SelectedColor, f.RecentColors);
                    My.MySettingsProperty.Settings.Save();
                }
            }
        }

        /// <summary>
        /// Rebuilds the recent palette from settings, keeping at most the first 12 colours (one row
        /// at ColorsPerRow 12); a null list leaves the palette empty.
        /// </summary>
        protected void UpdateRecentColors()
        {
            var pal = m_ColorPickerRecent.Palette;
            pal.Clear();
            Color[] l = UIColorHelper.RecentColorsFromString(My.MySettingsProperty.Settings.RecentColors);
            if (l != null)
            {
                int i = l.Length;
                if (i > 12)
                    i = 12;
                for (int j = 0; j < i; j++)
                    pal.Add(l[j]);
            }
        }

        /// <summary>
        /// Hook for subclasses to apply the colour to the selection; undo tells them whether to
        /// record an undo entry first. It does nothing in this class.
        /// </summary>
        protected virtual void SetColor(ColorF c, bool undo)
        {
        }

        /// <summary>
        /// Combines the palette colour with the slider: a slider value of 75 gives A = 0.75,
        /// whatever alpha the picker colour holds.
        /// </summary>
        protected GraphicsEngine.ColorF GetColorUI()
        {
            GraphicsEngine.ColorF c = D2DEngine.GDIHelper.FromColor(m_ColorPicker.Color);
            c.A = (float)(m_ColorPickerAlpha.Value / 100d);
            return c;
        }

        /// <summary>
        /// The update bracket stops the handlers from calling SetColor while the controls are
        /// written. Alpha is rounded onto the slider (0.333 gives 33) and then forced to 1 so that
        /// both palettes show the opaque colour.
        /// </summary>
        protected void SetColorUI(GraphicsEngine.ColorF c)
        {
            BeginUpdate();
            m_ColorPickerAlpha.Value = (int)Math.Round(c.A * 100.0);
            c.A = 1.0f;
            m_ColorPicker.Color = D2DEngine.GDIHelper.ToColor(c);
            m_ColorPickerRecent.Color = D2DEngine.GDIHelper.ToColor(c);
            EndUpdate();
        }

        /// <summary>
        /// Applies each colour the dialog reports, with an undo, by passing it through the same
        /// controls as a manual pick.
        /// </summary>
        private void m_ColorDialog_ColorApplied(object sender, System.EventArgs e)
        {
            SetColorUI(D2DEngine.GDIHelper.FromColor(m_ColorDialog.SelectedColor));
            SetColor(GetColorUI(), true);
        }

        protected virtual void UpdateUI()
        {
        }

        /// <summary>
        /// Returns null rather than throwing when nothing is selected.
        /// </summary>
        protected GraphicsObject GetFirstObject()
        {
            if ((m_Objects != null && m_Objects.Length > 0))
                return m_Objects[0];
            return null;
        }

        /// <summary>
        /// Returns null, not an empty array, when there is no selection.
        /// </summary>
        protected GraphicsObject[] GetAllObjects()
        {
            if ((m_Objects != null && m_Objects.Length > 0))
                return m_Objects;
            return null;
        }

        /// <summary>
        /// Follows the first object to its root composition and returns that composition's undo
        /// stack. It returns null when there is no object, no owner or no root. The cast is a hard
        /// one, so a root of another type throws.
        /// </summary>
        public virtual GraphicsEditorUndo GetEditorUndo()
        {
            var o = GetFirstObject();
            if (o != null)
            {
                var c = o.OwnerComposition;
                if (c != null)
                {
                    var r = (GraphicsComposition)c.GetRootComposition();
                    if (r != null)
                    {
                        return r.Undo;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Same as CreateUndoXML except for the final true/false argument passed to the monitor.
        /// </summary>
        public GraphicsEditorUndoMonitor CreateUndo(string szDescription)
        {
            return new GraphicsEditorUndoMonitor(GetEditorUndo(), szDescription, GetFirstObject(), false);
        }

        public GraphicsEditorUndoMonitor CreateUndoXML(string szDescription)
        {
            return new GraphicsEditorUndoMonitor(GetEditorUndo(), szDescription, GetFirstObject(), true);
        }

        /// <summary>
        /// Opens one undo step and adds each named property whose value is not null, on every
        /// selected object or only the first. For two objects and ["X","Y"], up to four entries are
        /// added. Nothing happens without a selection or an undo stack.
        /// </summary>
        public void AddUndo(string szDescription, string[] propertyNames, bool firstOnly)
        {
            if ((m_Objects.Length > 0))
            {
                var ge = GetEditorUndo();
                if (ge != null)
                {
                    ge.Begin(szDescription);
                    foreach (GraphicsObject o in m_Objects)
                    {
                        foreach (var p in propertyNames)
                        {
                            if ((object)o.GetProperty(p) != null)
                                ge.Add(o, p);
                        }
                        if (firstOnly)
                            break;
                    }
                    ge.Commit(true);
                }
            }
        }

        /// <summary>
        /// Records one property of a given object as a separate committed step, whether or not that
        /// object is in the selection.
        /// </summary>
        public void AddUndo(string szDescription, GraphicsObject o, string prop)
        {
            var ge = GetEditorUndo();
            if (ge != null)
            {
                ge.Begin(szDescription);
                ge.Add(o, prop);
                ge.Commit(true);
            }
        }

        /// <summary>
        /// Single-property form of the method below.
        /// </summary>
        public void BeginUndo(string szDescription, string propertyName, bool firstOnly)
        {
            BeginUndo(szDescription, new string[] { propertyName }, firstOnly);
        }

        /// <summary>
        /// Same gathering as AddUndo, but the step is left open; the caller makes the change and
        /// then calls CommitUndo to close it.
        /// </summary>
        public void BeginUndo(string szDescription, string[] propertyNames, bool firstOnly)
        {
            if ((m_Objects.Length > 0))
            {
                var ge = GetEditorUndo();
                if (ge != null)
                {
                    ge.Begin(szDescription);
                    foreach (GraphicsObject o in m_Objects)
                    {
                        foreach (var p in propertyNames)
                        {
                            if ((object)o.GetProperty(p) != null)
                                ge.Add(o, p);
                        }
                        if (firstOnly)
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Opens a step for one property of a given object; it stays open until CommitUndo.
        /// </summary>
        public void BeginUndo(string szDescription, GraphicsObject o, string prop)
        {
            var ge = GetEditorUndo();
            if (ge != null)
            {
                ge.Begin(szDescription);
                ge.Add(o, prop);
            }
        }

        /// <summary>
        /// Closes the step opened by a BeginUndo overload, passing false where the AddUndo property
        /// overloads pass true.
        /// </summary>
        public void CommitUndo()
        {
            var ge = GetEditorUndo();
            if (ge != null)
            {
                ge.Commit(false);
            }
        }

        public void AddUndo(string szDescription, string propertyName, bool firstOnly)
        {
            AddUndo(szDescription, new string[] { propertyName }, firstOnly);
        }

        /// <summary>
        /// Records the whole first selected object; the alpha slider's BeginChange uses this form.
        /// </summary>
        public void AddUndo(string szDescription)
        {
            AddUndo(szDescription, GetFirstObject());
        }

        /// <summary>
        /// Stores the object with change type UpdateObject instead of a property list; does nothing
        /// when the object or the undo stack is null.
        /// </summary>
        public void AddUndo(string szDescription, GraphicsObject o)
        {
            var ge = GetEditorUndo();
            if (ge != null && o != null)
            {
                ge.Begin(szDescription);
                ge.Add(o, GraphicsEditorChangeType.UpdateObject);
                ge.Commit(false);
            }
        }

        /// <summary>
        /// Calls may nest: two BeginUpdate calls need two EndUpdate calls before the handlers run
        /// again.
        /// </summary>
        protected void BeginUpdate()
        {
            System.Threading.Interlocked.Increment(ref m_UpdatingCount);
        }

        protected void EndUpdate()
        {
            System.Threading.Interlocked.Decrement(ref m_UpdatingCount);
        }

        protected bool Updating
        {
            get
            {
                return m_UpdatingCount > 0;
            }
        }

        /// <summary>
        /// Walks backwards so that removing an item does not shift items not yet visited. Each
        /// button is unhooked and disposed, and a single "None" entry is then added. Every existing
        /// item is cast to RibbonButton.
        /// </summary>
        protected void ClearObjectMenu(RibbonMenu mnu, System.EventHandler itemClick)
        {
            for (int i = mnu.Items.Count - 1; i >= 0; i -= 1)
            {
                var btn = (RibbonButton)mnu.Items[i];
                btn.Click -= itemClick;
                mnu.Items.Remove(btn);
                btn.Dispose();
            }
            ((RibbonButton)mnu.Items.Add(Lang.GetText("None", ""))).Click += itemClick;
        }

        /// <summary>
        /// Lists, by name, every other object in the first selected object's composition, after the
        /// "None" entry; the selected object itself is left out.
        /// </summary>
        protected void FillObjectMenu(RibbonMenu mnu, System.EventHandler itemClick)
        {
            ClearObjectMenu(mnu, itemClick);
            var fobj = GetFirstObject();

            if (fobj != null)
            {
                var ren = (GraphicsCompositionRenderBase)fobj.OwnerComposition;
                if (ren != null)
                {
                    foreach (GraphicsObject go in ren.Objects)
                    {
                        if (!ReferenceEquals(go, fobj))
                        {
                            ((RibbonButton)mnu.Items.Add(go.Name)).Click += itemClick;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Hook for subclass cleanup, called at most once from Dispose(bool).
        /// </summary>
        protected virtual void DisposeInternal()
        {
        }

        #region IDisposable Support
        // 重複する呼び出しを検出するには
        private bool disposedValue = false;

        /// <summary>
        /// The flag lets DisposeInternal run only on the first call, whether the call comes from
        /// Dispose or from the finalizer.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (!this.disposedValue)
            {
                DisposeInternal();
            }
            this.disposedValue = true;
        }

        /// <summary>
        /// If Dispose was never called, cleanup runs here on the finalizer thread with disposing
        /// false.
        /// </summary>
        ~UIManagerBase()
        {
            Dispose(false);
        }

        /// <summary>
        /// Suppressing finalization afterwards keeps the finalizer from running the cleanup path
        /// again.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            
            GC.SuppressFinalize(this);
        }
        #endregion
    }

    /// <summary>
    /// Puts a C1NumericEdit into a ribbon the same way UITrackBarControlHost holds the alpha
    /// slider.
    /// </summary>
    public class UINumbericBoxControlHost : RibbonControlHost
    {
        public UINumbericBoxControlHost() : base(new C1NumericEdit())
        {
        }
    }

    //オブジェクト宛イベント
    public class UIObjectEventArgs : System.EventArgs
    {
        /// <summary>
        /// Each constructor sets only TheObject or SrcObjects; the other fields stay null until the
        /// sender fills them in.
        /// </summary>
        public GraphicsObject TheObject;
        public GraphicsObject[] SrcObjects;
        public GraphicsObject DestObject;
        public string NewName;
        public UIObjectEventArgs(GraphicsObject obj) : base()
        {
            TheObject = obj;
        }

        public UIObjectEventArgs(GraphicsObject[] objs) : base()
        {
            SrcObjects = objs;
        }
    }
}
