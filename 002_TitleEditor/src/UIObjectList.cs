/*
 * Shows a hand-drawn two-level list: each layer of the assigned composition is a row, followed by
 * its child objects indented one step, both in reverse of their stored order. UpdateItems rebuilds
 * the rows and their hit rectangles. OnPaint draws from that cached layout, and the mouse and drag
 * handlers hit-test the same rectangles. Eye and lock clicks change the element directly, while
 * row clicks, drops, renames and right-clicks are only reported through events. Selected flags are
 * set only by SelectLayers, SelectObject, UnselectAll and Clear, and a bare UpdateItems call
 * leaves every row unselected.
 */
using GraphicsEngine;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Threading;
using System.Windows.Forms;

namespace TitleEditor
{
    public class UIObjectList : UIDBControl
    {
        /// <summary>
        /// Source of the rows. While it is null, OnPaint draws only the black background and
        /// HitTest finds nothing.
        /// </summary>
        private GraphicsComposition m_Composition;
        /// <summary>
        /// Rows in display order, top to bottom. UpdateItems replaces them wholesale, so an
        /// ObjectItem kept elsewhere (clicked row, text box Tag) is a detached old row after a
        /// rebuild, though its Element is the same instance.
        /// </summary>
        private List<ObjectItem> m_Items;
        /// <summary>
        /// Backing delegates for the public events below; each stays null while no handler is
        /// attached.
        /// </summary>
        private VisibilityChangedEventHandler VisibilityChangedEvent;
        private ObjectClickEventHandler ObjectClickEvent;
        private ObjectClickUpEventHandler ObjectClickUpEvent;
        private ObjectDraggedEventHandler ObjectDraggedEvent;
        private ObjectNameChangedEventHandler ObjectNameChangedEvent;
        private MenuClickEventHandler MenuClickEvent;

        /// <summary>
        /// One display row: a layer (Level 0, Owner null) or one of its child objects (Level 1,
        /// Owner is the layer's row). UpdateItems fills the rectangles in client coordinates, and
        /// both painting and hit testing reuse them.
        /// </summary>
        private class ObjectItem
        {
            public int Level;
            public GraphicsObject Element;
            public ObjectItem Owner;
            public Rectangle Rectangle;
            public Rectangle EyeRectangle;
            public Rectangle LockRectangle;
            public Rectangle LabelRectangle;
            /// <summary>
            /// Highlight state for this row only. A new row starts unselected, so a rebuild loses
            /// it unless the caller restores it as Clear does.
            /// </summary>
            public bool Selected;
            public ObjectItem()
            {
            }
        }

        public delegate void VisibilityChangedEventHandler(object sender, UIObjectEventArgs e);
        /// <summary>
        /// Each accessor builds a new combined or reduced delegate and publishes it with
        /// CompareExchange, retrying when another thread replaced the field in between, so
        /// concurrent subscriptions cannot overwrite each other. Every other event below uses the
        /// same loop.
        /// </summary>
        public event VisibilityChangedEventHandler VisibilityChanged
        {
            add
            {
                VisibilityChangedEventHandler current = VisibilityChangedEvent;
                VisibilityChangedEventHandler expected;
                do
                {
                    expected = current;
                    VisibilityChangedEventHandler updated = (VisibilityChangedEventHandler)Delegate.Combine(expected, value);
                    current = Interlocked.CompareExchange(ref VisibilityChangedEvent, updated, expected);
                }
                while ((object)current != expected);
            }
            remove
            {
                VisibilityChangedEventHandler current = VisibilityChangedEvent;
                VisibilityChangedEventHandler expected;
                do
                {
                    expected = current;
                    VisibilityChangedEventHandler updated = (VisibilityChangedEventHandler)Delegate.Remove(expected, value);
                    current = Interlocked.CompareExchange(ref VisibilityChangedEvent, updated, expected);
                }
                while ((object)current != expected);
            }
        }
        public delegate void ObjectClickEventHandler(object sender, UIObjectEventArgs e);
        public event ObjectClickEventHandler ObjectClick
        {
            add
            {
                ObjectClickEventHandler current = ObjectClickEvent;
                ObjectClickEventHandler expected;
                do
                {
                    expected = current;
                    ObjectClickEventHandler updated = (ObjectClickEventHandler)Delegate.Combine(expected, value);
                    current = Interlocked.CompareExchange(ref ObjectClickEvent, updated, expected);
                }
                while ((object)current != expected);
            }
            remove
            {
                ObjectClickEventHandler current = ObjectClickEvent;
                ObjectClickEventHandler expected;
                do
                {
                    expected = current;
                    ObjectClickEventHandler updated = (ObjectClickEventHandler)Delegate.Remove(expected, value);
                    current = Interlocked.CompareExchange(ref ObjectClickEvent, updated, expected);
                }
                while ((object)current != expected);
            }
        }

        public delegate void ObjectClickUpEventHandler(object sender, UIObjectEventArgs e);
        public event ObjectClickUpEventHandler ObjectClickUp
        {
            add
            {
                ObjectClickUpEventHandler current = ObjectClickUpEvent;
                ObjectClickUpEventHandler expected;
                do
                {
                    expected = current;
                    ObjectClickUpEventHandler updated = (ObjectClickUpEventHandler)Delegate.Combine(expected, value);
                    current = Interlocked.CompareExchange(ref ObjectClickUpEvent, updated, expected);
                }
                while ((object)current != expected);
            }
            remove
            {
                ObjectClickUpEventHandler current = ObjectClickUpEvent;
                ObjectClickUpEventHandler expected;
                do
                {
                    expected = current;
                    ObjectClickUpEventHandler updated = (ObjectClickUpEventHandler)Delegate.Remove(expected, value);
                    current = Interlocked.CompareExchange(ref ObjectClickUpEvent, updated, expected);
                }
                while ((object)current != expected);
            }
        }

        public delegate void ObjectDraggedEventHandler(object sender, UIObjectEventArgs e);
        public event ObjectDraggedEventHandler ObjectDragged
        {
            add
            {
                ObjectDraggedEventHandler current = ObjectDraggedEvent;
                ObjectDraggedEventHandler expected;
                do
                {
                    expected = current;
                    ObjectDraggedEventHandler updated = (ObjectDraggedEventHandler)Delegate.Combine(expected, value);
                    current = Interlocked.CompareExchange(ref ObjectDraggedEvent, updated, expected);
                }
                while ((object)current != expected);
            }
            remove
            {
                ObjectDraggedEventHandler current = ObjectDraggedEvent;
                ObjectDraggedEventHandler expected;
                do
                {
                    expected = current;
                    ObjectDraggedEventHandler updated = (ObjectDraggedEventHandler)Delegate.Remove(expected, value);
                    current = Interlocked.CompareExchange(ref ObjectDraggedEvent, updated, expected);
                }
                while ((object)current != expected);
            }
        }

        public delegate void ObjectNameChangedEventHandler(object sender, UIObjectEventArgs e);
        public event ObjectNameChangedEventHandler ObjectNameChanged
        {
            add
            {
                ObjectNameChangedEventHandler current = ObjectNameChangedEvent;
                ObjectNameChangedEventHandler expected;
                do
                {
                    expected = current;
                    ObjectNameChangedEventHandler updated = (ObjectNameChangedEventHandler)Delegate.Combine(expected, value);
                    current = Interlocked.CompareExchange(ref ObjectNameChangedEvent, updated, expected);
                }
                while ((object)current != expected);
            }
            remove
            {
                ObjectNameChangedEventHandler current = ObjectNameChangedEvent;
                ObjectNameChangedEventHandler expected;
                do
                {
                    expected = current;
                    ObjectNameChangedEventHandler updated = (ObjectNameChangedEventHandler)Delegate.Remove(expected, value);
                    current = Interlocked.CompareExchange(ref ObjectNameChangedEvent, updated, expected);
                }
                while ((object)current != expected);
            }
        }

        /// <summary>
        /// Carries the raw mouse arguments instead of an object, because it is raised for any
        /// right-button release, including one over empty space below the rows.
        /// </summary>
        public delegate void MenuClickEventHandler(object sender, MouseEventArgs e);
        public event MenuClickEventHandler MenuClick
        {
            add
            {
                MenuClickEventHandler current = MenuClickEvent;
                MenuClickEventHandler expected;
                do
                {
                    expected = current;
                    MenuClickEventHandler updated = (MenuClickEventHandler)Delegate.Combine(expected, value);
                    current = Interlocked.CompareExchange(ref MenuClickEvent, updated, expected);
                }
                while ((object)current != expected);
            }
            remove
            {
                MenuClickEventHandler current = MenuClickEvent;
                MenuClickEventHandler expected;
                do
                {
                    expected = current;
                    MenuClickEventHandler updated = (MenuClickEventHandler)Delegate.Remove(expected, value);
                    current = Interlocked.CompareExchange(ref MenuClickEvent, updated, expected);
                }
                while ((object)current != expected);
            }
        }
        private TextBox _m_Text;
        /// <summary>
        /// Assigning a box moves the LostFocus and KeyDown handlers from the previous box to the
        /// new one, so only the stored box can end an edit. OnMouseDoubleClick creates the box on
        /// first use through this setter.
        /// </summary>
        public virtual TextBox m_Text
        {
            get
            {
                return _m_Text;
            }

            // Synchronized locks the instance for the whole unhook-then-hook sequence, so two
            // concurrent assignments cannot interleave their handler changes.
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler lostFocusHandler = m_Text_LostFocus;
                KeyEventHandler keyDownHandler = m_Text_KeyDown;
                TextBox textBox = _m_Text;
                if (textBox != null)
                {
                    textBox.LostFocus -= lostFocusHandler;
                    textBox.KeyDown -= keyDownHandler;
                }

                _m_Text = value;
                textBox = _m_Text;
                if (textBox != null)
                {
                    textBox.LostFocus += lostFocusHandler;
                    textBox.KeyDown += keyDownHandler;
                }
            }
        }

        /// <summary>
        /// AllowDrop lets the control receive the drag it starts itself in OnMouseMove. Selectable
        /// lets the Focus call in OnMouseDown take focus.
        /// </summary>
        public UIObjectList()
        {
            m_Items = new List<ObjectItem>();
            m_DraggedItems = new List<ObjectItem>();
            AllowDrop = true;
            SetStyle(ControlStyles.Selectable, true);
        }

        /// <summary>
        /// Reports the proposed name only. This control never assigns Element.Name, so the label
        /// keeps the old text unless a handler changes the name and the list repaints.
        /// </summary>
        protected void OnObjectNameChanged(GraphicsObject o, string newName)
        {
            UIObjectEventArgs uIObjectEventArgs = new UIObjectEventArgs(o);
            uIObjectEventArgs.NewName = newName;
            // The delegate is copied into a local before the null test so that a concurrent
            // unsubscribe cannot null it between the test and the call. The other raise methods do
            // the same.
            ObjectNameChangedEventHandler objectNameChangedEvent = this.ObjectNameChangedEvent;
            if (objectNameChangedEvent != null)
            {
                objectNameChangedEvent(this, uIObjectEventArgs);
            }
        }

        protected void OnVisibilityChanged(GraphicsObject o)
        {
            VisibilityChangedEventHandler visibilityChangedEvent = this.VisibilityChangedEvent;
            if (visibilityChangedEvent != null)
            {
                visibilityChangedEvent(this, new UIObjectEventArgs(o));
            }
        }

        protected void OnObjectClick(GraphicsObject[] o)
        {
            UIObjectEventArgs uIObjectEventArgs = new UIObjectEventArgs(o);
            ObjectClickEventHandler objectClickEvent = this.ObjectClickEvent;
            if (objectClickEvent != null)
            {
                objectClickEvent(this, uIObjectEventArgs);
            }
        }

        protected void OnObjectClickUp(GraphicsObject o)
        {
            UIObjectEventArgs uIObjectEventArgs = new UIObjectEventArgs(o);
            ObjectClickUpEventHandler objectClickUpEvent = this.ObjectClickUpEvent;
            if (objectClickUpEvent != null)
            {
                objectClickUpEvent(this, uIObjectEventArgs);
            }
        }

        /// <summary>
        /// Rebuilds the rows while keeping the highlight. Any open edit is hidden without reporting
        /// its text, and any pending drag list is dropped. Each new row whose Element is the same
        /// instance as a previously selected layer or object is marked again. Elements that are no
        /// longer in the composition simply find no row.
        /// </summary>
        public void Clear()
        {
            if (m_Text != null)
            {
                m_Text.Visible = false;
            }
            m_DraggedItems.Clear();
            // Must be read before UpdateItems. Afterwards every row is new and unselected, so
            // these getters would return empty arrays.
            GraphicsObject[] selectedObjects = this.SelectedObjects;
            GraphicsObject[] selectedLayers = this.SelectedLayers;
            UpdateItems();
            foreach (ObjectItem current in m_Items)
            {
                foreach (GraphicsObject selectedObject in selectedObjects)
                {
                    if (selectedObject == current.Element)
                    {
                        current.Selected = true;
                        break;
                    }
                }
                foreach (GraphicsObject selectedLayer in selectedLayers)
                {
                    if (selectedLayer == current.Element)
                    {
                        current.Selected = true;
                        break;
                    }
                }
            }
        }

        public void UnselectAll()
        {
            foreach (ObjectItem current in m_Items)
            {
                current.Selected = false;
            }
            Invalidate();
        }

        /// <summary>
        /// Replaces the layer selection with exactly the given layers, clearing every unlisted
        /// layer row, while object rows keep their state. Passed elements without a row are
        /// ignored.
        /// </summary>
        public void SelectLayers(GraphicsObject[] o)
        {
            foreach (ObjectItem current in m_Items)
            {
                if (current.Level == 0)
                {
                    current.Selected = false;
                    foreach (GraphicsObject gobj in o)
                    {
                        if (gobj == current.Element)
                        {
                            current.Selected = true;
                        }
                    }
                }
            }
            Invalidate();
        }

        /// <summary>
        /// Adds to the selection rather than replacing it: each row of either level holding this
        /// element is set, and no row is cleared.
        /// </summary>
        public void SelectObject(GraphicsObject o)
        {
            foreach (ObjectItem current in m_Items)
            {
                if (current.Element == o)
                {
                    current.Selected = true;
                }
            }
            Invalidate();
        }

        /// <summary>
        /// Returns the topmost selected layer, or null when none is selected. The cast holds
        /// because BuildObjects creates level-0 rows only from LayerObject instances.
        /// </summary>
        public LayerObject GetFirstSelectedLayer()
        {
            foreach (ObjectItem current in m_Items)
            {
                if (current.Level == 0 && current.Selected)
                {
                    return (LayerObject)current.Element;
                }
            }
            return null;
        }

        private bool ContainsObject(GraphicsObject o)
        {
            foreach (ObjectItem current in m_Items)
            {
                if (current.Element == o)
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Lays rows out as a fixed 30-pixel stack as wide as the control. For a child row at index
        /// 2 the Rectangle is (0, 60, Width, 30), the eye sits at x = 1*10 + 7 = 17 and y = 67, the
        /// lock at 17 + 16 + 4 = 37, and the label starts at 37 + 16 + 5 = 58 and takes the
        /// remaining width. Layer rows put their icons 10 pixels further left.
        /// </summary>
        public void UpdateItems()
        {
            // A fresh set of rows is built and laid out. All previous rows, and their Selected
            // flags, are discarded.
            ObjectItem[] items = BuildObjects();
            m_Items.Clear();
            int y = 0;
            for (int i = 0; i < items.Length; i++)
            {
                ObjectItem objectItem = items[i];
                Rectangle rectangle = new Rectangle
                {
                    X = 0,
                    Y = y,
                    Height = 30,
                    Width = Width,
                };
                objectItem.Rectangle = rectangle;
                Rectangle rectangle2 = new Rectangle
                {
                    X = rectangle.X + objectItem.Level * 10 + 7,
                    Y = rectangle.Y + 7,
                    Width = 16,
                    Height = 16
                };
                objectItem.EyeRectangle = rectangle2;
                Rectangle rectangle3 = new Rectangle
                {
                    X = rectangle2.Right + 4,
                    Y = rectangle2.Y,
                    Width = 16,
                    Height = 16
                };
                objectItem.LockRectangle = rectangle3;
                objectItem.LabelRectangle = new Rectangle
                {
                    X = rectangle3.Right + 5,
                    Y = y,
                    Width = rectangle.Width - rectangle3.Right - 5,
                    Height = rectangle.Height
                };
                y += 30;
            }
            m_Items.AddRange(items);
            // The control resizes to exactly fit the rows, so three rows give 90 pixels. With no
            // rows the current height is kept rather than set to zero.
            if (y > 0 && Height != y)
            {
                Height = y;
            }
            Invalidate();
        }

        /// <summary>
        /// Walks the composition from its last object to its first, so the last stored object
        /// appears at the top. Only LayerObject entries produce rows, and top-level objects of any
        /// other type are not listed. Each layer row is followed by its own objects, also last
        /// first, as level-1 rows pointing back to it. For layers [L1, L2] where L2 holds [a, b],
        /// the order is L2, b, a, L1.
        /// </summary>
        private ObjectItem[] BuildObjects()
        {
            List<ObjectItem> list = new List<ObjectItem>();
            if (m_Composition != null)
            {
                GraphicsObject[] objects = m_Composition.Objects;
                if (objects != null)
                {
                    for (int i = objects.Length - 1; i >= 0; i--)
                    {
                        GraphicsObject graphicsObject = objects[i];
                        if (graphicsObject is LayerObject)
                        {
                            LayerObject la = (LayerObject)graphicsObject;
                            ObjectItem objectItem = new ObjectItem
                            {
                                Level = 0,
                                Element = la
                            };
                            list.Add(objectItem);
                            GraphicsObject[] objects2 = la.Composition.Objects;
                            if (objects2 != null)
                            {
                                for (int j = objects2.Length - 1; j >= 0; j--)
                                {
                                    list.Add(new ObjectItem
                                    {
                                        Level = 1,
                                        Element = objects2[j],
                                        Owner = objectItem
                                    });
                                }
                            }
                        }
                    }
                }
            }
            return list.ToArray();
        }

        /// <summary>
        /// Only a different instance rebuilds the list, through Clear. Reassigning the same
        /// composition does nothing, so changes inside it need an explicit UpdateItems or Clear.
        /// </summary>
        public GraphicsComposition Composition
        {
            get
            {
                return m_Composition;
            }
            set
            {
                if ((object)value != (object)m_Composition)
                {
                    m_Composition = value;
                    Clear();
                }
            }
        }

        /// <summary>
        /// Collects the selected rows of one level in display order, so the first element returned
        /// is the topmost.
        /// </summary>
        private GraphicsObject[] GetSelectedObjects(int level)
        {
            List<GraphicsObject> list = new List<GraphicsObject>();
            foreach (ObjectItem current in m_Items)
            {
                if (current.Selected && current.Level == level)
                {
                    list.Add(current.Element);
                }
            }
            return list.ToArray();
        }

        /// <summary>
        /// Computed from the current rows on each read and hidden from the designer's property
        /// grid; Clear relies on it to save the selection.
        /// </summary>
        [Browsable(false)]
        public GraphicsObject[] SelectedLayers
        {
            get
            {
                return GetSelectedObjects(0);
            }
        }

        [Browsable(false)]
        public GraphicsObject[] SelectedObjects
        {
            get
            {
                return GetSelectedObjects(1);
            }
        }

        /// <summary>
        /// Draws every row from the layout cached by UpdateItems. A selected layer row gets a dark
        /// green background and a selected object row a dark blue one. Then the eye, lock and name
        /// are drawn. The clip rectangle is not consulted, so every row is drawn on each paint.
        /// </summary>
        protected override void OnPaint(PaintEventArgs e)
        {
            Rectangle clientRectangle = ClientRectangle;
            e.Graphics.FillRectangle(Brushes.Black, clientRectangle);
            if (m_Composition != null)
            {
                foreach (ObjectItem current in m_Items)
                {
                    Rectangle rect = current.Rectangle;
                    if (current.Level == 0 && current.Selected)
                    {
                        e.Graphics.FillRectangle(Brushes.DarkGreen, rect);
                    }
                    else if (current.Level == 1 && current.Selected)
                    {
                        e.Graphics.FillRectangle(Brushes.DarkBlue, rect);
                    }
                    Rectangle eyeRectangle = current.EyeRectangle;
                    // The open eye is drawn only when the element's "Visible" property has a
                    // static value that compares equal to true; any other value shows the closed
                    // eye.
                    if (Operators.ConditionalCompareObjectEqual(current.Element.GetProperty("Visible").StaticValue, true, false))
                    {
                        e.Graphics.DrawImage(My.Resources.Resources.eye16, eyeRectangle);
                    }
                    else
                    {
                        e.Graphics.DrawImage(My.Resources.Resources.eye16off, eyeRectangle);
                    }
                    Rectangle lockRectangle = current.LockRectangle;
                    if (current.Element.Locked)
                    {
                        e.Graphics.DrawImage(My.Resources.Resources.securitylock, lockRectangle);
                    }
                    else
                    {
                        e.Graphics.DrawImage(My.Resources.Resources.securityunlock, lockRectangle);
                    }
                    // The text area starts 5 pixels after the lock icon, and the name is centred
                    // vertically in the 30-pixel row.
                    rect.X = lockRectangle.Right + 5;
                    using (StringFormat stringFormat = new StringFormat())
                    {
                        stringFormat.Alignment = StringAlignment.Near;
                        stringFormat.LineAlignment = StringAlignment.Center;
                        e.Graphics.DrawString(current.Element.Name, Font, Brushes.White, rect, stringFormat);
                    }
                }
            }
        }

        /// <summary>
        /// A press first commits any open rename and forgets the previously pressed row, then acts
        /// on the row under the cursor by zone. The eye toggles Element.Visible and raises
        /// VisibilityChanged, and the lock toggles Locked with no event. Anywhere else in the row
        /// reports it through ObjectClick, and only this case records the row for OnMouseUp. A
        /// press below the last row does nothing beyond the reset.
        /// </summary>
        protected override void OnMouseDown(MouseEventArgs e)
        {
            if (CanFocus)
            {
                Focus();
            }
            EndEdit();
            SetClickedItem(null);
            ObjectItem objectItem = HitTest(e.Location);
            if (objectItem != null)
            {
                Rectangle eyeRectangle = objectItem.EyeRectangle;
                if (eyeRectangle.Contains(e.Location))
                {
                    objectItem.Element.Visible = !objectItem.Element.Visible;
                    OnVisibilityChanged(objectItem.Element);
                    Invalidate();
                }
                else
                {
                    Rectangle lockRectangle = objectItem.LockRectangle;
                    if (lockRectangle.Contains(e.Location))
                    {
                        objectItem.Element.Locked = !objectItem.Element.Locked;
                        Invalidate();
                    }
                    else if (objectItem.Level == 0)
                    {
                        OnObjectClick(new GraphicsObject[]
                        {
                            objectItem.Element
                        });
                        SetClickedItem(objectItem);
                    }
                    else
                    {
                        // For an object row the reported array is: its layer first if that layer
                        // is not selected, then any Shift-range siblings, and the clicked object
                        // last. Example: layer L unselected with children A, B and C, where A is
                        // selected. Shift-clicking C gives [L, B, C].
                        List<GraphicsObject> list = new List<GraphicsObject>();
                        if (!objectItem.Owner.Selected)
                        {
                            list.Add(objectItem.Owner.Element);
                        }
                        if (UIHelper.IsShiftKey())
                        {
                            ObjectItem[] shiftSelectedItems = GetShiftSelectedItems(objectItem);
                            for (int i = 0; i < shiftSelectedItems.Length; i++)
                            {
                                ObjectItem objectItem2 = shiftSelectedItems[i];
                                list.Add(objectItem2.Element);
                            }
                        }
                        list.Add(objectItem.Element);
                        OnObjectClick(list.ToArray());
                        SetClickedItem(objectItem);
                    }
                }
            }
        }

        /// <summary>
        /// Also clears the dragged flag, so ObjectClickUp suppression after a drop lasts only until
        /// the next press.
        /// </summary>
        private void SetClickedItem(ObjectItem o)
        {
            if (o != null)
            {
                m_ClickedItem = o;
            }
            else
            {
                m_ClickedItem = null;
            }
            m_ClickedItemDragged = false;
        }

        private object GetItemIndex(ObjectItem o)
        {
            int last = m_Items.Count - 1;
            for (int i = 0; i <= last; i++)
            {
                if (m_Items[i] == o)
                {
                    return i;
                }
            }
            return -1;
        }

        /// <summary>
        /// Returns the siblings lying between a selected sibling (the anchor) and finalObject,
        /// excluding both ends. The first pass scans down from the top and anchors on the topmost
        /// selected sibling above finalObject. Only if none is found does the second pass scan up
        /// from the bottom, anchoring on the lowest selected sibling below it. With siblings A, B,
        /// C and D where only D is selected, Shift-clicking A returns [C, B]. With no selected
        /// sibling the result is empty.
        /// </summary>
        private ObjectItem[] GetShiftSelectedItems(ObjectItem finalObject)
        {
            List<ObjectItem> list = new List<ObjectItem>();
            int last = m_Items.Count - 1;
            bool anchorFound = false;
            for (int i = 0; i <= last && m_Items[i] != finalObject; i++)
            {
                // Sharing an Owner keeps the range within the same layer. This is only called for
                // object rows, so Owner is never null here.
                if (m_Items[i].Owner == finalObject.Owner)
                {
                    if (!anchorFound)
                    {
                        if (m_Items[i].Selected)
                        {
                            anchorFound = true;
                        }
                    }
                    else
                    {
                        list.Add(m_Items[i]);
                    }
                }
            }
            if (!anchorFound)
            {
                for (int j = m_Items.Count - 1; j >= 0 && m_Items[j] != finalObject; j--)
                {
                    if (m_Items[j].Owner == finalObject.Owner)
                    {
                        if (!anchorFound)
                        {
                            if (m_Items[j].Selected)
                            {
                                anchorFound = true;
                            }
                        }
                        else
                        {
                            list.Add(m_Items[j]);
                        }
                    }
                }
            }
            return list.ToArray();
        }

        /// <summary>
        /// base.OnMouseUp runs first, so ordinary MouseUp subscribers see the release before these
        /// events. A right-button release raises MenuClick. Any other release raises ObjectClickUp
        /// for the row pressed in OnMouseDown, but only if no drop has been reported since that
        /// press and neither Shift nor Ctrl is held. Range and modifier clicks therefore produce
        /// only ObjectClick.
        /// </summary>
        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            if (e.Button == MouseButtons.Right)
            {
                MenuClickEventHandler menuClickEvent = this.MenuClickEvent;
                if (menuClickEvent != null)
                {
                    menuClickEvent(this, e);
                    return;
                }
            }
            else if (m_ClickedItem != null && !m_ClickedItemDragged && !UIHelper.IsShiftKey() && !UIHelper.IsCtrlKey())
            {
                OnObjectClickUp(m_ClickedItem.Element);
            }
        }

        /// <summary>
        /// Returns the first row whose full-width rectangle contains the client point. Rows do not
        /// overlap, so at most one matches. Returns null below the rows or while there is no
        /// composition.
        /// </summary>
        private ObjectItem HitTest(Point p)
        {
            if (m_Composition != null)
            {
                foreach (ObjectItem current in m_Items)
                {
                    Rectangle rectangle = current.Rectangle;
                    if (rectangle.Contains(p))
                    {
                        return current;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Any move with the left button held starts a drag carrying the currently selected object
        /// rows, or the selected layer rows if no object is selected. These are not necessarily the
        /// row under the cursor. The non-empty check stops further move events from restarting a
        /// drag that is already in progress. DoDragDrop blocks until the drop or cancel, so a drop
        /// on this control is handled before it returns.
        /// </summary>
        protected override void OnMouseMove(MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Left && m_DraggedItems.Count == 0)
            {
                foreach (ObjectItem current in m_Items)
                {
                    if (current.Level == 1 && current.Selected)
                    {
                        m_DraggedItems.Add(current);
                    }
                }
                if (m_DraggedItems.Count == 0)
                {
                    foreach (ObjectItem current2 in m_Items)
                    {
                        if (current2.Level == 0 && current2.Selected)
                        {
                            m_DraggedItems.Add(current2);
                        }
                    }
                }
                // The payload is only the marker string, and the rows themselves stay in
                // m_DraggedItems. Any other control receiving this drop gets nothing but the
                // string.
                DoDragDrop("Object", DragDropEffects.Move);
            }
        }

        /// <summary>
        /// Only the marker payload enables a move. For other data, Effect is left as it arrived.
        /// </summary>
        protected override void OnDragOver(DragEventArgs drgevent)
        {
            if (IsObjectDrag(drgevent))
            {
                drgevent.Effect = DragDropEffects.Move;
            }
        }

        /// <summary>
        /// Leaving the control discards the dragged rows. If the same drag re-enters and drops, the
        /// list is empty and the drop reports nothing.
        /// </summary>
        protected override void OnDragLeave(EventArgs e)
        {
            base.OnDragLeave(e);
            m_DraggedItems.Clear();
        }

        /// <summary>
        /// True only for string data exactly equal to the marker set in OnMouseMove; a missing data
        /// object gives false.
        /// </summary>
        private bool IsObjectDrag(DragEventArgs e)
        {
            IDataObject data = e.Data;
            return data != null && Conversions.ToString(data.GetData(typeof(string))) == "Object";
        }

        /// <summary>
        /// Sets the dragged flag before raising the event, so OnMouseUp will not raise
        /// ObjectClickUp for the pressed row until the next press resets it.
        /// </summary>
        protected void OnObjectDragged(GraphicsObject[] src, GraphicsObject dst)
        {
            UIObjectEventArgs uIObjectEventArgs = new UIObjectEventArgs(src);
            uIObjectEventArgs.DestObject = dst;
            m_ClickedItemDragged = true;
            ObjectDraggedEventHandler objectDraggedEvent = this.ObjectDraggedEvent;
            if (objectDraggedEvent != null)
            {
                objectDraggedEvent(this, uIObjectEventArgs);
            }
        }

        /// <summary>
        /// Drop coordinates arrive in screen space and are converted before hit testing. A drop
        /// onto one of the dragged rows, or below the last row, reports nothing. Otherwise the
        /// dragged elements are reported with the target row's element, which may be a layer or an
        /// object of either level. The finally block empties the list on every path, including the
        /// early return.
        /// </summary>
        protected override void OnDragDrop(DragEventArgs drgevent)
        {
            if (IsObjectDrag(drgevent))
            {
                if (m_DraggedItems.Count > 0)
                {
                    try
                    {
                        Point p = new Point(drgevent.X, drgevent.Y);
                        p = PointToClient(p);
                        ObjectItem objectItem = HitTest(p);
                        if (objectItem != null)
                        {
                            foreach (ObjectItem current in m_DraggedItems)
                            {
                                if (current == objectItem)
                                {
                                    return;
                                }
                            }
                            List<GraphicsObject> list = new List<GraphicsObject>();
                            foreach (ObjectItem current2 in m_DraggedItems)
                            {
                                list.Add(current2.Element);
                            }
                            // Sorting replaces display order (topmost row first) with ascending
                            // ZIndex. List.Sort is not stable, so elements with equal ZIndex come
                            // out in no guaranteed order.
                            list.Sort(new DraggedItemSorter());
                            GraphicsObject dst = objectItem.Element;
                            OnObjectDragged(list.ToArray(), dst);
                        }
                    }
                    finally
                    {
                        m_DraggedItems.Clear();
                    }
                }
            }
        }

        /// <summary>
        /// Orders ascending by ZIndex. For values 5 and 2, Compare returns 1, so the object with
        /// ZIndex 2 comes first. Equal values return 0.
        /// </summary>
        private class DraggedItemSorter : IComparer<GraphicsObject>
        {
            public DraggedItemSorter()
            {
            }

            public int Compare(GraphicsObject x, GraphicsObject y)
            {
                int zIndex = x.ZIndex;
                int zIndex2 = y.ZIndex;
                int result;
                if (zIndex < zIndex2)
                {
                    result = -1;
                }
                else if (zIndex > zIndex2)
                {
                    result = 1;
                }
                else
                {
                    result = 0;
                }
                return result;
            }
        }

        /// <summary>
        /// Rows taken into the drag in progress. The list is non-empty from drag start until
        /// OnDragDrop or OnDragLeave clears it, and Clear also empties it.
        /// </summary>
        private List<ObjectItem> m_DraggedItems;
        /// <summary>
        /// Row last pressed outside its eye and lock icons. OnMouseUp uses it to raise
        /// ObjectClickUp.
        /// </summary>
        private ObjectItem m_ClickedItem;
        /// <summary>
        /// Set when a drop is reported after that press, and reset by every press through
        /// SetClickedItem.
        /// </summary>
        private bool m_ClickedItemDragged;
        /// <summary>
        /// Opens the inline editor over the label of the row under the cursor. The label rectangle
        /// starts after the lock, so a double-click on the eye or lock opens nothing. The presses
        /// that make up the double-click have already gone through OnMouseDown and raised
        /// ObjectClick for the row. Typed names are limited to 15 characters.
        /// </summary>
        protected override void OnMouseDoubleClick(MouseEventArgs e)
        {
            if (m_Composition != null)
            {
                foreach (ObjectItem current in m_Items)
                {
                    Rectangle labelRectangle = current.LabelRectangle;
                    if (labelRectangle.Contains(e.Location))
                    {
                        if (m_Text == null)
                        {
                            m_Text = new TextBox();
                            m_Text.ForeColor = Color.White;
                            m_Text.BackColor = Color.Black;
                            m_Text.MaxLength = 15;
                            Controls.Add(m_Text);
                        }
                        // Tag tells EndEdit which element the text belongs to. After a rebuild it
                        // points at the old row, but that row's Element is the same instance.
                        m_Text.Tag = current;
                        m_Text.Text = current.Element.Name;
                        m_Text.Location = labelRectangle.Location;
                        m_Text.Size = labelRectangle.Size;
                        m_Text.Visible = true;
                        m_Text.Focus();
                    }
                }
            }
        }

        /// <summary>
        /// Reports the text through ObjectNameChanged only when it differs from the current name
        /// under a binary, case-sensitive comparison. An identical text reports nothing. It runs on
        /// Return, on focus loss, and at the start of every mouse press on the list.
        /// </summary>
        private void EndEdit()
        {
            if (m_Text != null && m_Text.Visible)
            {
                ObjectItem objectItem = (ObjectItem)m_Text.Tag;
                // Hidden first: hiding the box, or the handler's error box, may move focus and fire
                // LostFocus again. The Visible check at the top makes that second call do nothing.
                m_Text.Visible = false;
                if (objectItem != null && Operators.CompareString(objectItem.Element.Name, m_Text.Text, false) != 0)
                {
                    OnObjectNameChanged(objectItem.Element, m_Text.Text);
                }
            }
        }

        private void m_Text_LostFocus(object sender, EventArgs e)
        {
            EndEdit();
        }

        /// <summary>
        /// Only Return commits from the keyboard; every other key, Escape included, is left to the
        /// text box.
        /// </summary>
        private void m_Text_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Return)
            {
                EndEdit();
            }
        }
    }
}
