/*
 * Keeps a ribbon's text-formatting controls in step with the first selected object when it is a
 * text object, and writes control changes back to that object. UpdateTextUI reads the object's
 * font, size, weight, style, alignment, wrapping, direction, uppercase effect, decorations,
 * auto-size and line spacing into the controls between BeginUpdate and EndUpdate. Each control
 * event handler returns early while Updating is set, so filling the controls there does not write
 * the same values back. Otherwise a handler gets the text object, opens an undo step and sets one
 * property. The constructor stores the controls through properties whose setters attach the
 * handlers, fills the size list and builds the auto-size and line-spacing menus.
 */
using System;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic.CompilerServices;
using GraphicsEngine;

namespace TitleEditor
{

public class UITextManager : UIManagerBase
{
    /// <summary>
    /// Backing fields for the controls whose events this class handles; assign them through the
    /// matching m_ properties so that handlers are moved from an old control to a new one.
    /// </summary>
    private UIFontComboBox _m_Font;
    private System.Windows.Forms.ComboBox _m_Size;
    private C1.Win.C1Ribbon.RibbonComboBox _m_FontWeight;
    private C1.Win.C1Ribbon.RibbonToggleButton _m_Italic;
    private C1.Win.C1Ribbon.RibbonToggleButton _m_Underline;
    private C1.Win.C1Ribbon.RibbonToggleButton _m_Strikethrough;
    private C1.Win.C1Ribbon.RibbonToggleButton _m_Left;
    private C1.Win.C1Ribbon.RibbonToggleButton _m_Center;
    private C1.Win.C1Ribbon.RibbonToggleButton _m_Right;
    private C1.Win.C1Ribbon.RibbonToggleButton _m_Justify;
    private C1.Win.C1Ribbon.RibbonToggleButton _m_RTL;
    private C1.Win.C1Ribbon.RibbonToggleButton _m_Top;
    private C1.Win.C1Ribbon.RibbonToggleButton _m_Middle;
    private C1.Win.C1Ribbon.RibbonToggleButton _m_Bottom;
    private C1.Win.C1Ribbon.RibbonToggleButton _m_WordWrapping;
    private C1.Win.C1Ribbon.RibbonToggleButton _m_Uppercase;
    /// <summary>
    /// Font preview list created in the constructor for the font combo box, and released in
    /// DisposeInternal.
    /// </summary>
    private GraphicsFontDisplayList m_FontList;
    /// <summary>
    /// Horizontal alignment buttons in the order Left, Center, Right, Justify; SetHAlignToggle
    /// keeps at most one of them pressed.
    /// </summary>
    private C1.Win.C1Ribbon.RibbonToggleButton[] m_HAlign;
    /// <summary>
    /// Vertical alignment buttons in the order Top, Middle, Bottom, used by SetVAlignToggle the
    /// same way.
    /// </summary>
    private C1.Win.C1Ribbon.RibbonToggleButton[] m_VAlign;
    /// <summary>
    /// Menu whose items are built in the constructor, one toggle button per GraphicsAutoSize value,
    /// each with that value in its Tag.
    /// </summary>
    private C1.Win.C1Ribbon.RibbonMenu m_AutoSize;
    /// <summary>
    /// Host created in the constructor; its Control is the UITrackTextBar stored in
    /// m_LineHeightValue.
    /// </summary>
    private UITrackBarControlHost m_LineHeightHost;
    private UITrackTextBar _m_LineHeightValue;

    public virtual UIFontComboBox m_Font
    {
        get
        {
            return _m_Font;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            // A new delegate for the same instance method compares equal to the one added earlier,
            // so the removal below detaches the handler that was attached when the previous
            // control was assigned.
            var handler = new EventHandler(this.m_Font_TextChanged);
            if (_m_Font != null)
            {
                _m_Font.TextChanged -= handler;
            }

            // Assigning null detaches the old control and leaves the field empty, with no handler
            // attached anywhere.
            _m_Font = value;
            if (_m_Font != null)
            {
                _m_Font.TextChanged += handler;
            }
        }
    }


    public virtual System.Windows.Forms.ComboBox m_Size
    {
        get
        {
            return _m_Size;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            // Font size is committed on every text change, so each parseable value typed along the
            // way becomes its own undo step.
            var handler = new EventHandler(this.m_Size_TextChanged);
            if (_m_Size != null)
            {
                _m_Size.TextChanged -= handler;
            }

            _m_Size = value;
            if (_m_Size != null)
            {
                _m_Size.TextChanged += handler;
            }
        }
    }


    public virtual C1.Win.C1Ribbon.RibbonComboBox m_FontWeight
    {
        get
        {
            return _m_FontWeight;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            // ChangeCommitted rather than a text or index change is used, so the weight is written
            // only when the user commits a choice.
            var handler = new EventHandler(this.m_FontWeight_ChangeCommitted);
            if (_m_FontWeight != null)
            {
                _m_FontWeight.ChangeCommitted -= handler;
            }

            _m_FontWeight = value;
            if (_m_FontWeight != null)
            {
                _m_FontWeight.ChangeCommitted += handler;
            }

        }
    }


    public virtual C1.Win.C1Ribbon.RibbonToggleButton m_Italic
    {
        get
        {
            return _m_Italic;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            var handler = new EventHandler(this.m_Italic_PressedChanged);
            if (_m_Italic != null)
            {
                _m_Italic.PressedChanged -= handler;
            }

            _m_Italic = value;
            if (_m_Italic != null)
            {
                _m_Italic.PressedChanged += handler;
            }
        }
    }


    public virtual C1.Win.C1Ribbon.RibbonToggleButton m_Underline
    {
        get
        {
            return _m_Underline;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            var handler = new EventHandler(this.m_Underline_PressedChanged);
            if (_m_Underline != null)
            {
                _m_Underline.PressedChanged -= handler;
            }

            _m_Underline = value;
            if (_m_Underline != null)
            {
                _m_Underline.PressedChanged += handler;
            }
        }
    }


    public virtual C1.Win.C1Ribbon.RibbonToggleButton m_Strikethrough
    {
        get
        {
            return _m_Strikethrough;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            // Strikethrough shares the underline handler; m_Underline_PressedChanged tells the two
            // buttons apart by comparing sender with m_Underline.
            var handler = new EventHandler(this.m_Underline_PressedChanged);
            if (_m_Strikethrough != null)
            {
                _m_Strikethrough.PressedChanged -= handler;
            }

            _m_Strikethrough = value;
            if (_m_Strikethrough != null)
            {
                _m_Strikethrough.PressedChanged += handler;
            }
        }
    }


    public virtual C1.Win.C1Ribbon.RibbonToggleButton m_Left
    {
        get
        {
            return _m_Left;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            var handler = new EventHandler(this.m_Left_PressedChanged);
            if (_m_Left != null)
            {
                _m_Left.PressedChanged -= handler;
            }

            _m_Left = value;
            if (_m_Left != null)
            {
                _m_Left.PressedChanged += handler;
            }
        }
    }


    public virtual C1.Win.C1Ribbon.RibbonToggleButton m_Center
    {
        get
        {
            return _m_Center;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            var handler = new EventHandler(this.m_Center_PressedChanged);
            if (_m_Center != null)
            {
                _m_Center.PressedChanged -= handler;
            }

            _m_Center = value;
            if (_m_Center != null)
            {
                _m_Center.PressedChanged += handler;
            }
        }
    }


    public virtual C1.Win.C1Ribbon.RibbonToggleButton m_Right
    {
        get
        {
            return _m_Right;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            var handler = new EventHandler(this.m_Right_PressedChanged);
            if (_m_Right != null)
            {
                _m_Right.PressedChanged -= handler;
            }

            _m_Right = value;
            if (_m_Right != null)
            {
                _m_Right.PressedChanged += handler;
            }
        }
    }


    public virtual C1.Win.C1Ribbon.RibbonToggleButton m_Justify
    {
        get
        {
            return _m_Justify;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            var handler = new EventHandler(this.m_Justify_PressedChanged);
            if (_m_Justify != null)
            {
                _m_Justify.PressedChanged -= handler;
            }

            _m_Justify = value;
            if (_m_Justify != null)
            {
                _m_Justify.PressedChanged += handler;
            }
        }
    }


    public virtual C1.Win.C1Ribbon.RibbonToggleButton m_RTL
    {
        get
        {
            return _m_RTL;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            var handler = new EventHandler(this.m_RTL_PressedChanged);
            if (_m_RTL != null)
            {
                _m_RTL.PressedChanged -= handler;
            }

            _m_RTL = value;
            if (_m_RTL != null)
            {
                _m_RTL.PressedChanged += handler;
            }
        }
    }


    public virtual C1.Win.C1Ribbon.RibbonToggleButton m_Top
    {
        get
        {
            return _m_Top;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            var handler = new EventHandler(this.m_Top_PressedChanged);
            if (_m_Top != null)
            {
                _m_Top.PressedChanged -= handler;
            }

            _m_Top = value;
            if (_m_Top != null)
            {
                _m_Top.PressedChanged += handler;
            }
        }
    }


    public virtual C1.Win.C1Ribbon.RibbonToggleButton m_Middle
    {
        get
        {
            return _m_Middle;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            var handler = new EventHandler(this.m_Middle_PressedChanged);
            if (_m_Middle != null)
            {
                _m_Middle.PressedChanged -= handler;
            }

            _m_Middle = value;
            if (_m_Middle != null)
            {
                _m_Middle.PressedChanged += handler;
            }
        }
    }


    public virtual C1.Win.C1Ribbon.RibbonToggleButton m_Bottom
    {
        get
        {
            return _m_Bottom;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            var handler = new EventHandler(this.m_Bottom_PressedChanged);
            if (_m_Bottom != null)
            {
                _m_Bottom.PressedChanged -= handler;
            }

            _m_Bottom = value;
            if (_m_Bottom != null)
            {
                _m_Bottom.PressedChanged += handler;
            }
        }
    }


    public virtual C1.Win.C1Ribbon.RibbonToggleButton m_WordWrapping
    {
        get
        {
            return _m_WordWrapping;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            var handler = new EventHandler(this.m_WordWrapping_PressedChanged);
            if (_m_WordWrapping != null)
            {
                _m_WordWrapping.PressedChanged -= handler;
            }

            _m_WordWrapping = value;
            if (_m_WordWrapping != null)
            {
                _m_WordWrapping.PressedChanged += handler;
            }
        }
    }


    public virtual C1.Win.C1Ribbon.RibbonToggleButton m_Uppercase
    {
        get
        {
            return _m_Uppercase;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            var handler = new EventHandler(this.m_Uppercase_PressedChanged);
            if (_m_Uppercase != null)
            {
                _m_Uppercase.PressedChanged -= handler;
            }

            _m_Uppercase = value;
            if (_m_Uppercase != null)
            {
                _m_Uppercase.PressedChanged += handler;
            }
        }
    }


    public virtual UITrackTextBar m_LineHeightValue
    {
        get
        {
            return _m_LineHeightValue;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            // Two events are wired here: BeginChange records an undo entry when a drag or edit
            // starts, and ValueChanged then writes each new value without opening its own undo
            // step.
            var ValueChangedEventHandler = new UITrackTextBar.ValueChangedEventHandler(this.m_LineHeightValue_ValueChanged);
            var BeginChangeEventHandler = new UITrackTextBar.BeginChangeEventHandler(this.m_LineHeightValue_BeginChange);
            if (_m_LineHeightValue != null)
            {
                _m_LineHeightValue.ValueChanged -= ValueChangedEventHandler;
                _m_LineHeightValue.BeginChange -= BeginChangeEventHandler;
            }

            _m_LineHeightValue = value;
            if (_m_LineHeightValue != null)
            {
                _m_LineHeightValue.ValueChanged += ValueChangedEventHandler;
                _m_LineHeightValue.BeginChange += BeginChangeEventHandler;
            }
        }
    }

    /// <summary>
    /// Controls are refreshed from the current text object before the base class does its own
    /// update.
    /// </summary>
    protected override void UpdateUI()
    {
        UpdateTextUI();
        base.UpdateUI();
    }

    private void m_Size_TextChanged(object sender, EventArgs e)
    {
        // Skips the write while UpdateTextUI is putting the object's size into this box.
        if (!Updating)
        {
            var txt = GetTextObject();
            if (txt is object)
            {
                float fs = 0f;
                // Text that does not parse as a float, such as an empty box or a half-typed value,
                // is ignored and the font size stays as it was.
                if (float.TryParse(m_Size.Text, out fs))
                {
                    using (CreateUndo("Font Size"))
                    {
                        txt.FontSize = fs;
                    }
                }
            }
        }
    }

    /// <summary>
    /// Returns the first object from GetFirstObject when it is a TextObjectBase, and null in every
    /// other case, including when there is no first object; every handler checks for null before
    /// writing.
    /// </summary>
    private TextObjectBase GetTextObject()
    {
        var firstObject = GetFirstObject();
        if (firstObject is TextObjectBase)
        {
            return (TextObjectBase)firstObject;
        }
        else
        {
            return null;
        }
    }


    /// <summary>
    /// Copies the text object's properties into the controls; with no text object it only calls
    /// SetGroups(false) and leaves the control values as they were.
    /// </summary>
    private void UpdateTextUI()
    {
        // BeginUpdate comes first so that every control assignment below reaches a handler that
        // sees Updating and returns without writing back.
        BeginUpdate();
        var txt = GetTextObject();
        if (txt is object)
        {
            SetGroups(true);
            // The font box shows a display name built from both family and stretch, matching the
            // pair that m_Font_TextChanged writes back.
            m_Font.Text = GraphicsFontBase.GetDisplayName(txt.FontFamily, txt.FontStretch);
            m_Size.Text = Conversions.ToString(txt.FontSize);
            // A TextAlign value outside these four cases leaves the alignment buttons as they
            // were.
            switch (txt.TextAlign)
            {
                case GraphicsTextAlign.Left:
                    {
                        SetHAlignToggle(m_Left);
                        break;
                    }
                case GraphicsTextAlign.Center:
                    {
                        SetHAlignToggle(m_Center);
                        break;
                    }
                case GraphicsTextAlign.Right:
                    {
                        SetHAlignToggle(m_Right);
                        break;
                    }
                case GraphicsTextAlign.Justify:
                    {
                        SetHAlignToggle(m_Justify);
                        break;
                    }
            }

            // Only Normal and Italic are mapped to the button; any other FontStyle value leaves
            // its pressed state unchanged.
            switch (txt.FontStyle)
            {
                case GraphicsFontStyle.Normal:
                    {
                        m_Italic.Pressed = false;
                        break;
                    }
                case GraphicsFontStyle.Italic:
                    {
                        m_Italic.Pressed = true;
                        break;
                    }
            }

            // Fills the weight combo and passes the object's current weight along with it.
            UIHelper.FillFontWeights(m_FontWeight, txt.FontWeight);

            switch (txt.VerticalAlign)
            {
                case GraphicsVerticalAlign.Top:
                    {
                        SetVAlignToggle(m_Top);
                        break;
                    }
                case GraphicsVerticalAlign.Center:
                    {
                        SetVAlignToggle(m_Middle);
                        break;
                    }
                case GraphicsVerticalAlign.Bottom:
                    {
                        SetVAlignToggle(m_Bottom);
                        break;
                    }
            }

            if (txt.WordWrapping == GraphicsWordWrapping.Wrap)
            {
                m_WordWrapping.Pressed = true;
            }
            else
            {
                m_WordWrapping.Pressed = false;
            }

            if (txt.ReadingDirection == GraphicsReadingDirection.RightToLeft)
            {
                m_RTL.Pressed = true;
            }
            else
            {
                m_RTL.Pressed = false;
            }

            // OR-ing in the Uppercase flag changes nothing only when the flag is already set, so
            // this tests whether Uppercase is among the object's text effects.
            if ((int)txt.TextEffect == ((int)(txt.TextEffect | GraphicsTextEffect.Uppercase)))
            {
                m_Uppercase.Pressed = true;
            }
            else
            {
                m_Uppercase.Pressed = false;
            }

            // Both buttons are cleared first, and the loop then presses the one for each
            // decoration found; with no decorations both end up released.
            m_Strikethrough.Pressed = false;
            m_Underline.Pressed = false;
            var tds = txt.TextDecorations;
            int i;
            var last = tds.Count - 1;
            for (i = 0; i <= last; i++)
            {
                var td = (GraphicsTextDecoration)tds[i];
                switch (td.Location)
                {
                    case GraphicsTextDecorationLocation.StrikeThrough:
                        {
                            m_Strikethrough.Pressed = true;
                            break;
                        }
                    case GraphicsTextDecorationLocation.Underline:
                        {
                            m_Underline.Pressed = true;
                            break;
                        }
                }
            }

            // Auto-size exists only on TextObject; for other TextObjectBase kinds the auto-size
            // menu keeps its previous state.
            if (txt is TextObject)
            {
                var t = (TextObject)txt;
                foreach (C1.Win.C1Ribbon.RibbonToggleButton itm in m_AutoSize.Items)
                {
                    // Compares each item's Tag, which holds a GraphicsAutoSize, with the object's
                    // value as objects, so exactly the matching item is pressed and all others are
                    // released.
                    if (Operators.ConditionalCompareObjectEqual(itm.Tag, t.AutoSize, false))
                    {
                        itm.Pressed = true;
                    }
                    else
                    {
                        itm.Pressed = false;
                    }
                }
            }

            // A line spacing of 0 is shown as 1, i.e. 100 percent, on the slider.
            float ls = txt.LineSpacing;
            if (ls == 0f)
            {
                ls = 1f;
            }

            // Only spacings from 0 to 2 reach the slider, scaled to percent: 1.25 becomes 125. A
            // value outside that range leaves the slider at its previous position.
            if (ls >= 0f & ls <= 2f)
            {
                m_LineHeightValue.Value = (int)Math.Round(ls * 100f);
            }
        }
        else
        {
            SetGroups(false);
        }

        EndUpdate();
    }

    /// <summary>
    /// Font family and stretch are both taken from the font chosen in the combo and set inside one
    /// undo step.
    /// </summary>
    private void m_Font_TextChanged(object sender, EventArgs e)
    {
        if (!Updating)
        {
            var txt = GetTextObject();
            if (txt is object)
            {
                using (CreateUndo("Font"))
                {
                    var nf = m_Font.GetSelectedFont();
                    txt.FontFamily = nf.FamilyName;
                    txt.FontStretch = nf.Stretch;
                }
            }
        }
    }

    /// <summary>
    /// The controls are all passed in from outside; the groups array is stored for SetGroups, and
    /// the rest are wired to the handlers in this class.
    /// </summary>
    public UITextManager(GraphicsDevice dev, UIFontComboBox f, System.Windows.Forms.ComboBox s, C1.Win.C1Ribbon.RibbonToggleButton cmdI, C1.Win.C1Ribbon.RibbonToggleButton cmdU, C1.Win.C1Ribbon.RibbonToggleButton cmdST, C1.Win.C1Ribbon.RibbonToggleButton cmdLeft, C1.Win.C1Ribbon.RibbonToggleButton cmdCenter, C1.Win.C1Ribbon.RibbonToggleButton cmdRight, C1.Win.C1Ribbon.RibbonToggleButton cmdJustify, C1.Win.C1Ribbon.RibbonToggleButton cmdTop, C1.Win.C1Ribbon.RibbonToggleButton cmdMiddle, C1.Win.C1Ribbon.RibbonToggleButton cmdBottom, C1.Win.C1Ribbon.RibbonToggleButton cmdWordWrap, C1.Win.C1Ribbon.RibbonToggleButton cmdUppercase, C1.Win.C1Ribbon.RibbonGroup[] groups, C1.Win.C1Ribbon.RibbonMenu mnuTextAutoSize, C1.Win.C1Ribbon.RibbonToggleButton rtl, C1.Win.C1Ribbon.RibbonComboBox cboFontWeight, C1.Win.C1Ribbon.RibbonMenu mnuTextLineHeight)
    {
        m_Groups = groups;

        // The font list needs the graphics device and is built before m_Font.Init, which receives
        // it.
        m_FontList = new GraphicsFontDisplayList(dev, new GraphicsSize(250, 600));
        // Assigning through the property also attaches m_Font_TextChanged.
        m_Font = f;
        m_Font.Init(m_FontList);
        m_Size = s;
        m_FontWeight = cboFontWeight;
        m_Italic = cmdI;
        m_Underline = cmdU;
        m_Strikethrough = cmdST;
        m_Left = cmdLeft;
        m_Center = cmdCenter;
        m_Right = cmdRight;
        m_Justify = cmdJustify;
        m_RTL = rtl;
        m_Top = cmdTop;
        m_Middle = cmdMiddle;
        m_Bottom = cmdBottom;
        // The arrays capture the button references assigned just above, so the alignment buttons
        // must be set before this line.
        m_HAlign = new C1.Win.C1Ribbon.RibbonToggleButton[] { m_Left, m_Center, m_Right, m_Justify };
        m_VAlign = new C1.Win.C1Ribbon.RibbonToggleButton[] { m_Top, m_Middle, m_Bottom };
        m_WordWrapping = cmdWordWrap;
        m_Uppercase = cmdUppercase;

        // Size list entries: 8 to 11 in steps of 1, 12 to 28 in steps of 2, then 36 to 228 in
        // steps of 12, which is 4 + 9 + 17 = 30 entries in all.
        s.Items.Clear();
        {
            var i = 8;
            do
            {
                s.Items.Add(i.ToString());
                i += 1;
            }
            while (i <= 11);
        }

        {
            var i = 12;
            do
            {
                s.Items.Add(i.ToString());
                i += 2;
            }
            while (i <= 28);
        }

        {
            // Starting at 36 and adding 12 reaches 228 exactly after 16 steps, so 228 is the last
            // entry.
            var i = 36;
            do
            {
                s.Items.Add(i.ToString());
                i += 12;
            }
            while (i <= 228);
        }

        // The slider range 1 to 200 percent maps to line spacing 0.01 to 2, matching the 0 to 2
        // range that UpdateTextUI shows.
        m_LineHeightHost = new UITrackBarControlHost();
        m_LineHeightValue = (UITrackTextBar)m_LineHeightHost.Control;
        // The label is the localized LineSpacing text followed by " % ".
        m_LineHeightValue.Label = Lang.GetText("LineSpacing", "") + " % ";
        m_LineHeightValue.Minimum = 1;
        m_LineHeightValue.Maximum = 200;
        mnuTextLineHeight.Items.Add(m_LineHeightHost);

        m_AutoSize = mnuTextAutoSize;
        m_AutoSize.Items.Clear();
        // One toggle button per GraphicsAutoSize value, with the enum name as the lookup key for
        // its localized caption and the value kept in Tag for UpdateTextUI and
        // AutoSize_PressedChanged.
        foreach (var v in Enum.GetValues(typeof(GraphicsAutoSize)))
        {
            var a = (GraphicsAutoSize)v;
            var cmd = new C1.Win.C1Ribbon.RibbonToggleButton();
            cmd.Text = Lang.GetText(a.ToString(), "");
            cmd.Tag = a;
            // A shared toggle group name is set on every item so the buttons act as one group.
            cmd.ToggleGroupName = "AutoSize";
            m_AutoSize.Items.Add(cmd);
            cmd.PressedChanged += this.AutoSize_PressedChanged;
        }

        // Runs once at the end so the controls match the current selection from the start.
        UpdateTextUI();
    }

    private void AutoSize_PressedChanged(object sender, EventArgs e)
    {
        if (!Updating)
        {
            var txt = GetTextObject();
            if (txt is object)
            {
                using (CreateUndo("Text AutoSize"))
                {
                    var cmd = (C1.Win.C1Ribbon.RibbonToggleButton)sender;
                    // Only the button being pressed writes a value; the release event of the
                    // previously pressed button in the group does nothing. The Tag is turned back
                    // into the enum through its integer value.
                    if (cmd.Pressed && txt is TextObject)
                    {
                        ((TextObject)txt).AutoSize = (GraphicsAutoSize)Conversions.ToInteger(cmd.Tag);
                    }
                }
            }
        }
    }

    /// <summary>
    /// Pressed maps to Italic and released maps to Normal, so any other style the object had is
    /// replaced on either change.
    /// </summary>
    private void m_Italic_PressedChanged(object sender, EventArgs e)
    {
        if (!Updating)
        {
            var txt = GetTextObject();
            if (txt is object)
            {
                using (CreateUndo("Italic"))
                {
                    if (m_Italic.Pressed)
                    {
                        txt.FontStyle = GraphicsFontStyle.Italic;
                    }
                    else
                    {
                        txt.FontStyle = GraphicsFontStyle.Normal;
                    }
                }
            }
        }
    }

    /// <summary>
    /// The four horizontal alignment handlers differ only in the value passed to SetHAlign, with
    /// the sender as the button to keep pressed.
    /// </summary>
    private void m_Justify_PressedChanged(object sender, EventArgs e)
    {
        if (!Updating)
        {
            SetHAlign(GraphicsTextAlign.Justify, (C1.Win.C1Ribbon.RibbonToggleButton)sender);
        }
    }

    private void m_Right_PressedChanged(object sender, EventArgs e)
    {
        if (!Updating)
        {
            SetHAlign(GraphicsTextAlign.Right, (C1.Win.C1Ribbon.RibbonToggleButton)sender);
        }
    }

    private void m_Center_PressedChanged(object sender, EventArgs e)
    {
        if (!Updating)
        {
            SetHAlign(GraphicsTextAlign.Center, (C1.Win.C1Ribbon.RibbonToggleButton)sender);
        }
    }

    private void m_Left_PressedChanged(object sender, EventArgs e)
    {
        if (!Updating)
        {
            SetHAlign(GraphicsTextAlign.Left, (C1.Win.C1Ribbon.RibbonToggleButton)sender);
        }
    }

    /// <summary>
    /// Handles both underline and strikethrough; loc stays StrikeThrough unless the sender is the
    /// underline button.
    /// </summary>
    private void m_Underline_PressedChanged(object sender, EventArgs e)
    {
        if (!Updating)
        {
            var txt = GetTextObject();
            if (txt is object)
            {
                // Unlike most handlers this records the undo entry with AddUndo, passing the text
                // object, instead of wrapping the change in CreateUndo.
                AddUndo("Text Effects", txt);
                GraphicsTextDecorationLocation loc = GraphicsTextDecorationLocation.StrikeThrough;
                if (sender == m_Underline)
                {
                    loc = GraphicsTextDecorationLocation.Underline;
                }

                var cmd = (C1.Win.C1Ribbon.RibbonToggleButton)sender;
                GraphicsPropertiesList tds = txt.TextDecorations;
                int i;
                var last = tds.Count - 1;
                // Looks for an existing decoration at the same location; if one is found it is
                // removed when the button is released, and the method returns either way, so a
                // second decoration at that location is never added.
                for (i = 0; i <= last; i++)
                {
                    var td = (GraphicsTextDecoration)tds[i];
                    if (td.Location == loc)
                    {
                        if (!cmd.Pressed)
                        {
                            // Returning right after Remove means the loop never reads the shifted
                            // list.
                            tds.Remove(td);
                        }

                        return;
                    }
                }

                // Reached only when no decoration at this location exists; a pressed button then
                // adds one, and a released button leaves the list as it is.
                if (cmd.Pressed)
                {
                    tds.Add(new GraphicsTextDecoration() { Location = loc });
                }
            }
        }
    }

    private void m_Top_PressedChanged(object sender, EventArgs e)
    {
        if (!Updating)
        {
            SetVAlign(GraphicsVerticalAlign.Top, (C1.Win.C1Ribbon.RibbonToggleButton)sender);
        }
    }

    private void m_Bottom_PressedChanged(object sender, EventArgs e)
    {
        if (!Updating)
        {
            SetVAlign(GraphicsVerticalAlign.Bottom, (C1.Win.C1Ribbon.RibbonToggleButton)sender);
        }
    }

    /// <summary>
    /// The Middle button sets the Center vertical alignment value.
    /// </summary>
    private void m_Middle_PressedChanged(object sender, EventArgs e)
    {
        if (!Updating)
        {
            SetVAlign(GraphicsVerticalAlign.Center, (C1.Win.C1Ribbon.RibbonToggleButton)sender);
        }
    }

    private void m_RTL_PressedChanged(object sender, EventArgs e)
    {
        if (!Updating)
        {
            // The undo step is opened before looking up the text object, so it is created even
            // when no text object is selected.
            using (CreateUndo("Text RTL"))
            {
                if (m_RTL.Pressed)
                {
                    var txt = GetTextObject();
                    if (txt is object)
                    {
                        txt.ReadingDirection = GraphicsReadingDirection.RightToLeft;
                    }
                }
                else
                {
                    var txt = GetTextObject();
                    if (txt is object)
                    {
                        txt.ReadingDirection = GraphicsReadingDirection.LeftToRight;
                    }
                }
            }
        }
    }

    private void m_WordWrapping_PressedChanged(object sender, EventArgs e)
    {
        if (!Updating)
        {
            using (CreateUndo("Text WordWrap"))
            {
                if (m_WordWrapping.Pressed)
                {
                    var txt = GetTextObject();
                    if (txt is object)
                    {
                        txt.WordWrapping = GraphicsWordWrapping.Wrap;
                    }
                }
                else
                {
                    var txt = GetTextObject();
                    if (txt is object)
                    {
                        txt.WordWrapping = GraphicsWordWrapping.NoWrap;
                    }
                }
            }
        }
    }

    private void m_Uppercase_PressedChanged(object sender, EventArgs e)
    {
        if (!Updating)
        {
            using (CreateUndo("Text Uppercase"))
            {
                if (m_Uppercase.Pressed)
                {
                    var txt = GetTextObject();
                    if (txt is object)
                    {
                        // Set and clear touch only the Uppercase bit, leaving any other text
                        // effect flags as they were.
                        txt.TextEffect |= GraphicsTextEffect.Uppercase;
                    }
                }
                else
                {
                    var txt = GetTextObject();
                    if (txt is object)
                    {
                        txt.TextEffect &= ~GraphicsTextEffect.Uppercase;
                    }
                }
            }
        }
    }

    /// <summary>
    /// Acts only on a press; the release events that SetHAlignToggle causes on the other buttons
    /// come back here with b not pressed and change nothing.
    /// </summary>
    private void SetHAlign(GraphicsTextAlign a, C1.Win.C1Ribbon.RibbonToggleButton b)
    {
        if (b.Pressed)
        {
            var txt = GetTextObject();
            if (txt is object)
            {
                using (CreateUndo("Text HAlign"))
                {
                    txt.TextAlign = a;
                }

                // Releases the other horizontal buttons after the alignment is written, leaving b
                // as the only one pressed.
                SetHAlignToggle(b);
            }
        }
    }

    /// <summary>
    /// Works like SetHAlign for vertical alignment, using the m_VAlign buttons.
    /// </summary>
    private void SetVAlign(GraphicsVerticalAlign a, C1.Win.C1Ribbon.RibbonToggleButton b)
    {
        if (b.Pressed)
        {
            var txt = GetTextObject();
            if (txt is object)
            {
                using (CreateUndo("Text VAlign"))
                {
                    txt.VerticalAlign = a;
                }

                SetVAlignToggle(b);
            }
        }
    }

    /// <summary>
    /// Presses only the given button and releases the rest, writing Pressed only when it differs,
    /// so a button already in the right state raises no PressedChanged event.
    /// </summary>
    private void SetVAlignToggle(C1.Win.C1Ribbon.RibbonToggleButton enabled)
    {
        foreach (var itm in m_VAlign)
        {
            if (itm == enabled)
            {
                if (!itm.Pressed)
                {
                    itm.Pressed = true;
                }
            }
            else if (itm.Pressed)
            {
                itm.Pressed = false;
            }
        }
    }

    /// <summary>
    /// Same one-pressed rule for the m_HAlign buttons; a value not in the array releases every
    /// button.
    /// </summary>
    private void SetHAlignToggle(C1.Win.C1Ribbon.RibbonToggleButton enabled)
    {
        foreach (var itm in m_HAlign)
        {
            if (itm == enabled)
            {
                if (!itm.Pressed)
                {
                    itm.Pressed = true;
                }
            }
            else if (itm.Pressed)
            {
                itm.Pressed = false;
            }
        }
    }

    protected override void DisposeInternal()
    {
        // Setting the field to null after Dispose keeps a second call from disposing the font list
        // again.
        if (m_FontList is object)
        {
            m_FontList.Dispose();
            m_FontList = null;
        }

        base.DisposeInternal();
    }

    private void m_FontWeight_ChangeCommitted(object sender, EventArgs e)
    {
        if (!Updating)
        {
            var txt = GetTextObject();
            if (txt is object)
            {
                using (CreateUndo("FontWeight"))
                {
                    // The combo's selection is turned back into a weight; the current weight is
                    // passed as the second argument.
                    txt.FontWeight = (GraphicsFontWeight)UIHelper.GetEnumFromCombo(m_FontWeight, txt.FontWeight);
                }
            }
        }
    }

    private void m_LineHeightValue_ValueChanged(object sender, EventArgs e)
    {
        if (!Updating)
        {
            var txt = GetTextObject();
            if (txt is object)
            {
                // The slider value is a percent: 150 becomes a line spacing of 1.5.
                float f = m_LineHeightValue.Value;
                f /= 100f;
                txt.LineSpacing = f;
            }
        }
    }

    private void m_LineHeightValue_BeginChange(object sender, EventArgs e)
    {
        // Runs once when a slider change begins, so the undo entry comes before the series of
        // ValueChanged writes that a single drag produces.
        AddUndo("Line Spacing");
    }
}
}
