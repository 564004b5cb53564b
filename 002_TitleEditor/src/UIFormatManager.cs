/*
 * Binds a ribbon Format tab to the first selected graphics object. The constructor hands each
 * ribbon control to a property whose setter moves the event handlers from the previous control to
 * the new one. UpdateUI and OnObjectsEdited copy the object's values into the controls between
 * BeginUpdate and EndUpdate, and every handler checks Updating before it writes anything back.
 * Drag-style number boxes open an undo step with BeginUndo when a drag starts and call CommitUndo
 * after each applied value. Combo and gallery handlers record one AddUndo only when the chosen
 * value differs from the object's current one.
 */
using GraphicsEngine;
using D2DEngine;
using System;
using System.ComponentModel.Design;
using System.Drawing;
using System.Drawing.Design;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using C1Ribbon = C1.Win.C1Ribbon;

namespace TitleEditor
{
    /// <summary>
    /// Every control property is virtual and wires its own handlers, so a control works only once
    /// it has been assigned through the property rather than through its backing field.
    /// </summary>
    public class UIFormatManager : UIManagerBase
    {
        /// <summary>
        /// The whole tab is enabled when an object is selected and disabled when none is, by
        /// UpdateUI.
        /// </summary>
        private C1Ribbon.RibbonTab m_Format;
        /// <summary>
        /// One of three location boxes. All three feed the same pair of handlers, and the value
        /// handler rebuilds the full location vector from all three boxes, not just the one that
        /// changed.
        /// </summary>
        public virtual UIDragNumberBox m_LocationX
        {
            get
            {
                return _m_LocationX;
            }

            // Synchronized locks on this instance for the duration of the setter, so two swaps of
            // the same control cannot interleave their unhook and hook steps.
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // A fresh delegate works for the removal below because delegates bound to the same
                // target and method compare equal, so the -= detaches the handler attached by the
                // earlier assignment.
                UIDragNumberBox.ValueChangedEventHandler event_TextChanged = new UIDragNumberBox.ValueChangedEventHandler(m_LocationX_TextChanged);
                UIDragNumberBox.BeginChangeEventHandler event_BeginChange = new UIDragNumberBox.BeginChangeEventHandler(m_LocationX_BeginChange);
                // Detaching from the outgoing control first keeps a replaced box from still
                // pushing values into the selected object.
                UIDragNumberBox ctrl = _m_LocationX;
                if (ctrl != null)
                {
                    ctrl.ValueChanged -= event_TextChanged;
                    ctrl.BeginChange -= event_BeginChange;
                }

                // Assigning null is allowed: the old control is unhooked and nothing new is
                // hooked.
                _m_LocationX = value;
                ctrl = _m_LocationX;
                if (ctrl != null)
                {
                    ctrl.ValueChanged += event_TextChanged;
                    ctrl.BeginChange += event_BeginChange;
                }
            }
        }

        /// <summary>
        /// Backing field; writing to it directly skips the event wiring done by the property.
        /// </summary>
        private UIDragNumberBox _m_LocationX;
        /// <summary>
        /// The Y box reuses the X handlers, which read all three location boxes, so no per-axis
        /// handler is needed.
        /// </summary>
        public virtual UIDragNumberBox m_LocationY
        {
            get
            {
                return _m_LocationY;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                UIDragNumberBox.ValueChangedEventHandler event_TextChanged = new UIDragNumberBox.ValueChangedEventHandler(m_LocationX_TextChanged);
                UIDragNumberBox.BeginChangeEventHandler event_BeginChange = new UIDragNumberBox.BeginChangeEventHandler(m_LocationX_BeginChange);
                UIDragNumberBox ctrl = _m_LocationY;
                if (ctrl != null)
                {
                    ctrl.ValueChanged -= event_TextChanged;
                    ctrl.BeginChange -= event_BeginChange;
                }

                _m_LocationY = value;
                ctrl = _m_LocationY;
                if (ctrl != null)
                {
                    ctrl.ValueChanged += event_TextChanged;
                    ctrl.BeginChange += event_BeginChange;
                }
            }
        }

        private UIDragNumberBox _m_LocationY;
        /// <summary>
        /// The Z box also reuses the X handlers; the value handler writes X, Y and Z together from
        /// the three boxes.
        /// </summary>
        public virtual UIDragNumberBox m_LocationZ
        {
            get
            {
                return _m_LocationZ;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                UIDragNumberBox.ValueChangedEventHandler event_TextChanged = new UIDragNumberBox.ValueChangedEventHandler(m_LocationX_TextChanged);
                UIDragNumberBox.BeginChangeEventHandler event_BeginChange = new UIDragNumberBox.BeginChangeEventHandler(m_LocationX_BeginChange);
                UIDragNumberBox ctrl = _m_LocationZ;
                if (ctrl != null)
                {
                    ctrl.ValueChanged -= event_TextChanged;
                    ctrl.BeginChange -= event_BeginChange;
                }

                _m_LocationZ = value;
                ctrl = _m_LocationZ;
                if (ctrl != null)
                {
                    ctrl.ValueChanged += event_TextChanged;
                    ctrl.BeginChange += event_BeginChange;
                }
            }
        }

        private UIDragNumberBox _m_LocationZ;
        /// <summary>
        /// One of three dimension boxes sharing m_DimensionsX_BeginChange and
        /// m_DimensionsX_TextChanged, which rebuild the whole dimensions vector from all three
        /// boxes.
        /// </summary>
        public virtual UIDragNumberBox m_DimensionsX
        {
            get
            {
                return _m_DimensionsX;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                UIDragNumberBox.BeginChangeEventHandler event_BeginChange = new UIDragNumberBox.BeginChangeEventHandler(m_DimensionsX_BeginChange);
                UIDragNumberBox.ValueChangedEventHandler event_TextChanged = new UIDragNumberBox.ValueChangedEventHandler(m_DimensionsX_TextChanged);
                UIDragNumberBox ctrl = _m_DimensionsX;
                if (ctrl != null)
                {
                    ctrl.BeginChange -= event_BeginChange;
                    ctrl.ValueChanged -= event_TextChanged;
                }

                _m_DimensionsX = value;
                ctrl = _m_DimensionsX;
                if (ctrl != null)
                {
                    ctrl.BeginChange += event_BeginChange;
                    ctrl.ValueChanged += event_TextChanged;
                }
            }
        }

        private UIDragNumberBox _m_DimensionsX;
        /// <summary>
        /// Shares the X handlers; the constructor gives this box a minimum of 1 just as it does the
        /// X box.
        /// </summary>
        public virtual UIDragNumberBox m_DimensionsY
        {
            get
            {
                return _m_DimensionsY;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                UIDragNumberBox.BeginChangeEventHandler event_BeginChange = new UIDragNumberBox.BeginChangeEventHandler(m_DimensionsX_BeginChange);
                UIDragNumberBox.ValueChangedEventHandler event_TextChanged = new UIDragNumberBox.ValueChangedEventHandler(m_DimensionsX_TextChanged);
                UIDragNumberBox ctrl = _m_DimensionsY;
                if (ctrl != null)
                {
                    ctrl.BeginChange -= event_BeginChange;
                    ctrl.ValueChanged -= event_TextChanged;
                }

                _m_DimensionsY = value;
                ctrl = _m_DimensionsY;
                if (ctrl != null)
                {
                    ctrl.BeginChange += event_BeginChange;
                    ctrl.ValueChanged += event_TextChanged;
                }
            }
        }

        private UIDragNumberBox _m_DimensionsY;
        /// <summary>
        /// Shares the X handlers; the constructor sets no minimum on this box, so it keeps the
        /// control's own limit.
        /// </summary>
        public virtual UIDragNumberBox m_DimensionsZ
        {
            get
            {
                return _m_DimensionsZ;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                UIDragNumberBox.BeginChangeEventHandler event_BeginChange = new UIDragNumberBox.BeginChangeEventHandler(m_DimensionsX_BeginChange);
                UIDragNumberBox.ValueChangedEventHandler event_TextChanged = new UIDragNumberBox.ValueChangedEventHandler(m_DimensionsX_TextChanged);
                UIDragNumberBox ctrl = _m_DimensionsZ;
                if (ctrl != null)
                {
                    ctrl.BeginChange -= event_BeginChange;
                    ctrl.ValueChanged -= event_TextChanged;
                }

                _m_DimensionsZ = value;
                ctrl = _m_DimensionsZ;
                if (ctrl != null)
                {
                    ctrl.BeginChange += event_BeginChange;
                    ctrl.ValueChanged += event_TextChanged;
                }
            }
        }

        private UIDragNumberBox _m_DimensionsZ;
        /// <summary>
        /// Hidden by UpdateUI for layer objects.
        /// </summary>
        private C1Ribbon.RibbonGroup m_RotateGroup;
        /// <summary>
        /// One of three rotation boxes. Values shown here are degrees; the handlers convert to and
        /// from the radians stored in the object's transform.
        /// </summary>
        public virtual UIDragNumberBox m_RotateX
        {
            get
            {
                return _m_RotateX;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                UIDragNumberBox.BeginChangeEventHandler event_BeginChange = new UIDragNumberBox.BeginChangeEventHandler(m_RotateX_BeginChange);
                UIDragNumberBox.ValueChangedEventHandler event_TextChanged = new UIDragNumberBox.ValueChangedEventHandler(m_RotateX_TextChanged);
                UIDragNumberBox ctrl = _m_RotateX;
                if (ctrl != null)
                {
                    ctrl.BeginChange -= event_BeginChange;
                    ctrl.ValueChanged -= event_TextChanged;
                }

                _m_RotateX = value;
                ctrl = _m_RotateX;
                if (ctrl != null)
                {
                    ctrl.BeginChange += event_BeginChange;
                    ctrl.ValueChanged += event_TextChanged;
                }
            }
        }

        private UIDragNumberBox _m_RotateX;
        /// <summary>
        /// Shares the rotate handlers, which rebuild the full rotation vector from all three boxes.
        /// </summary>
        public virtual UIDragNumberBox m_RotateY
        {
            get
            {
                return _m_RotateY;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                UIDragNumberBox.BeginChangeEventHandler event_BeginChange = new UIDragNumberBox.BeginChangeEventHandler(m_RotateX_BeginChange);
                UIDragNumberBox.ValueChangedEventHandler event_TextChanged = new UIDragNumberBox.ValueChangedEventHandler(m_RotateX_TextChanged);
                UIDragNumberBox ctrl = _m_RotateY;
                if (ctrl != null)
                {
                    ctrl.BeginChange -= event_BeginChange;
                    ctrl.ValueChanged -= event_TextChanged;
                }

                _m_RotateY = value;
                ctrl = _m_RotateY;
                if (ctrl != null)
                {
                    ctrl.BeginChange += event_BeginChange;
                    ctrl.ValueChanged += event_TextChanged;
                }
            }
        }

        private UIDragNumberBox _m_RotateY;
        /// <summary>
        /// Shares the rotate handlers, like the Y box.
        /// </summary>
        public virtual UIDragNumberBox m_RotateZ
        {
            get
            {
                return _m_RotateZ;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                UIDragNumberBox.BeginChangeEventHandler event_BeginChange = new UIDragNumberBox.BeginChangeEventHandler(m_RotateX_BeginChange);
                UIDragNumberBox.ValueChangedEventHandler event_TextChanged = new UIDragNumberBox.ValueChangedEventHandler(m_RotateX_TextChanged);
                UIDragNumberBox ctrl = _m_RotateZ;
                if (ctrl != null)
                {
                    ctrl.BeginChange -= event_BeginChange;
                    ctrl.ValueChanged -= event_TextChanged;
                }

                _m_RotateZ = value;
                ctrl = _m_RotateZ;
                if (ctrl != null)
                {
                    ctrl.BeginChange += event_BeginChange;
                    ctrl.ValueChanged += event_TextChanged;
                }
            }
        }

        private UIDragNumberBox _m_RotateZ;
        /// <summary>
        /// Shown only when the selected object is a RadiusObjectBase.
        /// </summary>
        private C1Ribbon.RibbonGroup m_RadiusGroup;
        /// <summary>
        /// The two radius boxes share one value handler, which tells them apart by comparing the
        /// sender with m_RadiusX.
        /// </summary>
        public virtual UIDragNumberBox m_RadiusX
        {
            get
            {
                return _m_RadiusX;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                UIDragNumberBox.BeginChangeEventHandler event_BeginChange = new UIDragNumberBox.BeginChangeEventHandler(m_RadiusX_BeginChange);
                UIDragNumberBox.ValueChangedEventHandler event_TextChanged = new UIDragNumberBox.ValueChangedEventHandler(m_RadiusX_TextChanged);
                UIDragNumberBox ctrl = _m_RadiusX;
                if (ctrl != null)
                {
                    ctrl.BeginChange -= event_BeginChange;
                    ctrl.ValueChanged -= event_TextChanged;
                }

                _m_RadiusX = value;
                ctrl = _m_RadiusX;
                if (ctrl != null)
                {
                    ctrl.BeginChange += event_BeginChange;
                    ctrl.ValueChanged += event_TextChanged;
                }
            }
        }

        private UIDragNumberBox _m_RadiusX;
        /// <summary>
        /// Anything raising the shared radius handler that is not m_RadiusX is treated as this box
        /// and writes RadiusY.
        /// </summary>
        public virtual UIDragNumberBox m_RadiusY
        {
            get
            {
                return _m_RadiusY;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                UIDragNumberBox.BeginChangeEventHandler event_BeginChange = new UIDragNumberBox.BeginChangeEventHandler(m_RadiusX_BeginChange);
                UIDragNumberBox.ValueChangedEventHandler event_TextChanged = new UIDragNumberBox.ValueChangedEventHandler(m_RadiusX_TextChanged);
                UIDragNumberBox ctrl = _m_RadiusY;
                if (ctrl != null)
                {
                    ctrl.BeginChange -= event_BeginChange;
                    ctrl.ValueChanged -= event_TextChanged;
                }

                _m_RadiusY = value;
                ctrl = _m_RadiusY;
                if (ctrl != null)
                {
                    ctrl.BeginChange += event_BeginChange;
                    ctrl.ValueChanged += event_TextChanged;
                }
            }
        }

        private UIDragNumberBox _m_RadiusY;
        /// <summary>
        /// Clears both radii of a RadiusObjectBase in one undoable step.
        /// </summary>
        public virtual C1Ribbon.RibbonButton m_RadiusReset
        {
            get
            {
                return _m_RadiusReset;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler event_Click = new EventHandler(m_RadiusReset_Click);
                C1Ribbon.RibbonButton ctrl = _m_RadiusReset;
                if (ctrl != null)
                {
                    ctrl.Click -= event_Click;
                }

                _m_RadiusReset = value;
                ctrl = _m_RadiusReset;
                if (ctrl != null)
                {
                    ctrl.Click += event_Click;
                }
            }
        }

        private C1Ribbon.RibbonButton _m_RadiusReset;
        private C1Ribbon.RibbonGroup m_GeometryGroup;
        /// <summary>
        /// Gallery items carry a GraphicsGeometryType in their Tag, filled by the constructor
        /// before this property is assigned.
        /// </summary>
        public virtual C1Ribbon.RibbonGallery m_Geometry
        {
            get
            {
                return _m_Geometry;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler event_SelectedIndexChanged = new EventHandler(m_Geometry_SelectedIndexChanged);
                C1Ribbon.RibbonGallery ctrl = _m_Geometry;
                if (ctrl != null)
                {
                    ctrl.SelectedIndexChanged -= event_SelectedIndexChanged;
                }

                _m_Geometry = value;
                ctrl = _m_Geometry;
                if (ctrl != null)
                {
                    ctrl.SelectedIndexChanged += event_SelectedIndexChanged;
                }
            }
        }

        private C1Ribbon.RibbonGallery _m_Geometry;
        /// <summary>
        /// Shown only when the selected object is a TickerObject.
        /// </summary>
        private C1Ribbon.RibbonGroup m_TickerGroup;
        /// <summary>
        /// Wraps the speed combo. Its ValueChanged goes to the shared ticker handler, which sends
        /// any sender other than the type and direction combos to its speed branch.
        /// </summary>
        public virtual RibbonComboWrapper m_TickerSpeed
        {
            get
            {
                return _m_TickerSpeed;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                RibbonComboWrapper.ValueChangedEventHandler event_SelectedIndexChanged = new RibbonComboWrapper.ValueChangedEventHandler(m_TickerDirection_SelectedIndexChanged);
                RibbonComboWrapper ctrl = _m_TickerSpeed;
                if (ctrl != null)
                {
                    ctrl.ValueChanged -= event_SelectedIndexChanged;
                }

                _m_TickerSpeed = value;
                ctrl = _m_TickerSpeed;
                if (ctrl != null)
                {
                    ctrl.ValueChanged += event_SelectedIndexChanged;
                }
            }
        }

        private RibbonComboWrapper _m_TickerSpeed;
        /// <summary>
        /// Also routed to the shared ticker handler, which recognises this combo by reference and
        /// applies the ticker type.
        /// </summary>
        public virtual C1Ribbon.RibbonComboBox m_TickerType
        {
            get
            {
                return _m_TickerType;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler event_SelectedIndexChanged = new EventHandler(m_TickerDirection_SelectedIndexChanged);
                C1Ribbon.RibbonComboBox ctrl = _m_TickerType;
                if (ctrl != null)
                {
                    ctrl.SelectedIndexChanged -= event_SelectedIndexChanged;
                }

                _m_TickerType = value;
                ctrl = _m_TickerType;
                if (ctrl != null)
                {
                    ctrl.SelectedIndexChanged += event_SelectedIndexChanged;
                }
            }
        }

        private C1Ribbon.RibbonComboBox _m_TickerType;
        /// <summary>
        /// Routed to the shared ticker handler, which recognises this combo by reference and
        /// applies the ticker direction.
        /// </summary>
        public virtual C1Ribbon.RibbonComboBox m_TickerDirection
        {
            get
            {
                return _m_TickerDirection;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler event_SelectedIndexChanged = new EventHandler(m_TickerDirection_SelectedIndexChanged);
                C1Ribbon.RibbonComboBox ctrl = _m_TickerDirection;
                if (ctrl != null)
                {
                    ctrl.SelectedIndexChanged -= event_SelectedIndexChanged;
                }

                _m_TickerDirection = value;
                ctrl = _m_TickerDirection;
                if (ctrl != null)
                {
                    ctrl.SelectedIndexChanged += event_SelectedIndexChanged;
                }
            }
        }

        private C1Ribbon.RibbonComboBox _m_TickerDirection;
        /// <summary>
        /// Disabled in the constructor and enabled by UpdateUI only while an ImageObject is
        /// selected.
        /// </summary>
        private C1Ribbon.RibbonGroup m_Image;
        /// <summary>
        /// Shares m_ImageBrowse_Click with the context menu item below, so the ribbon button and
        /// the menu entry do the same thing.
        /// </summary>
        public virtual C1Ribbon.RibbonButton m_ImageBrowse
        {
            get
            {
                return _m_ImageBrowse;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler event_Click = new EventHandler(m_ImageBrowse_Click);
                C1Ribbon.RibbonButton ctrl = _m_ImageBrowse;
                if (ctrl != null)
                {
                    ctrl.Click -= event_Click;
                }

                _m_ImageBrowse = value;
                ctrl = _m_ImageBrowse;
                if (ctrl != null)
                {
                    ctrl.Click += event_Click;
                }
            }
        }

        private C1Ribbon.RibbonButton _m_ImageBrowse;
        /// <summary>
        /// Lists the bitmap size modes; filled and read through the FillComboFromEnum2 and
        /// GetEnumFromCombo2 helpers.
        /// </summary>
        public virtual C1Ribbon.RibbonComboBox m_ImageSize
        {
            get
            {
                return _m_ImageSize;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler event_SelectedIndexChanged = new EventHandler(m_ImageSize_SelectedIndexChanged);
                C1Ribbon.RibbonComboBox ctrl = _m_ImageSize;
                if (ctrl != null)
                {
                    ctrl.SelectedIndexChanged -= event_SelectedIndexChanged;
                }

                _m_ImageSize = value;
                ctrl = _m_ImageSize;
                if (ctrl != null)
                {
                    ctrl.SelectedIndexChanged += event_SelectedIndexChanged;
                }
            }
        }

        private C1.Win.C1Ribbon.RibbonComboBox _m_ImageSize;
        /// <summary>
        /// Created by SetupContextMenu rather than passed to the constructor; assigning it through
        /// this property hooks the browse click handler.
        /// </summary>
        public virtual ToolStripItem m_ImageBrowseMenu
        {
            get
            {
                return _m_ImageBrowseMenu;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler event_Click = new EventHandler(m_ImageBrowse_Click);
                ToolStripItem ctrl = _m_ImageBrowseMenu;
                if (ctrl != null)
                {
                    ctrl.Click -= event_Click;
                }

                _m_ImageBrowseMenu = value;
                ctrl = _m_ImageBrowseMenu;
                if (ctrl != null)
                {
                    ctrl.Click += event_Click;
                }
            }
        }

        private ToolStripItem _m_ImageBrowseMenu;
        /// <summary>
        /// Separator placed after the browse item; its visibility always follows the browse item.
        /// </summary>
        private ToolStripItem m_ImageBrowseMenuSpacer;
        /// <summary>
        /// Hidden by UpdateUI for layer objects.
        /// </summary>
        private C1Ribbon.RibbonGroup m_AdvancedGroup;
        public virtual C1Ribbon.RibbonComboBox m_CompositingMode
        {
            get
            {
                return _m_CompositingMode;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler event_SelectedIndexChanged = new EventHandler(m_CompositingMode_SelectedIndexChanged);
                C1Ribbon.RibbonComboBox ctrl = _m_CompositingMode;
                if (ctrl != null)
                {
                    ctrl.SelectedIndexChanged -= event_SelectedIndexChanged;
                }

                _m_CompositingMode = value;
                ctrl = _m_CompositingMode;
                if (ctrl != null)
                {
                    ctrl.SelectedIndexChanged += event_SelectedIndexChanged;
                }
            }
        }

        private C1Ribbon.RibbonComboBox _m_CompositingMode;
        /// <summary>
        /// Hidden for layer objects and for objects whose Bounding is null.
        /// </summary>
        private C1Ribbon.RibbonGroup m_BoundingGroup;
        /// <summary>
        /// The menu's items are rebuilt each time it drops down, so the list of objects it offers
        /// reflects the composition at that moment.
        /// </summary>
        public virtual C1Ribbon.RibbonMenu m_BoundingSource
        {
            get
            {
                return _m_BoundingSource;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler event_DropDown = new EventHandler(m_BoundingSource_DropDown);
                C1Ribbon.RibbonMenu ctrl = _m_BoundingSource;
                if (ctrl != null)
                {
                    ctrl.DropDown -= event_DropDown;
                }

                _m_BoundingSource = value;
                ctrl = _m_BoundingSource;
                if (ctrl != null)
                {
                    ctrl.DropDown += event_DropDown;
                }
            }
        }

        private C1Ribbon.RibbonMenu _m_BoundingSource;
        /// <summary>
        /// One of four padding boxes sharing m_BoundX0_ValueChanged and m_BoundX0_BeginChange; the
        /// value handler compares the sender with each box to pick the side to change.
        /// </summary>
        public virtual UIDragNumberBox m_BoundX0
        {
            get
            {
                return _m_BoundX0;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                UIDragNumberBox.ValueChangedEventHandler event_ValueChanged = new UIDragNumberBox.ValueChangedEventHandler(m_BoundX0_ValueChanged);
                UIDragNumberBox.BeginChangeEventHandler event_BeginChange = new UIDragNumberBox.BeginChangeEventHandler(m_BoundX0_BeginChange);
                UIDragNumberBox ctrl = _m_BoundX0;
                if (ctrl != null)
                {
                    ctrl.ValueChanged -= event_ValueChanged;
                    ctrl.BeginChange -= event_BeginChange;
                }

                _m_BoundX0 = value;
                ctrl = _m_BoundX0;
                if (ctrl != null)
                {
                    ctrl.ValueChanged += event_ValueChanged;
                    ctrl.BeginChange += event_BeginChange;
                }
            }
        }

        private UIDragNumberBox _m_BoundX0;
        /// <summary>
        /// Shares the padding handlers and changes X1 of the bounding padding.
        /// </summary>
        public virtual UIDragNumberBox m_BoundX1
        {
            get
            {
                return _m_BoundX1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                UIDragNumberBox.ValueChangedEventHandler event_ValueChanged = new UIDragNumberBox.ValueChangedEventHandler(m_BoundX0_ValueChanged);
                UIDragNumberBox.BeginChangeEventHandler event_BeginChange = new UIDragNumberBox.BeginChangeEventHandler(m_BoundX0_BeginChange);
                UIDragNumberBox ctrl = _m_BoundX1;
                if (ctrl != null)
                {
                    ctrl.ValueChanged -= event_ValueChanged;
                    ctrl.BeginChange -= event_BeginChange;
                }

                _m_BoundX1 = value;
                ctrl = _m_BoundX1;
                if (ctrl != null)
                {
                    ctrl.ValueChanged += event_ValueChanged;
                    ctrl.BeginChange += event_BeginChange;
                }
            }
        }

        private UIDragNumberBox _m_BoundX1;
        /// <summary>
        /// Shares the padding handlers and changes Y0 of the bounding padding.
        /// </summary>
        public virtual UIDragNumberBox m_BoundY0
        {
            get
            {
                return _m_BoundY0;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                UIDragNumberBox.ValueChangedEventHandler event_ValueChanged = new UIDragNumberBox.ValueChangedEventHandler(m_BoundX0_ValueChanged);
                UIDragNumberBox.BeginChangeEventHandler event_BeginChange = new UIDragNumberBox.BeginChangeEventHandler(m_BoundX0_BeginChange);
                UIDragNumberBox ctrl = _m_BoundY0;
                if (ctrl != null)
                {
                    ctrl.ValueChanged -= event_ValueChanged;
                    ctrl.BeginChange -= event_BeginChange;
                }

                _m_BoundY0 = value;
                ctrl = _m_BoundY0;
                if (ctrl != null)
                {
                    ctrl.ValueChanged += event_ValueChanged;
                    ctrl.BeginChange += event_BeginChange;
                }
            }
        }

        private UIDragNumberBox _m_BoundY0;
        /// <summary>
        /// Shares the padding handlers and changes Y1 of the bounding padding.
        /// </summary>
        public virtual UIDragNumberBox m_BoundY1
        {
            get
            {
                return _m_BoundY1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                UIDragNumberBox.ValueChangedEventHandler event_ValueChanged = new UIDragNumberBox.ValueChangedEventHandler(m_BoundX0_ValueChanged);
                UIDragNumberBox.BeginChangeEventHandler event_BeginChange = new UIDragNumberBox.BeginChangeEventHandler(m_BoundX0_BeginChange);
                UIDragNumberBox ctrl = _m_BoundY1;
                if (ctrl != null)
                {
                    ctrl.ValueChanged -= event_ValueChanged;
                    ctrl.BeginChange -= event_BeginChange;
                }

                _m_BoundY1 = value;
                ctrl = _m_BoundY1;
                if (ctrl != null)
                {
                    ctrl.ValueChanged += event_ValueChanged;
                    ctrl.BeginChange += event_BeginChange;
                }
            }
        }

        private UIDragNumberBox _m_BoundY1;
        /// <summary>
        /// Adds a browse-image entry and a separator at the top of the given context menu, both
        /// hidden until UpdateUI sees an ImageObject. It reads m_ImageBrowse.Text, so it needs the
        /// constructor to have run, and UpdateUI dereferences both items whenever an object is
        /// selected, so this must run before UpdateUI meets one.
        /// </summary>
        public override void SetupContextMenu(ContextMenuStrip ctx)
        {
            // The menu label copies the ribbon button's text, so both show the same wording.
            m_ImageBrowseMenu = new ToolStripMenuItem(m_ImageBrowse.Text);
            m_ImageBrowseMenu.Image = My.Resources.Resources.image16;
            // Indices 0 and 1 put the entry first and the separator directly below it, ahead of
            // any items already in the menu.
            ctx.Items.Insert(0, m_ImageBrowseMenu);
            m_ImageBrowseMenuSpacer = new ToolStripSeparator();
            ctx.Items.Insert(1, m_ImageBrowseMenuSpacer);
            // Hidden here because no object has been inspected yet; UpdateUI toggles them per
            // selection.
            m_ImageBrowseMenu.Visible = false;
            m_ImageBrowseMenuSpacer.Visible = false;
        }

        /// <summary>
        /// Assigns every control through its property so the setters hook the event handlers, then
        /// sets minimums and fills the geometry gallery and the speed list. The gallery and the
        /// speed combo are filled before being handed to their properties, so any selection events
        /// raised while filling reach no handler.
        /// </summary>
        public UIFormatManager(C1Ribbon.RibbonTab fmt, UIDragNumberBox lx, UIDragNumberBox ly, UIDragNumberBox lz, UIDragNumberBox dx, UIDragNumberBox dy, UIDragNumberBox dz, C1Ribbon.RibbonGallery geo, C1Ribbon.RibbonGroup rg, UIDragNumberBox rx, UIDragNumberBox ry, C1Ribbon.RibbonButton rreset, C1Ribbon.RibbonGroup gRotate, UIDragNumberBox rtx, UIDragNumberBox rty, UIDragNumberBox rtz, C1Ribbon.RibbonGroup gtick, C1Ribbon.RibbonComboBox ticktype, C1Ribbon.RibbonComboBox tickspeed, C1Ribbon.RibbonComboBox tickdir, C1Ribbon.RibbonGroup gImage, C1Ribbon.RibbonButton cmdImageBrowse, C1Ribbon.RibbonComboBox cboImageSize, C1Ribbon.RibbonComboBox cboCompositingMode, C1Ribbon.RibbonGroup geoGroup, C1Ribbon.RibbonGroup advGroup, C1Ribbon.RibbonGroup boundingGroup, C1Ribbon.RibbonMenu mnuBoundingSource, UIDragNumberBox bndX0, UIDragNumberBox bndX1, UIDragNumberBox bndY0, UIDragNumberBox bndY1)
        {
            // Groups and the tab are plain fields with no events; only the properties wire
            // handlers.
            m_Format = fmt;
            m_AdvancedGroup = advGroup;
            m_GeometryGroup = geoGroup;
            m_BoundingGroup = boundingGroup;
            m_BoundingSource = mnuBoundingSource;
            m_BoundX0 = bndX0;
            m_BoundX1 = bndX1;
            m_BoundY0 = bndY0;
            m_BoundY1 = bndY1;
            m_LocationX = lx;
            m_LocationY = ly;
            m_LocationZ = lz;
            m_DimensionsX = dx;
            m_DimensionsY = dy;
            m_DimensionsZ = dz;
            // Minimums are set after the properties are assigned, so they apply to the controls
            // now stored; width and height cannot be dragged below 1.
            m_DimensionsX.Minimum = 1.0f;
            m_DimensionsY.Minimum = 1.0f;
            m_RotateGroup = gRotate;
            m_RotateX = rtx;
            m_RotateY = rty;
            m_RotateZ = rtz;
            m_RadiusGroup = rg;
            m_RadiusX = rx;
            // Radii are floored at 0, so a rounded corner cannot be given a negative size from
            // these boxes.
            m_RadiusX.Minimum = 0.0f;
            m_RadiusY = ry;
            m_RadiusY.Minimum = 0.0f;
            m_RadiusReset = rreset;
            // Clearing first means building the tab again does not duplicate items.
            geo.Items.Clear();
            // Each item's Tag holds the enum value that UpdateUI matches and
            // m_Geometry_SelectedIndexChanged converts back; the caption is only the localized
            // name.
            geo.Items.Add(Lang.GetText("Plane", "")).Tag = GraphicsGeometryType.Plane;
            geo.Items.Add(Lang.GetText("Cube", "")).Tag = GraphicsGeometryType.Cube;
            m_Geometry = geo;
            m_TickerGroup = gtick;
            m_TickerType = ticktype;
            // The speed list ends up with 21 entries: 0.5 first, then 1 through 20.
            tickspeed.Items.Clear();
            // ToString uses the current culture, and the handler parses the text back with
            // float.TryParse in the same culture, so a value such as 0.5 round-trips whatever the
            // decimal separator is.
            tickspeed.Items.Add(0.5f.ToString());
            for (int i = 1; i <= 20; i++)
                tickspeed.Items.Add(i.ToString());
            // A new wrapper is built around the combo here, and the property hooks the shared
            // ticker handler to the wrapper's ValueChanged rather than to the raw combo.
            m_TickerSpeed = new RibbonComboWrapper(tickspeed);
            m_TickerDirection = tickdir;
            m_Image = gImage;
            m_ImageBrowse = cmdImageBrowse;
            m_ImageSize = cboImageSize;
            // Starts disabled so the image group is inactive until UpdateUI finds an ImageObject.
            m_Image.Enabled = false;
            m_CompositingMode = cboCompositingMode;
        }

        /// <summary>
        /// Refreshes only dimensions, location and rotation after objects are edited elsewhere,
        /// leaving the other groups alone. The writes happen between BeginUpdate and EndUpdate, and
        /// with no selected object nothing is changed.
        /// </summary>
        public void OnObjectsEdited()
        {
            BeginUpdate();
            GraphicsObject o = GetFirstObject();
            if (o != null)
            {
                UpdateDimensionsLocationRotateUI(o);
            }

            EndUpdate();
        }

        /// <summary>
        /// Copies the object's dimensions, location and rotation into the nine number boxes,
        /// converting rotation to degrees for display.
        /// </summary>
        private void UpdateDimensionsLocationRotateUI(GraphicsObject o)
        {
            // A null StaticValue falls back to default(GraphicsVector), so the boxes show the
            // default vector's components instead of throwing on the cast.
            SetFromVector(m_DimensionsX, m_DimensionsY, m_DimensionsZ, (GraphicsVector)(o.GetProperty("Dimensions").StaticValue ?? default(GraphicsVector)));
            SetFromVector(m_LocationX, m_LocationY, m_LocationZ, (GraphicsVector)(o.GetProperty("Location").StaticValue ?? default(GraphicsVector)));
            // Rotation is read from the object's transform, not the object itself, and is shown in
            // degrees: a stored value of pi/2 appears as 90.
            SetFromVectorRadians(m_RotateX, m_RotateY, m_RotateZ, (GraphicsVector)(o.Transform.GetProperty("Rotate").StaticValue ?? default(GraphicsVector)));
        }

        /// <summary>
        /// Rebuilds the whole tab from the first selected object: gallery selection, vectors, and
        /// which groups are visible or enabled depending on the object's type. With no object the
        /// tab is just disabled. The writes sit between BeginUpdate and EndUpdate, and
        /// base.UpdateUI runs after EndUpdate.
        /// </summary>
        protected override void UpdateUI()
        {
            BeginUpdate();
            GraphicsObject o = GetFirstObject();
            // The is object pattern is a null test; every branch below assumes a selected object.
            if (o is object)
            {
                m_Format.Enabled = true;
                var gt = o.Geometry.Type;
                // Selects the first gallery item whose Tag equals the object's geometry type;
                // object.Equals compares the boxed enum values, so Plane matches only the Plane
                // item.
                foreach (C1Ribbon.RibbonGalleryItem item in m_Geometry.Items)
                {
                    if (object.Equals(item.Tag, gt))
                    {
                        item.Selected = true;
                        break;
                    }
                }

                // The gallery caption is set from the localized enum name separately from the item
                // selection.
                m_Geometry.Text = Lang.GetText(gt.ToString(), "");
                UpdateDimensionsLocationRotateUI(o);
                // The radius group appears only for RadiusObjectBase objects; its boxes are
                // refreshed only then, so hidden boxes may keep an earlier object's values.
                if (o is RadiusObjectBase)
                {
                    var r = (RadiusObjectBase)o;
                    m_RadiusGroup.Visible = true;
                    m_RadiusX.Value = r.RadiusX;
                    m_RadiusY.Value = r.RadiusY;
                }
                else
                {
                    m_RadiusGroup.Visible = false;
                }

                // Ticker combos are refilled from their enums with the current value selected on
                // each refresh, and the speed text is the object's speed formatted with ToString,
                // such as 2 or 0.5.
                if (o is TickerObject)
                {
                    var t = (TickerObject)o;
                    m_TickerGroup.Visible = true;
                    var gtz = t.TickerType;
                    // The enum value is passed both as itself and as an int, the form the helper
                    // receives for the selected entry.
                    UIHelper.FillComboFromEnum(m_TickerType, gtz, (int)gtz);
                    var gty = t.TickerDirection;
                    UIHelper.FillComboFromEnum(m_TickerDirection, gty, (int)gty);
                    m_TickerSpeed.Value = t.TickerSpeed.ToString();
                }
                else
                {
                    m_TickerGroup.Visible = false;
                }

                // The image group and the context menu entries are switched together, so the
                // menu's browse entry is usable exactly when the ribbon group is.
                if (o is ImageObject)
                {
                    var img = (ImageObject)o;
                    m_Image.Enabled = true;
                    m_ImageBrowseMenu.Visible = true;
                    m_ImageBrowseMenuSpacer.Visible = true;
                    UIHelper.FillComboFromEnum2(m_ImageSize, img.SizeMode, (int)img.SizeMode);
                }
                else
                {
                    m_Image.Enabled = false;
                    m_ImageBrowseMenu.Visible = false;
                    m_ImageBrowseMenuSpacer.Visible = false;
                }

                // Layer objects lose the rotate, geometry, advanced and bounding groups; other
                // objects get all four back, though the bounding group can still be hidden further
                // down.
                if (o is LayerObject)
                {
                    m_RotateGroup.Visible = false;
                    m_GeometryGroup.Visible = false;
                    m_AdvancedGroup.Visible = false;
                    m_BoundingGroup.Visible = false;
                }
                else
                {
                    m_RotateGroup.Visible = true;
                    m_GeometryGroup.Visible = true;
                    m_AdvancedGroup.Visible = true;
                    m_BoundingGroup.Visible = true;
                }

                // Compositing mode is refreshed for every kind of object, including layers whose
                // advanced group was just hidden.
                UIHelper.FillComboFromEnum2(m_CompositingMode, o.CompositingMode, (int)o.CompositingMode);
                // This check runs after the layer check, so a null Bounding hides the bounding
                // group even for a non-layer object that just had it made visible.
                var bnd = o.Bounding;
                if (bnd is object)
                {
                    // An empty or null source name is shown as the localized None, the same text
                    // BoundingItemClick maps back to null.
                    if (string.IsNullOrEmpty(bnd.Object))
                    {
                        m_BoundingSource.Text = Lang.GetText("None", "");
                    }
                    else
                    {
                        m_BoundingSource.Text = bnd.Object;
                    }

                    // Each side of the padding goes into its own box; writing them here raises the
                    // shared padding handler, which returns early while Updating is set.
                    var p = bnd.Padding;
                    m_BoundX0.Value = p.X0;
                    m_BoundX1.Value = p.X1;
                    m_BoundY1.Value = p.Y1;
                    m_BoundY0.Value = p.Y0;
                }
                else
                {
                    m_BoundingGroup.Visible = false;
                }
            }
            else
            {
                // With nothing selected only the tab is disabled; group visibility and control
                // values stay as the last object left them.
                m_Format.Enabled = false;
            }

            // EndUpdate comes before base.UpdateUI, so the base refresh runs outside this update
            // bracket.
            EndUpdate();
            base.UpdateUI();
        }

        /// <summary>
        /// Writes a vector's three components into three boxes without conversion; used for
        /// location and dimensions.
        /// </summary>
        private void SetFromVector(UIDragNumberBox txtX, UIDragNumberBox txtY, UIDragNumberBox txtZ, GraphicsVector v)
        {
            txtX.Value = v.X;
            txtY.Value = v.Y;
            txtZ.Value = v.Z;
        }

        /// <summary>
        /// Builds a vector from three boxes, taking each component from its box only when that box
        /// holds a valid value and otherwise keeping the component from current. For example,
        /// current (10, 20, 0) with X showing 15 and Y invalid gives (15, 20, 0).
        /// </summary>
        private GraphicsVector GetVector(GraphicsVector current, UIDragNumberBox txtX, UIDragNumberBox txtY, UIDragNumberBox txtZ)
        {
            var ret = current;
            if (txtX.IsValueValid)
            {
                ret.X = txtX.Value;
            }

            if (txtY.IsValueValid)
            {
                ret.Y = txtY.Value;
            }

            if (txtZ.IsValueValid)
            {
                ret.Z = txtZ.Value;
            }

            // When no box is valid the result has the same components as current.
            return ret;
        }

        /// <summary>
        /// Like GetVector, but valid box values are treated as degrees and turned into radians.
        /// Only valid components are converted; invalid ones keep their value from current, which
        /// is already in radians and must not be converted again. For example, X showing 90 gives
        /// about 1.5708 for X.
        /// </summary>
        private GraphicsVector GetVectorDegrees(GraphicsVector current, UIDragNumberBox txtX, UIDragNumberBox txtY, UIDragNumberBox txtZ)
        {
            var ret = GetVector(current, txtX, txtY, txtZ);
            if (txtX.IsValueValid) ret.X = GraphicsHelper.DegreesToRadians(ret.X);
            if (txtY.IsValueValid) ret.Y = GraphicsHelper.DegreesToRadians(ret.Y);
            if (txtZ.IsValueValid) ret.Z = GraphicsHelper.DegreesToRadians(ret.Z);
            return ret;
        }

        /// <summary>
        /// Inverse of GetVectorDegrees for display: stored radians become degrees in each box.
        /// </summary>
        private void SetFromVectorRadians(UIDragNumberBox txtX, UIDragNumberBox txtY, UIDragNumberBox txtZ, GraphicsVector v)
        {
            txtX.Value = GraphicsHelper.RadiansToDegrees(v.X);
            txtY.Value = GraphicsHelper.RadiansToDegrees(v.Y);
            txtZ.Value = GraphicsHelper.RadiansToDegrees(v.Z);
        }

        /// <summary>
        /// Handles value changes from all three location boxes. It acts only when not updating and
        /// only when the box that fired holds a valid value, then assigns the full vector built
        /// from all three boxes and calls CommitUndo, pairing with the BeginUndo from
        /// m_LocationX_BeginChange.
        /// </summary>
        private void m_LocationX_TextChanged(object sender, EventArgs e)
        {
            if (!Updating && ((UIDragNumberBox)sender).IsValueValid)
            {
                GraphicsObject firstObject = GetFirstObject();
                if (firstObject is object)
                {
                    // The current location is passed in so an invalid box in another axis keeps
                    // that axis unchanged.
                    firstObject.Location = GetVector(firstObject.Location, m_LocationX, m_LocationY, m_LocationZ);
                    // CommitUndo runs on every applied value, so a drag raises several commits
                    // after one BeginUndo.
                    CommitUndo();
                }
            }
        }

        /// <summary>
        /// Starts the undo step for a location edit when any of the three boxes begins a change; it
        /// is skipped while controls are being filled.
        /// </summary>
        private void m_LocationX_BeginChange(object sender, EventArgs e)
        {
            if (!Updating)
            {
                BeginUndo("Location", "Location", true);
            }
        }

        /// <summary>
        /// Starts the undo step for a dimensions edit from any of the three dimension boxes.
        /// </summary>
        private void m_DimensionsX_BeginChange(object sender, EventArgs e)
        {
            if (!Updating)
            {
                BeginUndo("Dimensions", "Dimensions", true);
            }
        }

        /// <summary>
        /// Starts the undo step for a radius edit from either radius box.
        /// </summary>
        private void m_RadiusX_BeginChange(object sender, EventArgs e)
        {
            if (!Updating)
            {
                BeginUndo("Radius", "Radius", true);
            }
        }

        /// <summary>
        /// Starts the undo step for rotation. It needs a selected object because it uses the
        /// BeginUndo overload taking an object and the property path Transform.Rotate; with nothing
        /// selected no step is started.
        /// </summary>
        private void m_RotateX_BeginChange(object sender, EventArgs e)
        {
            if (!Updating)
            {
                GraphicsObject firstObject = GetFirstObject();
                if (firstObject is object)
                {
                    BeginUndo("Rotate", firstObject, "Transform.Rotate");
                }
            }
        }

        /// <summary>
        /// Handles value changes from all three rotation boxes: converts the boxes from degrees to
        /// radians through GetVectorDegrees, assigns the result to the transform's Rotate and
        /// commits the undo step.
        /// </summary>
        private void m_RotateX_TextChanged(object sender, EventArgs e)
        {
            if (!Updating && ((UIDragNumberBox)sender).IsValueValid)
            {
                GraphicsObject firstObject = GetFirstObject();
                if (firstObject is object)
                {
                    // Passing the transform's current rotation keeps any axis whose box is invalid
                    // at its stored radian value.
                    firstObject.Transform.Rotate = GetVectorDegrees(firstObject.Transform.Rotate, m_RotateX, m_RotateY, m_RotateZ);
                    CommitUndo();
                }
            }
        }

        /// <summary>
        /// Handles value changes from all three dimension boxes, assigning the full vector built
        /// from them and committing the undo step begun in m_DimensionsX_BeginChange.
        /// </summary>
        private void m_DimensionsX_TextChanged(object sender, EventArgs e)
        {
            if (!Updating && ((UIDragNumberBox)sender).IsValueValid)
            {
                GraphicsObject firstObject = GetFirstObject();
                if (firstObject is object)
                {
                    firstObject.Dimensions = GetVector(firstObject.Dimensions, m_DimensionsX, m_DimensionsY, m_DimensionsZ);
                    CommitUndo();
                }
            }
        }

        /// <summary>
        /// Applies a gallery selection to the object's geometry type with one undo step, only when
        /// the type actually changes, then refreshes the whole tab.
        /// </summary>
        private void m_Geometry_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (!Updating)
            {
                GraphicsObject go = GetFirstObject();
                if (go is object)
                {
                    // The Tag holds a boxed GraphicsGeometryType; Convert.ToInt32 unboxes it to
                    // its integer value, which is cast back to the enum.
                    var gt = (GraphicsGeometryType)Convert.ToInt32(m_Geometry.SelectedItem.Tag);
                    // Re-selecting the current geometry records no undo step and makes no refresh.
                    if (go.Geometry.Type != gt)
                    {
                        AddUndo("Geometry", go, "Geometry.Type");
                        go.Geometry.Type = gt;
                        // The full refresh runs after the change, so the gallery caption and the
                        // other groups match the new geometry.
                        UpdateUI();
                    }
                }
            }
        }

        /// <summary>
        /// Sets both radii of a RadiusObjectBase to zero in a single undoable step; objects of
        /// other types are ignored.
        /// </summary>
        private void m_RadiusReset_Click(object sender, EventArgs e)
        {
            if (!Updating)
            {
                GraphicsObject go = GetFirstObject();
                if (go is RadiusObjectBase)
                {
                    var ro = (RadiusObjectBase)go;
                    // When the radius is already zero the click does nothing, so no empty undo
                    // step is recorded.
                    if (ro.Radius != GraphicsVector2.Zero)
                    {
                        AddUndo("RadiusReset", go);
                        ro.Radius = GraphicsVector2.Zero;
                        UpdateUI();
                    }
                }
            }
        }

        /// <summary>
        /// Handles value changes from both radius boxes for a RadiusObjectBase, writing only the
        /// side whose box fired and only when that box holds a valid value.
        /// </summary>
        private void m_RadiusX_TextChanged(object sender, EventArgs e)
        {
            if (!Updating)
            {
                GraphicsObject go = GetFirstObject();
                if (go is RadiusObjectBase)
                {
                    var ro = (RadiusObjectBase)go;
                    var t = (UIDragNumberBox)sender;
                    // The sender is compared by reference; any sender other than m_RadiusX is
                    // treated as the Y box.
                    if (t == m_RadiusX)
                    {
                        if (t.IsValueValid)
                        {
                            ro.RadiusX = t.Value;
                        }
                    }
                    else if (t.IsValueValid)
                    {
                        ro.RadiusY = t.Value;
                    }

                    // CommitUndo pairs with the BeginUndo from m_RadiusX_BeginChange and runs once
                    // per change event.
                    CommitUndo();
                }
            }
        }

        /// <summary>
        /// One handler for the ticker's type, direction and speed, applied only to a TickerObject.
        /// It picks the field by comparing the sender with the two combos; anything else, which
        /// includes the speed wrapper, goes to the speed branch. Each branch records an undo step
        /// only when the value actually changes.
        /// </summary>
        private void m_TickerDirection_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (!Updating)
            {
                GraphicsObject go = GetFirstObject();
                if (go is TickerObject)
                {
                    var t = (TickerObject)go;
                    // The cast to object makes this a reference comparison with the combo
                    // instance.
                    if (sender == (object)m_TickerDirection)
                    {
                        // The object's current direction is passed to the helper along with the
                        // combo, and the helper's result is cast back to GraphicsTickerDirection.
                        var de = (GraphicsTickerDirection)UIHelper.GetEnumFromCombo(m_TickerDirection, t.TickerDirection);
                        if (t.TickerDirection != de)
                        {
                            AddUndo("Ticker Direction", t, "Direction");
                            t.TickerDirection = de;
                        }
                    }
                    else if (sender == (object)m_TickerType)
                    {
                        // Same lookup for the ticker type, cast back to GraphicsTickerType.
                        var tt = (GraphicsTickerType)UIHelper.GetEnumFromCombo(m_TickerType, t.TickerType);
                        if (t.TickerType != tt)
                        {
                            AddUndo("Ticker Type", t, "Type");
                            t.TickerType = tt;
                        }
                    }
                    else
                    {
                        // Speed text that does not parse as a float, such as an empty entry, is
                        // ignored and leaves the speed unchanged.
                        float f = 0f;
                        if (float.TryParse(m_TickerSpeed.Value, out f))
                        {
                            // The comparison is exact, so selecting 2 when the speed is already 2
                            // records no undo step.
                            if (t.TickerSpeed != f)
                            {
                                AddUndo("Ticker Speed", t, "Speed");
                                t.TickerSpeed = f;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Applies the chosen size mode to an ImageObject, recording an undo step only when it
        /// differs from the current mode.
        /// </summary>
        private void m_ImageSize_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (!Updating)
            {
                GraphicsObject go = GetFirstObject();
                if (go is ImageObject)
                {
                    var io = (ImageObject)go;
                    var sm = (GraphicsBitmapSizeMode)UIHelper.GetEnumFromCombo2(m_ImageSize, io.SizeMode);
                    if (sm != io.SizeMode)
                    {
                        AddUndo("Image SizeMode", io, "SizeMode");
                        io.SizeMode = sm;
                    }
                }
            }
        }

        /// <summary>
        /// Applies the chosen compositing mode to any selected object, with an undo step only on an
        /// actual change.
        /// </summary>
        private void m_CompositingMode_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (!Updating)
            {
                GraphicsObject go = GetFirstObject();
                if (go is object)
                {
                    var cm = (GraphicsCompositingMode)UIHelper.GetEnumFromCombo2(m_CompositingMode, go.CompositingMode);
                    if (cm != go.CompositingMode)
                    {
                        AddUndo("CompositingMode", go, "CompositingMode");
                        go.CompositingMode = cm;
                    }
                }
            }
        }

        /// <summary>
        /// Lets the user pick a new bitmap for the selected ImageObject; it is reached from both
        /// the ribbon button and the context menu entry.
        /// </summary>
        private void m_ImageBrowse_Click(object sender, EventArgs e)
        {
            if (!Updating)
            {
                GraphicsObject go = GetFirstObject();
                if (go is ImageObject)
                {
                    var io = (ImageObject)go;
                    // The image's owning composition is passed on to BrowseBitmap along with the
                    // bitmap.
                    var om = io.OwnerComposition;
                    // BrowseBitmap receives the bitmap by ref and may replace it. The result is
                    // written back whether or not it changed, as one undo step.
                    using (CreateUndoXML("Image"))
                    {
                        var bmp = io.Bitmap;
                        UIGraphicsHelper.BrowseBitmap(om, ref bmp);
                        io.Bitmap = bmp;
                    }
                }
            }
        }

        /// <summary>
        /// Rebuilds the menu every time it opens, handing FillObjectMenu the menu and
        /// BoundingItemClick as its item handler.
        /// </summary>
        private void m_BoundingSource_DropDown(object sender, EventArgs e)
        {
            FillObjectMenu(m_BoundingSource, BoundingItemClick);
        }

        /// <summary>
        /// Sets the bounding source from a clicked menu item. Choosing the localized None clears
        /// the source to null; any other item stores its text as the object name. The change and
        /// the menu caption are wrapped in one undo block. Unlike the other handlers it does not
        /// check Updating.
        /// </summary>
        private void BoundingItemClick(object sender, EventArgs e)
        {
            var rb = (C1Ribbon.RibbonButton)sender;
            var go = GetFirstObject();
            if (go is object)
            {
                using (CreateUndoXML("Bounding"))
                {
                    // The item text is compared with the localized None, the same text UpdateUI
                    // shows for an empty source, so a None pick is stored as null rather than as
                    // that word.
                    if (rb.Text == Lang.GetText("None", ""))
                    {
                        go.Bounding.Object = null;
                    }
                    else
                    {
                        go.Bounding.Object = rb.Text;
                    }

                    // The caption is set to the chosen text inside the undo block, so the menu
                    // shows the new source right away without a full refresh.
                    m_BoundingSource.Text = rb.Text;
                }
            }
        }

        /// <summary>
        /// Handles value changes from all four padding boxes. It reads the object's current
        /// padding, replaces the one side matching the sender, assigns the padding back through the
        /// Padding setter and commits the undo step. An invalid value or a null Bounding changes
        /// nothing.
        /// </summary>
        private void m_BoundX0_ValueChanged(object sender, EventArgs e)
        {
            if (!Updating)
            {
                GraphicsObject go = GetFirstObject();
                if (go is object)
                {
                    var t = (UIDragNumberBox)sender;
                    if (t.IsValueValid)
                    {
                        var b = go.Bounding;
                        if (b is object)
                        {
                            // Only one side changes per event: padding (5, 5, 0, 0) with X1 set to
                            // 8 becomes (5, 8, 0, 0).
                            var p = b.Padding;
                            if (t == m_BoundX0)
                            {
                                p.X0 = t.Value;
                            }
                            else if (t == m_BoundX1)
                            {
                                p.X1 = t.Value;
                            }
                            else if (t == m_BoundY0)
                            {
                                p.Y0 = t.Value;
                            }
                            else if (t == m_BoundY1)
                            {
                                p.Y1 = t.Value;
                            }

                            // The whole padding is assigned back through the setter after the one
                            // side has been changed on the local copy read above.
                            b.Padding = p;
                            CommitUndo();
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Starts the undo step for a padding edit from any of the four boxes, using the object and
        /// the property path Bounding.Padding; with nothing selected no step is started.
        /// </summary>
        private void m_BoundX0_BeginChange(object sender, EventArgs e)
        {
            if (!Updating)
            {
                GraphicsObject go = GetFirstObject();
                if (go is object)
                {
                    BeginUndo("BoundingPadding", go, "Bounding.Padding");
                }
            }
        }
    }
}
