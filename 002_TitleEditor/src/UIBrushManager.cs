/*
 * Binds a ribbon brush menu, and in stroke mode the thickness, dash-style and corner-style combos,
 * to the brush of the first selected graphics object. The constructor fills the controls;
 * UpdateBrushUI then reads the selection's stroke or fill brush into m_Brush, m_Stroke and m_Fill
 * and shows it in the menu text, image and combos. Change handlers write user edits back to those
 * cached objects inside undo scopes and skip work while Updating is true, so values that the
 * refresh writes into the combos are not sent back. Modal gradient and picture dialogs return
 * their values through Applied events. The manager runs in stroke mode only when the constructor
 * receives a thickness combo.
 */
using System;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using System.Drawing;
using VB = Microsoft.VisualBasic;
using C1.Win.C1Ribbon;
using GraphicsUI;

namespace TitleEditor
{
    public class UIBrushManager : UIManagerBase
    {
        /// <summary>
        /// Setting this property moves the DropDown handler from the previous menu to the new one,
        /// so the handler stays on at most one menu; null only detaches it. Synchronized makes the
        /// setter lock on this instance.
        /// </summary>
        public virtual RibbonMenu m_Menu
        {
            get
            {
                return _m_Menu;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler dropDownHandler = m_Menu_DropDown;
                RibbonMenu temp = _m_Menu;
                if ((temp is not null))
                {
                    temp.DropDown -= dropDownHandler;
                }

                _m_Menu = value;
                temp = _m_Menu;
                if ((temp is not null))
                {
                    temp.DropDown += dropDownHandler;
                }
            }
        }


        private RibbonMenu _m_Menu;
        /// <summary>
        /// Same detach-then-attach pattern as m_Menu: the Click handler follows whichever button is
        /// currently assigned.
        /// </summary>
        public virtual RibbonButton m_Transparent
        {
            get
            {
                return _m_Transparent;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler clickHandler = m_Transparent_Click;
                RibbonButton temp = _m_Transparent;
                if ((temp is not null))
                {
                    temp.Click -= clickHandler;
                }

                _m_Transparent = value;
                temp = _m_Transparent;
                if ((temp is not null))
                {
                    temp.Click += clickHandler;
                }
            }
        }


        private RibbonButton _m_Transparent;
        /// <summary>
        /// Click on the assigned button opens the gradient dialog through m_Gradient_Click.
        /// </summary>
        public virtual RibbonButton m_Gradient
        {
            get
            {
                return _m_Gradient;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler clickHandler = m_Gradient_Click;
                RibbonButton temp = _m_Gradient;
                if ((temp is not null))
                {
                    temp.Click -= clickHandler;
                }

                _m_Gradient = value;
                temp = _m_Gradient;
                if ((temp is not null))
                {
                    temp.Click += clickHandler;
                }
            }
        }


        private RibbonButton _m_Gradient;
        /// <summary>
        /// Click on the assigned button opens the picture dialog through m_Bitmap_Click.
        /// </summary>
        public virtual RibbonButton m_Bitmap
        {
            get
            {
                return _m_Bitmap;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler clickHandler = m_Bitmap_Click;
                RibbonButton temp = _m_Bitmap;
                if ((temp is not null))
                {
                    temp.Click -= clickHandler;
                }

                _m_Bitmap = value;
                temp = _m_Bitmap;
                if ((temp is not null))
                {
                    temp.Click += clickHandler;
                }
            }
        }


        private RibbonButton _m_Bitmap;
        /// <summary>
        /// ValueChanged on the wrapper is routed to m_StrokeThickness_TextChanged; it is only
        /// assigned in stroke mode, and IsStroke tests it for null.
        /// </summary>
        public virtual RibbonComboWrapper m_StrokeThickness
        {
            get
            {
                return _m_StrokeThickness;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                RibbonComboWrapper.ValueChangedEventHandler valueChangedHandler = m_StrokeThickness_TextChanged;
                RibbonComboWrapper temp = _m_StrokeThickness;
                if ((temp is not null))
                {
                    temp.ValueChanged -= valueChangedHandler;
                }

                _m_StrokeThickness = value;
                temp = _m_StrokeThickness;
                if ((temp is not null))
                {
                    temp.ValueChanged += valueChangedHandler;
                }
            }
        }


        private RibbonComboWrapper _m_StrokeThickness;
        /// <summary>
        /// ChangeCommitted is used rather than a text event, so the handler fires once a choice is
        /// committed.
        /// </summary>
        public virtual RibbonComboBox m_StrokeStyle
        {
            get
            {
                return _m_StrokeStyle;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler changeCommittedHandler = m_StrokeStyle_TextChanged;
                RibbonComboBox temp = _m_StrokeStyle;
                if ((temp is not null))
                {
                    temp.ChangeCommitted -= changeCommittedHandler;
                }

                _m_StrokeStyle = value;
                temp = _m_StrokeStyle;
                if ((temp is not null))
                {
                    temp.ChangeCommitted += changeCommittedHandler;
                }
            }
        }


        private RibbonComboBox _m_StrokeStyle;
        /// <summary>
        /// Holds the gradient dialog only while it is open, so its Applied event reaches
        /// m_GradientForm_Applied; setting it back to null detaches the handler.
        /// </summary>
        public virtual frmGradient m_GradientForm
        {
            get
            {
                return _m_GradientForm;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                frmGradient.AppliedEventHandler appliedHandler = m_GradientForm_Applied;
                frmGradient temp = _m_GradientForm;
                if (temp is not null)
                {
                    temp.Applied -= appliedHandler;
                }

                _m_GradientForm = value;
                temp = _m_GradientForm;
                if (temp is not null)
                {
                    temp.Applied += appliedHandler;
                }
            }
        }

        private frmGradient _m_GradientForm;
        /// <summary>
        /// Assigned only in stroke mode; UpdateBrushUI shows it only when the stroked object is a
        /// RectangleObject.
        /// </summary>
        public virtual RibbonComboBox m_CornerStyle
        {
            get
            {
                return _m_CornerStyle;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler changeCommittedHandler = m_CornerStyle_TextChanged;
                RibbonComboBox temp = _m_CornerStyle;
                if ((temp is not null))
                {
                    temp.ChangeCommitted -= changeCommittedHandler;
                }

                _m_CornerStyle = value;
                temp = _m_CornerStyle;
                if ((temp is not null))
                {
                    temp.ChangeCommitted += changeCommittedHandler;
                }
            }
        }


        private RibbonComboBox _m_CornerStyle;
        /// <summary>
        /// The brush being edited: the stroke brush in stroke mode, the fill in fill mode, or null
        /// when the first selected object has neither; UpdateBrushUI rebuilds it on each refresh.
        /// </summary>
        private GraphicsEngine.GraphicsBrush m_Brush;
        /// <summary>
        /// Set only in stroke mode when the first selected object is a StrokeObjectBase; every
        /// stroke edit checks it for null.
        /// </summary>
        private GraphicsEngine.StrokeObjectBase m_Stroke;
        /// <summary>
        /// Set only in fill mode, to the object that owns m_Brush.
        /// </summary>
        private GraphicsEngine.BrushObjectBase m_Fill;
        /// <summary>
        /// Assigned when the picture dialog opens, which attaches m_BitmapForm_Applied to its
        /// Applied event.
        /// </summary>
        public virtual frmBitmap m_BitmapForm
        {
            get
            {
                return _m_BitmapForm;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                frmBitmap.AppliedEventHandler appliedHandler = m_BitmapForm_Applied;
                frmBitmap temp = _m_BitmapForm;
                if (temp is not null)
                {
                    temp.Applied -= appliedHandler;
                }

                _m_BitmapForm = value;
                temp = _m_BitmapForm;
                if (temp is not null)
                {
                    temp.Applied += appliedHandler;
                }
            }
        }

        private frmBitmap _m_BitmapForm;
        /// <summary>
        /// Receives the context-menu item created in SetupContextMenu, so clicks on it reach
        /// m_ShowBrush_Click.
        /// </summary>
        public virtual ToolStripItem m_ShowBrush
        {
            get
            {
                return _m_ShowBrush;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler clickHandler = m_ShowBrush_Click;
                ToolStripItem temp = _m_ShowBrush;
                if (temp is not null)
                {
                    temp.Click -= clickHandler;
                }

                _m_ShowBrush = value;
                temp = _m_ShowBrush;
                if (temp is not null)
                {
                    temp.Click += clickHandler;
                }
            }
        }

        private ToolStripItem _m_ShowBrush;
        //Methods
        protected bool IsStroke
        {
            // Stroke mode depends only on whether the constructor got a thickness combo, not on
            // what is selected.
            get
            {
                return m_StrokeThickness is not null;
            }
        }

        /// <summary>
        /// Accessibility objects are cached once found; a failed lookup leaves the field null, so
        /// the search runs again on the next click.
        /// </summary>
        private System.Windows.Forms.AccessibleObject m_BrushAccess;
        private System.Windows.Forms.AccessibleObject m_HomeAccess;
        /// <summary>
        /// Opens this brush menu from the context menu: it first triggers the default action of the
        /// "rHome" element, then that of the element named after m_Menu, so the order matters;
        /// either step is skipped if its element is not found.
        /// </summary>
        private void m_ShowBrush_Click(object sender, EventArgs e)
        {
            if (m_HomeAccess is null)
            {
                m_HomeAccess = UIHelper.FindAccessibleObject(m_Menu.Ribbon.AccessibilityObject, "rHome");
            }

            if (m_HomeAccess is not null)
            {
                m_HomeAccess.DoDefaultAction();
            }

            if (m_BrushAccess is null)
            {
                m_BrushAccess = UIHelper.FindAccessibleObject(m_Menu.Ribbon.AccessibilityObject, m_Menu.Name);
            }

            if (m_BrushAccess is not null)
            {
                m_BrushAccess.DoDefaultAction();
            }
        }

        protected override void UpdateUI()
        {
            // The brush controls are refreshed before the base class refreshes its own state.
            UpdateBrushUI();
            base.UpdateUI();
        }

        //Overrides

        public override void SetupContextMenu(ContextMenuStrip ctx)
        {
            // A null m_StrokeStyle means fill mode, and then a separator goes before the item; the
            // stroke item is appended without one.
            if (m_StrokeStyle is null)
            {
                ctx.Items.Add("-");
                m_ShowBrush = ctx.Items.Add(Lang.GetText("EditFill"));
            }
            else
            {
                m_ShowBrush = ctx.Items.Add(Lang.GetText("EditStroke"));
            }
        }
        //Structure

        public UIBrushManager(RibbonMenu mnu, RibbonComboBox strokeStyle, RibbonComboBox strokeThickness, RibbonGroup[] groups, RibbonComboBox cornerStyle) : base()
        {

            // mnu.Items is cleared so that only the items built here appear in the menu.
            m_Groups = groups;
            mnu.Items.Clear();

            //Create Controls

            if (strokeThickness is not null)
            {
                m_StrokeThickness = new RibbonComboWrapper(strokeThickness);
                // Thickness choices run 0 to 15 in steps of 1 (16 entries) and then 16 to 48 in
                // steps of 2 (17 entries), 33 entries in all.
                int i = 0;
                do
                {
                    m_StrokeThickness.ComboBox.Items.Add(i.ToString());
                    i += 1;
                }
                while (i <= 15);

                i = 16;
                do
                {
                    m_StrokeThickness.ComboBox.Items.Add(i.ToString());
                    i += 2;
                }
                while (i <= 48);

                // The dash styles are later matched by their localized text, so these labels must
                // use the same Lang keys as UpdateBrushUI and m_StrokeStyle_TextChanged.
                m_StrokeStyle = strokeStyle;
                RibbonButton but;
                but = new RibbonButton();
                but.Text = Lang.GetText("Solid");
                but.SmallImage = My.Resources.Resources.solid16;
                m_StrokeStyle.Items.Add(but);
                but = new RibbonButton();
                but.Text = Lang.GetText("Dash");
                but.SmallImage = My.Resources.Resources.dash16;
                m_StrokeStyle.Items.Add(but);
                but = new RibbonButton();
                but.Text = Lang.GetText("Dot");
                but.SmallImage = My.Resources.Resources.dot16;
                m_StrokeStyle.Items.Add(but);
                but = new RibbonButton();
                but.Text = Lang.GetText("DashDot");
                but.SmallImage = My.Resources.Resources.dashdot16;
                m_StrokeStyle.Items.Add(but);
                but = new RibbonButton();
                but.Text = Lang.GetText("DashDotDot");
                but.SmallImage = My.Resources.Resources.dashdotdot16;
                m_StrokeStyle.Items.Add(but);

                // Corner-style entries are matched by text as well, against the "Rounded" and
                // "Square" keys.
                m_CornerStyle = cornerStyle;

                m_CornerStyle.Items.Add(Lang.GetText("Rounded"));
                m_CornerStyle.Items.Add(Lang.GetText("Square"));
            }

            // The color picker items come first in the menu, followed by a separator and the
            // Transparent, Gradient and Picture buttons.
            CreateColorPicker(mnu.Items);

            var sep = new RibbonSeparator();
            mnu.Items.Add(sep);
            m_Transparent = new RibbonButton();
            m_Transparent.Text = Lang.GetText("Transparent");
            m_Transparent.SmallImage = My.Resources.Resources.transparent16;
            mnu.Items.Add(m_Transparent);
            m_Gradient = new RibbonButton();
            m_Gradient.Text = Lang.GetText("Gradient");
            m_Gradient.SmallImage = My.Resources.Resources.gradient16;
            mnu.Items.Add(m_Gradient);
            m_Bitmap = new RibbonButton();
            m_Bitmap.Text = Lang.GetText("Picture");
            m_Bitmap.SmallImage = My.Resources.Resources.image16;
            mnu.Items.Add(m_Bitmap);
            // The menu is assigned last, which hooks its DropDown handler only after all items are
            // in place.
            m_Menu = mnu;

            // The initial refresh shows the current selection as soon as the manager is built.
            UpdateBrushUI();
        }

        protected override void SetColor(GraphicsEngine.ColorF c, bool undo)
        {
            // Does nothing when no brush is bound, for example when the first selected object has
            // no stroke or fill of the needed kind.
            if (m_Brush is not null)
            {
                GraphicsEngine.GraphicsEditorUndoMonitor undoMonitor = null;
                // When undo is false no undo scope is opened, so the caller controls whether this
                // color change is recorded.
                if (undo)
                {
                    undoMonitor = CreateUndo("Brush Color");
                }
                m_Brush.Color = c;
                // Picking a color on a gradient, picture or transparent brush switches it to a
                // solid color; the UI refreshes only when the type really changes, because the
                // menu label and image depend on the type.
                if (m_Brush.Type != GraphicsEngine.GraphicsBrushType.Color)
                {

                    m_Brush.Type = GraphicsEngine.GraphicsBrushType.Color;
                    UpdateBrushUI();
                }
                undoMonitor?.Dispose();
            }
        }

        private void UpdateBrushUI()
        {
            // The whole refresh runs between BeginUpdate and EndUpdate, the same span in which the
            // combo handlers see Updating and return early.
            BeginUpdate();


            // All three references are cleared first so that, with no suitable object selected, no
            // handler can edit an object from an earlier selection.
            m_Fill = null;
            m_Brush = null;
            m_Stroke = null;

            // Only the first selected object is read; with several selected, the controls show and
            // edit that one alone.
            var first = GetFirstObject();
            if (first is not null)
            {
                if (IsStroke)
                {
                    if (first is GraphicsEngine.StrokeObjectBase so)
                    {
                        m_Stroke = so;
                        m_Brush = so.StrokeBrush;
                        // SetGroups(true) is reached only when an editable brush was found; every
                        // other path disables the groups with false.
                        SetGroups(true);
                    }
                    else
                    {
                        SetGroups(false);
                    }
                }
                else
                {
                    if (first is GraphicsEngine.BrushObjectBase bo)
                    {
                        m_Brush = bo.Fill;
                        m_Fill = bo;
                        SetGroups(true);
                    }
                    else
                    {
                        SetGroups(false);
                    }
                }
            }
            else
            {
                SetGroups(false);
            }
            var brush = m_Brush;
            if (brush is not null)
            {
                // Alpha editing stays off except for solid colors, which turn it back on below.
                m_ColorPickerAlphaHost.Enabled = false;
                switch (brush.Type)
                {
                    case GraphicsEngine.GraphicsBrushType.None:
                        {
                            m_Menu.Text = Lang.GetText("Transparent");
                            m_Menu.SmallImage = My.Resources.Resources.transparent16;
                            break;
                        }

                    // For a solid brush the picker is also loaded with the current color via
                    // SetColorUI.
                    case GraphicsEngine.GraphicsBrushType.Color:
                        {
                            m_Menu.Text = Lang.GetText("Color");
                            m_Menu.SmallImage = My.Resources.Resources.color16b;
                            var c = m_Brush.Color;
                            SetColorUI(c);
                            m_ColorPickerAlphaHost.Enabled = true;
                            break;
                        }

                    // Linear and radial gradients share one label and image; types not listed here
                    // leave the menu text unchanged.
                    case GraphicsEngine.GraphicsBrushType.LinearGradient:
                    case GraphicsEngine.GraphicsBrushType.RadialGradient:
                        {
                            m_Menu.Text = Lang.GetText("Gradient");
                            m_Menu.SmallImage = My.Resources.Resources.gradient16;
                            break;
                        }

                    case GraphicsEngine.GraphicsBrushType.Bitmap:
                        {
                            {
                                m_Menu.Text = Lang.GetText("Picture");
                                m_Menu.SmallImage = My.Resources.Resources.image16;
                            }

                            break;
                        }
                }
            }
            if (m_Stroke is not null)
            {
                // The thickness is written as text, so a value such as 2.5 appears even though it
                // is not one of the listed entries.
                m_StrokeThickness.Value = m_Stroke.StrokeThickness.ToString();
                switch (m_Stroke.StrokeStyle.DashStyle)
                {
                    case GraphicsEngine.GraphicsDashStyle.Solid:
                        {
                            m_StrokeStyle.Text = Lang.GetText("Solid");
                            break;
                        }

                    case GraphicsEngine.GraphicsDashStyle.Dash:
                        {
                            m_StrokeStyle.Text = Lang.GetText("Dash");
                            break;
                        }

                    case GraphicsEngine.GraphicsDashStyle.Dot:
                        {
                            m_StrokeStyle.Text = Lang.GetText("Dot");
                            break;
                        }

                    case GraphicsEngine.GraphicsDashStyle.DashDot:
                        {
                            m_StrokeStyle.Text = Lang.GetText("DashDot");
                            break;
                        }

                    case GraphicsEngine.GraphicsDashStyle.DashDotDot:
                        {
                            m_StrokeStyle.Text = Lang.GetText("DashDotDot");
                            break;
                        }
                }

                // The corner-style combo is shown only for rectangles and hidden for every other
                // stroked object.
                if (m_Stroke is GraphicsEngine.RectangleObject ro)
                {
                    switch (ro.CornerStyle)
                    {
                        case GraphicsEngine.GraphicsCornerStyle.Rounded:
                            {
                                m_CornerStyle.Text = Lang.GetText("Rounded");
                                break;
                            }

                        case GraphicsEngine.GraphicsCornerStyle.Square:
                            {
                                m_CornerStyle.Text = Lang.GetText("Square");
                                break;
                            }
                    }

                    m_CornerStyle.Visible = true;
                }
                else
                {
                    m_CornerStyle.Visible = false;
                }
            }

            EndUpdate();
        }

        private void SetType(GraphicsEngine.GraphicsBrushType t)
        {
            // The undo scope is opened even when the type already matches, but the brush and UI
            // are changed only when it differs.
            if (m_Brush is not null)
            {
                using (CreateUndo("Brush Type"))
                {
                    if (m_Brush.Type != t)
                    {
                        m_Brush.Type = t;
                        UpdateBrushUI();
                    }
                }
            }
        }

        private void m_Transparent_Click(object sender, EventArgs e)
        {
            SetType(GraphicsEngine.GraphicsBrushType.None);
        }

        /// <summary>
        /// Fills a combo with one localized name per value of eEnum's type and selects the entry
        /// whose integer value equals iValue; for example, with values 0 and 1 and iValue 1 the
        /// second entry is selected. If nothing matches, the selection that was in place after
        /// Clear stays.
        /// </summary>
        public static void FillGradientType(ComboBox cCombo, Enum eEnum, int iValue)
        {
            cCombo.Enabled = false;
            cCombo.Items.Clear();
            foreach (object oValue in Enum.GetValues(eEnum.GetType()))
            {
                cCombo.Items.Add(Lang.GetText(oValue.ToString()));
                if (VB.CompilerServices.Conversions.ToInteger(oValue) == iValue)
                {
                    cCombo.SelectedIndex = (cCombo.Items.Count - 1);
                }
            }

            cCombo.Enabled = true;
        }

        private void m_Gradient_Click(object sender, EventArgs e)
        {
            // m_Brush is used without a null check here.
            var t = m_Brush.Type;
            // A brush that is not already a gradient opens the dialog as a linear gradient.
            if (t != GraphicsEngine.GraphicsBrushType.LinearGradient && t != GraphicsEngine.GraphicsBrushType.RadialGradient)
            {
                t = GraphicsEngine.GraphicsBrushType.LinearGradient;
            }

            using (var frm = new frmGradient())
            {
                m_GradientForm = frm;
                // The cast goes by numeric value, so the GraphicsGradientType members must share
                // numbers with the gradient members of GraphicsBrushType.
                var g = (GraphicsEngine.GraphicsGradientType)t;
                UIHelper.FillComboFromEnum2(frm.cboGradientType, g, (int)g);
                var w = m_Brush.WrapX;
                UIHelper.FillComboFromEnum2(frm.cboWrap, w, (int)w);
                // Default stops are created on the brush itself before the dialog opens, outside
                // any undo scope, and they stay even if the dialog is cancelled.
                if (m_Brush.Stops.Count == 0)
                {
                    m_Brush.CreateDefaultStops();
                }
                frm.tAngle.Value = (int)Math.Round(m_Brush.GradientAngle);
                {
                    var items = frm.gStops.Items;
                    var stops = m_Brush.Stops;
                    int last = stops.Count - 1;
                    // Stops at position 0 and 1 recolor the first and last items already in the
                    // gradient control; inner stops are added as new items. For example, stops at
                    // 0, 0.5 and 1 recolor both end items and add one item at 0.5.
                    for (int i = 0; i <= last; i++)
                    {
                        var stop = (GraphicsEngine.GraphicsGradientStop)stops[i];
                        if (stop.Position == 0)
                        {
                            items[0].Color = D2DEngine.GDIHelper.ToColor(stop.Color);
                        }
                        else if (stop.Position == 1f)
                        {
                            items[items.Length - 1].Color = D2DEngine.GDIHelper.ToColor(stop.Color);
                        }
                        else
                        {
                            var uigs = new UIGradientItem(stop.Position, D2DEngine.GDIHelper.ToColor(stop.Color));
                            frm.gStops.Add(uigs);
                        }
                    }

                }

                // The dialog is modal, so Applied can fire several times while it is open;
                // clearing m_GradientForm afterwards detaches the handler before the form is
                // disposed.
                frm.ShowDialog();
                m_GradientForm = null;
            }
        }

        private void m_GradientForm_Applied(object sender, EventArgs e)
        {
            // CreateUndoXML is used here because the stop list is rebuilt as a whole.
            using (CreateUndoXML("Gradient"))
            {
                var frm = m_GradientForm;
                var t = GraphicsEngine.GraphicsGradientType.Linear;
                t = (GraphicsEngine.GraphicsGradientType)UIHelper.GetEnumFromCombo2(frm.cboGradientType, t);
                // The stops are replaced entirely by the dialog's items, in the order the control
                // holds them.
                m_Brush.Stops.Clear();
                foreach (UIGradientItem item in frm.gStops.Items)
                {
                    var stop = new GraphicsEngine.GraphicsGradientStop();
                    stop.Position = item.Position;
                    stop.Color = D2DEngine.GDIHelper.FromColor(item.Color);
                    m_Brush.Stops.Add(stop);
                }
                {
                    // withBlock is a ref alias of the m_Brush field, so the assignments below
                    // change the brush held by the manager.
                    ref var withBlock = ref m_Brush;
                    var oldwrap = withBlock.WrapX;
                    // One wrap combo drives both axes; the current WrapX is the fallback when the
                    // combo has no valid choice.
                    withBlock.WrapX = (GraphicsEngine.GraphicsWrap)UIHelper.GetEnumFromCombo2(frm.cboWrap, oldwrap);
                    withBlock.WrapY = (GraphicsEngine.GraphicsWrap)UIHelper.GetEnumFromCombo2(frm.cboWrap, oldwrap);
                    withBlock.GradientAngle = (float)frm.tAngle.Value;
                    withBlock.Type = (GraphicsEngine.GraphicsBrushType)t;
                }
            }

            // Refresh runs after the undo scope closes so that the menu label matches the new
            // gradient type.
            UpdateBrushUI();
        }

        private void m_Bitmap_Click(object sender, EventArgs e)
        {
            if (m_Brush is not null)
            {
                using (var frm = new frmBitmap())
                {
                    m_BitmapForm = frm;
                    // The dialog is pre-filled from the brush; scale values are turned into text
                    // with ToString and read back by SingleTryParse in m_BitmapForm_Applied.
                    frm.txtSource.Text = D2DEngine.UIGraphicsHelper.GetBitmapSource(m_Brush.Bitmap);
                    UIHelper.FillComboFromEnum2(frm.cboSizeMode, m_Brush.BitmapSizeMode, (int)m_Brush.BitmapSizeMode);
                    UIHelper.FillComboFromEnum2(frm.cboWrapX, m_Brush.WrapX, (int)m_Brush.WrapX);
                    UIHelper.FillComboFromEnum2(frm.cboWrapY, m_Brush.WrapY, (int)m_Brush.WrapY);
                    frm.txtScaleX.Text = m_Brush.BitmapScale.X.ToString();
                    frm.txtScaleY.Text = m_Brush.BitmapScale.Y.ToString();
                    frm.ShowDialog();
                }
            }
        }

        private void m_BitmapForm_Applied(object sender, EventArgs e)
        {
            // The undo step is recorded before any property changes.
            AddUndo("Picture Change");
            var frm = (frmBitmap)sender;
            {
                var f = m_Brush.Composition;
                var b = m_Brush.Bitmap;
                // The bitmap is passed by ref together with the brush's Composition, and the
                // result is assigned back to the brush.
                D2DEngine.UIGraphicsHelper.SetBitmapSource(f, ref b, frm.txtSource.Text);
                m_Brush.Bitmap = b;
            }

            m_Brush.BitmapSizeMode = (GraphicsEngine.GraphicsSizeMode)UIHelper.GetEnumFromCombo2(frm.cboSizeMode, m_Brush.BitmapSizeMode);
            m_Brush.WrapX = (GraphicsEngine.GraphicsWrap)UIHelper.GetEnumFromCombo2(frm.cboWrapX, m_Brush.WrapX);
            m_Brush.WrapY = (GraphicsEngine.GraphicsWrap)UIHelper.GetEnumFromCombo2(frm.cboWrapY, m_Brush.WrapY);
            var scale = m_Brush.BitmapScale;
            // The new scale is assigned back only when both scale texts parse, so a bad entry in
            // either box keeps the brush's old scale.
            if (GraphicsEngine.GraphicsXML.SingleTryParse(frm.txtScaleX.Text, ref scale.X) && GraphicsEngine.GraphicsXML.SingleTryParse(frm.txtScaleY.Text, ref scale.Y))
            {
                m_Brush.BitmapScale = scale;
            }
            // Switching to Bitmap goes through SetType, which opens its own undo scope and
            // refreshes the UI only if the type changes.
            SetType(GraphicsEngine.GraphicsBrushType.Bitmap);
        }

        private void m_StrokeThickness_TextChanged(object sender, EventArgs e)
        {
            // Ignored while Updating, so the refresh's own write of the thickness value does not
            // create an undo step.
            if (!Updating)
            {
                if (m_Stroke is not null)
                {
                    Single thick = 0;
                    // Text that float.TryParse rejects is ignored, and no undo step is created for
                    // it; parsing uses the current culture.
                    if (float.TryParse(m_StrokeThickness.Value, out thick))
                    {
                        using (CreateUndo("Stroke Thickness"))
                        {
                            m_Stroke.StrokeThickness = thick;
                        }
                    }
                }
            }
        }

        private void m_StrokeStyle_TextChanged(object sender, EventArgs e)
        {
            if (!Updating)
            {
                // The undo scope is opened before matching, so text that matches no style still
                // opens a scope while changing nothing.
                using (CreateUndo("Stroke Style"))
                {
                    // The text is compared with each localized label in turn; the first match
                    // picks the dash style.
                    switch (m_StrokeStyle.Text)
                    {
                        case var @case when @case == Lang.GetText("Solid"):
                            {
                                SetStrokeDashStyle(GraphicsEngine.GraphicsDashStyle.Solid);
                                break;
                            }

                        case var case1 when case1 == Lang.GetText("Dash"):
                            {
                                SetStrokeDashStyle(GraphicsEngine.GraphicsDashStyle.Dash);
                                break;
                            }

                        case var case2 when case2 == Lang.GetText("Dot"):
                            {
                                SetStrokeDashStyle(GraphicsEngine.GraphicsDashStyle.Dot);
                                break;
                            }

                        case var case3 when case3 == Lang.GetText("DashDot"):
                            {
                                SetStrokeDashStyle(GraphicsEngine.GraphicsDashStyle.DashDot);
                                break;
                            }

                        case var case4 when case4 == Lang.GetText("DashDotDot"):
                            {
                                SetStrokeDashStyle(GraphicsEngine.GraphicsDashStyle.DashDotDot);
                                break;
                            }
                    }
                }
            }
        }

        private void m_CornerStyle_TextChanged(object sender, EventArgs e)
        {
            if (!Updating)
            {
                using (CreateUndo("Corner Style"))
                {
                    // Only the two localized labels added in the constructor map to corner styles;
                    // any other text changes nothing.
                    switch (m_CornerStyle.Text)
                    {
                        case var @case when @case == Lang.GetText("Rounded"):
                            {
                                SetStrokeCornerStyle(GraphicsEngine.GraphicsCornerStyle.Rounded);
                                break;
                            }

                        case var case1 when case1 == Lang.GetText("Square"):
                            {
                                SetStrokeCornerStyle(GraphicsEngine.GraphicsCornerStyle.Square);
                                break;
                            }
                    }
                }
            }
        }

        private void SetStrokeDashStyle(GraphicsEngine.GraphicsDashStyle s)
        {
            // Does nothing when no stroked object is selected.
            if (m_Stroke is not null)
            {
                m_Stroke.StrokeStyle.DashStyle = s;
            }
        }

        private void SetStrokeCornerStyle(GraphicsEngine.GraphicsCornerStyle s)
        {
            if (m_Stroke is not null)
            {
                // Only rectangles have a corner style; other stroked objects are left unchanged.
                if (m_Stroke is GraphicsEngine.RectangleObject ro)
                {
                    ro.CornerStyle = s;
                }
            }
        }
        private void m_Menu_DropDown(object sender, EventArgs e)
        {
            // Recent colors are reloaded each time the menu opens, so colors picked elsewhere show
            // up in this menu.
            UpdateRecentColors();
        }
    }
}
