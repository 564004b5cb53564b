/*
 * Binds a ribbon tab of effect controls (skew and opacity sliders, reflection and shadow
 * galleries, flip check boxes, mask menu, crop and feather sliders) to the effects list and crop
 * properties of the first selected graphics object. The constructor assigns each control through a
 * property whose setter moves its event handlers onto the new control, fills the galleries with
 * preset effect properties kept in item tags, and renders one thumbnail per preset. UpdateUI reads
 * the object back into the controls between BeginUpdate and EndUpdate, and the value, selection
 * and check handlers test Updating before writing anything to the object. Edits go through
 * GetEffect, RemoveEffects, SetShadow and SetReflection, which all lock the object's
 * Effects.SyncRoot. Undo is recorded by AddUndo, on a slider's BeginChange or before a reset, or
 * inside a CreateUndoXML using scope.
 */
using C1.Win.C1Ribbon;
using GraphicsEngine;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Drawing;
using System.IO;
using System.Runtime.CompilerServices;

namespace TitleEditor
{
    /// <summary>
    /// Selection (GetFirstObject), undo recording, the Updating flag, color UI and object-menu
    /// filling all come from inherited members, since none of them is declared in this class.
    /// </summary>
    public class UIEffectsManager : UIManagerBase
    {
        /// <summary>
        /// Each control lives in a private backing field reached through the like-named virtual
        /// property below. The property setter, not the field, attaches the event handlers, so
        /// controls must be assigned through the property for events to reach this class.
        /// </summary>
        [AccessedThroughProperty("m_SkewX")]
        private UITrackTextBar _m_SkewX;

        [AccessedThroughProperty("m_SkewY")]
        private UITrackTextBar _m_SkewY;

        [AccessedThroughProperty("m_ReflectionGallery")]
        private RibbonGallery _m_ReflectionGallery;

        [AccessedThroughProperty("m_ShadowGallery")]
        private RibbonGallery _m_ShadowGallery;

        [AccessedThroughProperty("m_FlipVertical")]
        private RibbonCheckBox _m_FlipVertical;

        [AccessedThroughProperty("m_FlipHorizontal")]
        private RibbonCheckBox _m_FlipHorizontal;

        [AccessedThroughProperty("m_Mask")]
        private RibbonMenu _m_Mask;

        [AccessedThroughProperty("m_Opacity")]
        private UITrackTextBar _m_Opacity;

        [AccessedThroughProperty("m_CropX1")]
        private UITrackTextBar _m_CropX1;

        [AccessedThroughProperty("m_CropX0")]
        private UITrackTextBar _m_CropX0;

        [AccessedThroughProperty("m_CropY0")]
        private UITrackTextBar _m_CropY0;

        [AccessedThroughProperty("m_CropY1")]
        private UITrackTextBar _m_CropY1;

        [AccessedThroughProperty("m_CropFeather")]
        private UITrackTextBar _m_CropFeather;

        [AccessedThroughProperty("m_CropReset")]
        private RibbonButton _m_CropReset;

        [AccessedThroughProperty("m_SkewReset")]
        private RibbonButton _m_SkewReset;

        /// <summary>
        /// Enabled by UpdateUI only when a first selected object exists and is not a LayerObject.
        /// </summary>
        private RibbonTab m_Tab;

        /// <summary>
        /// Supplies the composition that owns the temporary preview rectangles and renders their
        /// gallery thumbnails.
        /// </summary>
        private GraphicsPreview m_Preview;

        private const float CROP_MAX = 100f;

        /// <summary>
        /// The setter detaches both handlers from the previous bar, if there is one, and attaches
        /// them to the new bar. Reassigning the same bar therefore removes and re-adds its handlers
        /// without doubling them. Synchronized makes the swap lock on this instance.
        /// </summary>
        public virtual UITrackTextBar m_SkewX
        {
            get
            {
                return _m_SkewX;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                UITrackTextBar.ValueChangedEventHandler valueChangedHandler = m_SkewX_ValueChanged;
                UITrackTextBar.BeginChangeEventHandler beginChangeHandler = m_SkewX_BeginChange;
                UITrackTextBar uITrackTextBar = _m_SkewX;
                if (uITrackTextBar != null)
                {
                    uITrackTextBar.ValueChanged -= valueChangedHandler;
                    uITrackTextBar.BeginChange -= beginChangeHandler;
                }

                _m_SkewX = value;
                uITrackTextBar = _m_SkewX;
                if (uITrackTextBar != null)
                {
                    uITrackTextBar.ValueChanged += valueChangedHandler;
                    uITrackTextBar.BeginChange += beginChangeHandler;
                }
            }
        }

        /// <summary>
        /// The Y bar is wired to the X bar's handlers; m_SkewX_ValueChanged reads both bars and
        /// rebuilds the whole angle, whichever bar moved.
        /// </summary>
        public virtual UITrackTextBar m_SkewY
        {
            get
            {
                return _m_SkewY;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                UITrackTextBar.ValueChangedEventHandler valueChangedHandler = m_SkewX_ValueChanged;
                UITrackTextBar.BeginChangeEventHandler beginChangeHandler = m_SkewX_BeginChange;
                UITrackTextBar uITrackTextBar = _m_SkewY;
                if (uITrackTextBar != null)
                {
                    uITrackTextBar.ValueChanged -= valueChangedHandler;
                    uITrackTextBar.BeginChange -= beginChangeHandler;
                }

                _m_SkewY = value;
                uITrackTextBar = _m_SkewY;
                if (uITrackTextBar != null)
                {
                    uITrackTextBar.ValueChanged += valueChangedHandler;
                    uITrackTextBar.BeginChange += beginChangeHandler;
                }
            }
        }

        public virtual RibbonGallery m_ReflectionGallery
        {
            get
            {
                return _m_ReflectionGallery;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler selectedIndexChangedHandler = m_ReflectionGallery_SelectedIndexChanged;
                RibbonGallery ribbonGallery = _m_ReflectionGallery;
                if (ribbonGallery != null)
                {
                    ribbonGallery.SelectedIndexChanged -= selectedIndexChangedHandler;
                }

                _m_ReflectionGallery = value;
                ribbonGallery = _m_ReflectionGallery;
                if (ribbonGallery != null)
                {
                    ribbonGallery.SelectedIndexChanged += selectedIndexChangedHandler;
                }
            }
        }

        /// <summary>
        /// Besides selection changes, DropDown is hooked so recent colors are refreshed each time
        /// the shadow list opens.
        /// </summary>
        public virtual RibbonGallery m_ShadowGallery
        {
            get
            {
                return _m_ShadowGallery;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler selectedIndexChangedHandler = m_ShadowGallery_SelectedIndexChanged;
                EventHandler dropDownHandler = m_ShadowGallery_DropDown;
                RibbonGallery ribbonGallery = _m_ShadowGallery;
                if (ribbonGallery != null)
                {
                    ribbonGallery.SelectedIndexChanged -= selectedIndexChangedHandler;
                    ribbonGallery.DropDown -= dropDownHandler;
                }

                _m_ShadowGallery = value;
                ribbonGallery = _m_ShadowGallery;
                if (ribbonGallery != null)
                {
                    ribbonGallery.SelectedIndexChanged += selectedIndexChangedHandler;
                    ribbonGallery.DropDown += dropDownHandler;
                }
            }
        }

        public virtual RibbonCheckBox m_FlipVertical
        {
            get
            {
                return _m_FlipVertical;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler checkedChangedHandler = m_FlipVertical_CheckedChanged;
                RibbonCheckBox ribbonCheckBox = _m_FlipVertical;
                if (ribbonCheckBox != null)
                {
                    ribbonCheckBox.CheckedChanged -= checkedChangedHandler;
                }

                _m_FlipVertical = value;
                ribbonCheckBox = _m_FlipVertical;
                if (ribbonCheckBox != null)
                {
                    ribbonCheckBox.CheckedChanged += checkedChangedHandler;
                }
            }
        }

        /// <summary>
        /// Shares the vertical box's handler, which tells the two boxes apart by comparing sender
        /// with m_FlipHorizontal.
        /// </summary>
        public virtual RibbonCheckBox m_FlipHorizontal
        {
            get
            {
                return _m_FlipHorizontal;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler checkedChangedHandler = m_FlipVertical_CheckedChanged;
                RibbonCheckBox ribbonCheckBox = _m_FlipHorizontal;
                if (ribbonCheckBox != null)
                {
                    ribbonCheckBox.CheckedChanged -= checkedChangedHandler;
                }

                _m_FlipHorizontal = value;
                ribbonCheckBox = _m_FlipHorizontal;
                if (ribbonCheckBox != null)
                {
                    ribbonCheckBox.CheckedChanged += checkedChangedHandler;
                }
            }
        }

        /// <summary>
        /// Only DropDown is hooked here; the click handler for the menu items is attached when
        /// m_Mask_DropDown fills the menu.
        /// </summary>
        public virtual RibbonMenu m_Mask
        {
            get
            {
                return _m_Mask;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler dropDownHandler = m_Mask_DropDown;
                RibbonMenu ribbonMenu = _m_Mask;
                if (ribbonMenu != null)
                {
                    ribbonMenu.DropDown -= dropDownHandler;
                }

                _m_Mask = value;
                ribbonMenu = _m_Mask;
                if (ribbonMenu != null)
                {
                    ribbonMenu.DropDown += dropDownHandler;
                }
            }
        }

        public virtual UITrackTextBar m_Opacity
        {
            get
            {
                return _m_Opacity;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                UITrackTextBar.ValueChangedEventHandler valueChangedHandler = m_Opacity_ValueChanged;
                UITrackTextBar.BeginChangeEventHandler beginChangeHandler = m_Opacity_BeginChange;
                UITrackTextBar uITrackTextBar = _m_Opacity;
                if (uITrackTextBar != null)
                {
                    uITrackTextBar.ValueChanged -= valueChangedHandler;
                    uITrackTextBar.BeginChange -= beginChangeHandler;
                }

                _m_Opacity = value;
                uITrackTextBar = _m_Opacity;
                if (uITrackTextBar != null)
                {
                    uITrackTextBar.ValueChanged += valueChangedHandler;
                    uITrackTextBar.BeginChange += beginChangeHandler;
                }
            }
        }

        /// <summary>
        /// All four crop edges and the feather bar share the X0 handlers. m_CropX0_ValueChanged
        /// picks the edge by comparing the sender with each crop property in turn.
        /// </summary>
        public virtual UITrackTextBar m_CropX1
        {
            get
            {
                return _m_CropX1;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                UITrackTextBar.ValueChangedEventHandler valueChangedHandler = m_CropX0_ValueChanged;
                UITrackTextBar.BeginChangeEventHandler beginChangeHandler = m_CropX0_BeginChange;
                UITrackTextBar uITrackTextBar = _m_CropX1;
                if (uITrackTextBar != null)
                {
                    uITrackTextBar.ValueChanged -= valueChangedHandler;
                    uITrackTextBar.BeginChange -= beginChangeHandler;
                }

                _m_CropX1 = value;
                uITrackTextBar = _m_CropX1;
                if (uITrackTextBar != null)
                {
                    uITrackTextBar.ValueChanged += valueChangedHandler;
                    uITrackTextBar.BeginChange += beginChangeHandler;
                }
            }
        }

        public virtual UITrackTextBar m_CropX0
        {
            get
            {
                return _m_CropX0;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                UITrackTextBar.ValueChangedEventHandler valueChangedHandler = m_CropX0_ValueChanged;
                UITrackTextBar.BeginChangeEventHandler beginChangeHandler = m_CropX0_BeginChange;
                UITrackTextBar uITrackTextBar = _m_CropX0;
                if (uITrackTextBar != null)
                {
                    uITrackTextBar.ValueChanged -= valueChangedHandler;
                    uITrackTextBar.BeginChange -= beginChangeHandler;
                }

                _m_CropX0 = value;
                uITrackTextBar = _m_CropX0;
                if (uITrackTextBar != null)
                {
                    uITrackTextBar.ValueChanged += valueChangedHandler;
                    uITrackTextBar.BeginChange += beginChangeHandler;
                }
            }
        }

        public virtual UITrackTextBar m_CropY0
        {
            get
            {
                return _m_CropY0;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                UITrackTextBar.ValueChangedEventHandler valueChangedHandler = m_CropX0_ValueChanged;
                UITrackTextBar.BeginChangeEventHandler beginChangeHandler = m_CropX0_BeginChange;
                UITrackTextBar uITrackTextBar = _m_CropY0;
                if (uITrackTextBar != null)
                {
                    uITrackTextBar.ValueChanged -= valueChangedHandler;
                    uITrackTextBar.BeginChange -= beginChangeHandler;
                }

                _m_CropY0 = value;
                uITrackTextBar = _m_CropY0;
                if (uITrackTextBar != null)
                {
                    uITrackTextBar.ValueChanged += valueChangedHandler;
                    uITrackTextBar.BeginChange += beginChangeHandler;
                }
            }
        }

        public virtual UITrackTextBar m_CropY1
        {
            get
            {
                return _m_CropY1;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                UITrackTextBar.ValueChangedEventHandler valueChangedHandler = m_CropX0_ValueChanged;
                UITrackTextBar.BeginChangeEventHandler beginChangeHandler = m_CropX0_BeginChange;
                UITrackTextBar uITrackTextBar = _m_CropY1;
                if (uITrackTextBar != null)
                {
                    uITrackTextBar.ValueChanged -= valueChangedHandler;
                    uITrackTextBar.BeginChange -= beginChangeHandler;
                }

                _m_CropY1 = value;
                uITrackTextBar = _m_CropY1;
                if (uITrackTextBar != null)
                {
                    uITrackTextBar.ValueChanged += valueChangedHandler;
                    uITrackTextBar.BeginChange += beginChangeHandler;
                }
            }
        }

        /// <summary>
        /// Feather also routes to m_CropX0_ValueChanged, where it matches none of the edge bars and
        /// falls through to the branch that writes crop.Feather instead of crop.Range.
        /// </summary>
        public virtual UITrackTextBar m_CropFeather
        {
            get
            {
                return _m_CropFeather;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                UITrackTextBar.ValueChangedEventHandler valueChangedHandler = m_CropX0_ValueChanged;
                UITrackTextBar.BeginChangeEventHandler beginChangeHandler = m_CropX0_BeginChange;
                UITrackTextBar uITrackTextBar = _m_CropFeather;
                if (uITrackTextBar != null)
                {
                    uITrackTextBar.ValueChanged -= valueChangedHandler;
                    uITrackTextBar.BeginChange -= beginChangeHandler;
                }

                _m_CropFeather = value;
                uITrackTextBar = _m_CropFeather;
                if (uITrackTextBar != null)
                {
                    uITrackTextBar.ValueChanged += valueChangedHandler;
                    uITrackTextBar.BeginChange += beginChangeHandler;
                }
            }
        }

        public virtual RibbonButton m_CropReset
        {
            get
            {
                return _m_CropReset;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler clickHandler = m_CropReset_Click;
                RibbonButton ribbonButton = _m_CropReset;
                if (ribbonButton != null)
                {
                    ribbonButton.Click -= clickHandler;
                }

                _m_CropReset = value;
                ribbonButton = _m_CropReset;
                if (ribbonButton != null)
                {
                    ribbonButton.Click += clickHandler;
                }
            }
        }

        public virtual RibbonButton m_SkewReset
        {
            get
            {
                return _m_SkewReset;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler clickHandler = m_SkewReset_Click;
                RibbonButton ribbonButton = _m_SkewReset;
                if (ribbonButton != null)
                {
                    ribbonButton.Click -= clickHandler;
                }

                _m_SkewReset = value;
                ribbonButton = _m_SkewReset;
                if (ribbonButton != null)
                {
                    ribbonButton.Click += clickHandler;
                }
            }
        }

        /// <summary>
        /// The skew and opacity hosts must hold a UITrackTextBar as their Control, because they are
        /// cast directly. crop must hold at least four bars in the order X0, X1, Y0, Y1. Each
        /// control is assigned through its property, so its handlers attach at that moment.
        /// </summary>
        public UIEffectsManager(GraphicsPreview p, RibbonTab t, UITrackBarControlHost skewX, UITrackBarControlHost skewY, RibbonGallery mnuref, RibbonGallery shgal, RibbonCheckBox flipVertical, RibbonCheckBox flipHorizontal, RibbonMenu msk, UITrackBarControlHost opacity, UITrackTextBar[] crop, UITrackTextBar cropFeather, RibbonButton cropReset, RibbonButton skewReset)
        {
            m_Preview = p;
            m_Tab = t;
            m_SkewX = (UITrackTextBar)skewX.Control;
            m_SkewY = (UITrackTextBar)skewY.Control;
            m_Opacity = (UITrackTextBar)opacity.Control;
            ConfigureTrackbar("X", m_SkewX, -45f, 45f);
            ConfigureTrackbar("Y", m_SkewY, -45f, 45f);
            ConfigureTrackbar("", m_Opacity, 0f, 100f, 0);
            m_SkewReset = skewReset;
            m_CropReset = cropReset;
            m_ReflectionGallery = mnuref;
            // Gallery items are cleared and refilled here. Each item's Tag holds the
            // GraphicsEffectProperties that UpdateUI later matches against the object's effects.
            m_ReflectionGallery.Items.Clear();
            AddReflectionOption(Lang.GetText("None"), 0f);
            AddReflectionOption(Lang.GetText("Small"), 0.25f);
            AddReflectionOption(Lang.GetText("Half"), 0.5f);
            AddReflectionOption(Lang.GetText("Full"), 1f);
            m_ShadowGallery = shgal;
            m_ShadowGallery.Items.Clear();
            // Shadow presets differ only in offset and blur. The black color set by
            // AddShadowOption is replaced by the picked color when a preset is applied. None has
            // zero offset and zero blur, which SetShadow treats as no shadow.
            AddShadowOption(Lang.GetText("None"), GraphicsVector2.Zero, 0f);
            AddShadowOption(Lang.GetText("GlowSmall"), new GraphicsVector2(0f, 0f), 3f);
            AddShadowOption(Lang.GetText("GlowMedium"), new GraphicsVector2(0f, 0f), 5f);
            AddShadowOption(Lang.GetText("GlowLarge"), new GraphicsVector2(0f, 0f), 9f);
            AddShadowOption(Lang.GetText("BottomRightSharp"), new GraphicsVector2(5f, 5f), 0f);
            AddShadowOption(Lang.GetText("BottomRightSmooth"), new GraphicsVector2(5f, 5f), 3f);
            AddShadowOption(Lang.GetText("BottomLeftSharp"), new GraphicsVector2(-5f, 5f), 0f);
            AddShadowOption(Lang.GetText("BottomLeftSmooth"), new GraphicsVector2(-5f, 5f), 3f);
            AddShadowOption(Lang.GetText("BottomSharp"), new GraphicsVector2(0f, 5f), 0f);
            AddShadowOption(Lang.GetText("BottomSmooth"), new GraphicsVector2(0f, 5f), 3f);
            AddShadowOption(Lang.GetText("TopSharp"), new GraphicsVector2(0f, -5f), 0f);
            AddShadowOption(Lang.GetText("TopSmooth"), new GraphicsVector2(0f, -5f), 3f);
            // Must run after both galleries are filled, because it renders one thumbnail per
            // existing item.
            CreatePreviews();
            // The color picker is appended to the shadow gallery's menu items. The SetColor
            // override below sends a chosen color to the shadow.
            CreateColorPicker(m_ShadowGallery.MenuItems);
            m_FlipVertical = flipVertical;
            m_FlipHorizontal = flipHorizontal;
            m_Mask = msk;
            // Fixed array order: index 0 is X0, 1 is X1, 2 is Y0, 3 is Y1.
            m_CropX0 = crop[0];
            m_CropX1 = crop[1];
            m_CropY0 = crop[2];
            m_CropY1 = crop[3];
            m_CropFeather = cropFeather;
            // Crop bars run 0 to 100 as percentages of a 0 to 1 range. The feather bar has the
            // same range, but its value is stored unscaled.
            ConfigureTrackbar("X0", m_CropX0, 0f, 100f, 20);
            ConfigureTrackbar("X1", m_CropX1, 0f, 100f, 20);
            ConfigureTrackbar("Y0", m_CropY0, 0f, 100f, 20);
            ConfigureTrackbar("Y1", m_CropY1, 0f, 100f, 20);
            ConfigureTrackbar(Lang.GetText("Feather"), m_CropFeather, 0f, 100f, 50);
            // Loads the current selection into the newly configured controls.
            UpdateUI();
        }

        /// <summary>
        /// Only recolors a shadow effect that already exists; it never adds one when the object has
        /// none.
        /// </summary>
        protected override void SetColor(ColorF c, bool undo)
        {
            UpdateShadow(c);
        }

        /// <summary>
        /// Starts from default properties and builds a Reflection/Finish preset in which only Depth
        /// varies. SetReflection treats Depth 0 as no reflection.
        /// </summary>
        private void AddReflectionOption(string szName, float depth)
        {
            GraphicsEffectProperties eP = GraphicsEffectProperties.Defaults();
            eP.Depth = depth;
            eP.Type = GraphicsEffectType.Reflection;
            eP.Mode = GraphicsEffectMode.Finish;
            AddEffectOption(m_ReflectionGallery, szName, eP);
        }

        /// <summary>
        /// Shadow presets use Type Shadow with Mode Shadow, the pair that GetEffect and
        /// RemoveEffects search for when shadows are updated.
        /// </summary>
        private void AddShadowOption(string szName, GraphicsVector2 offset, float blur)
        {
            GraphicsEffectProperties eP = GraphicsEffectProperties.Defaults();
            eP.Offset = offset;
            eP.BlurAmount = blur;
            eP.Type = GraphicsEffectType.Shadow;
            eP.Mode = GraphicsEffectMode.Shadow;
            eP.Color = ColorF.Black;
            AddEffectOption(m_ShadowGallery, szName, eP);
        }

        /// <summary>
        /// The preset is stored in the item's Tag. Every reader unboxes it back and substitutes
        /// default properties when Tag is null.
        /// </summary>
        private void AddEffectOption(RibbonGallery g, string szName, GraphicsEffectProperties e)
        {
            RibbonGalleryItem ribbonGalleryItem = g.Items.Add(szName);
            ribbonGalleryItem.Tag = e;
        }

        /// <summary>
        /// For each gallery item, builds a throwaway rectangle in the preview composition, applies
        /// that item's preset to it, renders it through GetThumbnail and stores the result as the
        /// item's large image. Each rectangle is disposed after its thumbnail is taken.
        /// </summary>
        private void CreatePreviews()
        {
            m_ShadowGallery.ItemSize = new Size(128, 128);
            foreach (RibbonGalleryItem ribbonGalleryItem in m_ShadowGallery.Items)
            {
                using (RectangleObject rectangleObject = new RectangleObject(m_Preview.Composition))
                {
                    Size size = new Size(64, 36);
                    rectangleObject.Dimensions = new GraphicsVector(size.Width, size.Height, 0f);
                    object tag = ribbonGalleryItem.Tag;
                    SetShadow(rectangleObject, tag == null ? default(GraphicsEffectProperties) : ((GraphicsEffectProperties)tag));
                    using (Stream stream = m_Preview.GetThumbnail(rectangleObject))
                    {
                        using (Image image = Image.FromStream(stream))
                        {
                            // The decoded image is copied into a new Bitmap before the stream and
                            // the image are disposed. An Image from Image.FromStream needs its
                            // stream to stay open, but the copy does not.
                            ribbonGalleryItem.LargeImage = new Bitmap(image);
                        }
                    }
                }
            }

            m_ReflectionGallery.ItemSize = new Size(128, 128);
            foreach (RibbonGalleryItem ribbonGalleryItem in m_ReflectionGallery.Items)
            {
                using (RectangleObject rectangleObject3 = new RectangleObject(m_Preview.Composition))
                {
                    rectangleObject3.Fill.Type = GraphicsBrushType.LinearGradient;
                    rectangleObject3.Fill.GradientAngle = 45f;
                    rectangleObject3.Fill.Stops.Clear();
                    GraphicsGradientStop graphicsGradientStop = new GraphicsGradientStop();
                    graphicsGradientStop.Position = 0f;
                    graphicsGradientStop.Color = ColorF.Red;
                    rectangleObject3.Fill.Stops.Add(graphicsGradientStop);
                    graphicsGradientStop = new GraphicsGradientStop();
                    graphicsGradientStop.Position = 1f;
                    graphicsGradientStop.Color = ColorF.Yellow;
                    rectangleObject3.Fill.Stops.Add(graphicsGradientStop);
                    Size size = new Size(48, 27);
                    rectangleObject3.Dimensions = new GraphicsVector(size.Width, size.Height, 0f);
                    object tag = ribbonGalleryItem.Tag;
                    SetReflection(rectangleObject3, tag == null ? default(GraphicsEffectProperties) : ((GraphicsEffectProperties)tag));
                    using (Stream stream = m_Preview.GetThumbnail(rectangleObject3))
                    {
                        using (Image image = Image.FromStream(stream))
                        {
                            ribbonGalleryItem.LargeImage = new Bitmap(image);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// The float bounds are rounded to int, so -45f gives -45. Maximum is set before Minimum. w
        /// is the title label's width: 20 by default, 0 for opacity, 50 for feather.
        /// </summary>
        private void ConfigureTrackbar(string name, UITrackTextBar s, float min = -45f, float max = 45f, int w = 20)
        {
            s.Label = name;
            s.BackColor = Color.Transparent;
            s.tbValue.BackColor = Color.FromArgb(250, 250, 250);
            s.Maximum = (int)Math.Round(max);
            s.Minimum = (int)Math.Round(min);
            s.lblTitle.Width = w;
        }

        /// <summary>
        /// Returns the matching effect nearest the end of the list and deletes every earlier match,
        /// so afterwards the object holds at most one effect of that type and mode. The loop runs
        /// backwards so that a removal never shifts an index still to be visited. Example: [Shadow
        /// A, Rotate B, Shadow C] searched for Shadow keeps C at i=2, skips B, and removes A,
        /// leaving [Rotate B, Shadow C]. A null object returns null.
        /// </summary>
        private GraphicsEffect GetEffect(GraphicsObject o, GraphicsEffectType t, GraphicsEffectMode m)
        {
            GraphicsEffect result = null;
            if (o != null)
            {
                // Callers often already hold this same SyncRoot; C# lock is reentrant on one
                // thread, so the nested lock does not block.
                lock (o.Effects.SyncRoot)
                {
                    for (int i = o.Effects.Count - 1; i >= 0; i--)
                    {
                        GraphicsEffect graphicsEffect = (GraphicsEffect)o.Effects[i];
                        if (graphicsEffect.Type == t && graphicsEffect.Mode == m)
                        {
                            if (result == null)
                            {
                                result = graphicsEffect;
                            }
                            else
                            {
                                o.Effects.Remove(graphicsEffect);
                            }
                        }
                    }
                }
            }

            return result;
        }

        /// <summary>
        /// Removes every effect whose Type and Mode both match, walking backwards as GetEffect
        /// does. A null object does nothing.
        /// </summary>
        private void RemoveEffects(GraphicsObject o, GraphicsEffectType t, GraphicsEffectMode m)
        {
            if (o != null)
            {
                lock (o.Effects.SyncRoot)
                {
                    for (int i = o.Effects.Count - 1; i >= 0; i--)
                    {
                        GraphicsEffect graphicsEffect = (GraphicsEffect)o.Effects[i];
                        if (graphicsEffect.Type == t && graphicsEffect.Mode == m)
                        {
                            o.Effects.Remove(graphicsEffect);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Matches only on the Type and Mode held in the properties; Depth, Offset and the other
        /// fields play no part.
        /// </summary>
        private GraphicsEffect GetEffect(GraphicsObject o, GraphicsEffectProperties p)
        {
            return GetEffect(o, p.Type, p.Mode);
        }

        /// <summary>
        /// Writes the first selected object's state into every control. When there is no object, or
        /// it is a LayerObject, the whole tab is disabled and the control values are left as they
        /// were.
        /// </summary>
        protected override void UpdateUI()
        {
            BeginUpdate();
            GraphicsObject firstObject = GetFirstObject();
            if (firstObject != null && !(firstObject is LayerObject))
            {
                m_Tab.Enabled = true;
                // Reading through GetEffect also prunes any duplicate rotate effects on the
                // object.
                GraphicsEffect effect = GetEffect(firstObject, GraphicsEffectType.Rotate, GraphicsEffectMode.Replace);
                if (effect != null)
                {
                    // Angles are rounded to whole degrees, so 12.6 shows as 13. With no rotate
                    // effect both bars show 0.
                    m_SkewX.Value = (int)Math.Round(effect.Angle.X);
                    m_SkewY.Value = (int)Math.Round(effect.Angle.Y);
                }
                else
                {
                    m_SkewX.Value = 0;
                    m_SkewY.Value = 0;
                }

                // Opacity is stored as 0 to 1 and shown as 0 to 100, so 0.25 shows as 25.
                m_Opacity.Maximum = 100;
                m_Opacity.Value = (int)Math.Round(firstObject.Opacity * 100f);
                effect = GetEffect(firstObject, GraphicsEffectType.Reflection, GraphicsEffectMode.Finish);
                GraphicsEffectProperties graphicsEffectProperties = GraphicsEffectProperties.Defaults();
                if (effect != null)
                {
                    graphicsEffectProperties = effect.ToProperties();
                }
                else
                {
                    // With no reflection effect, Depth is forced to 0 so that the None preset is
                    // the one selected.
                    graphicsEffectProperties.Depth = 0f;
                }

                // Presets are compared by exact float equality on Depth. If no preset matches,
                // SelectedIndex stays as it was, and the text then comes from whatever item is
                // still selected.
                for (int i = 0; i < m_ReflectionGallery.Items.Count; i++)
                {
                    object tag = m_ReflectionGallery.Items[i].Tag;
                    if ((tag == null ? default(GraphicsEffectProperties) : ((GraphicsEffectProperties)tag)).Depth == graphicsEffectProperties.Depth)
                    {
                        m_ReflectionGallery.SelectedIndex = i;
                        break;
                    }
                }

                if (m_ReflectionGallery.SelectedItem != null)
                {
                    m_ReflectionGallery.Text = m_ReflectionGallery.SelectedItem.Text;
                }
                else
                {
                    m_ReflectionGallery.Text = Lang.GetText("None");
                }

                // Shadow presets are matched on Offset and BlurAmount only. Color is not part of a
                // preset and goes to the color UI instead.
                effect = GetEffect(firstObject, GraphicsEffectType.Shadow, GraphicsEffectMode.Shadow);
                graphicsEffectProperties = GraphicsEffectProperties.Defaults();
                if (effect != null)
                {
                    graphicsEffectProperties = effect.ToProperties();
                }

                for (int j = 0; j < m_ShadowGallery.Items.Count; j++)
                {
                    object tag2 = m_ShadowGallery.Items[j].Tag;
                    GraphicsEffectProperties graphicsEffectProperties2 = tag2 == null ? default(GraphicsEffectProperties) : ((GraphicsEffectProperties)tag2);
                    if (graphicsEffectProperties2.Offset == graphicsEffectProperties.Offset && graphicsEffectProperties2.BlurAmount == graphicsEffectProperties.BlurAmount)
                    {
                        m_ShadowGallery.SelectedIndex = j;
                        break;
                    }
                }

                // When the object has no shadow, the color shown is the one from default
                // properties.
                SetColorUI(graphicsEffectProperties.Color);
                if (m_ShadowGallery.SelectedItem != null)
                {
                    m_ShadowGallery.Text = m_ShadowGallery.SelectedItem.Text;
                }
                else
                {
                    m_ShadowGallery.Text = Lang.GetText("None");
                }

                // Flip state is shown by the presence of a FlipVertical/Replace effect alone; the
                // effect holds no value of its own.
                effect = GetEffect(firstObject, GraphicsEffectType.FlipVertical, GraphicsEffectMode.Replace);
                if (effect != null)
                {
                    m_FlipVertical.Checked = true;
                }
                else
                {
                    m_FlipVertical.Checked = false;
                }

                effect = GetEffect(firstObject, GraphicsEffectType.FlipHorizontal, GraphicsEffectMode.Replace);
                if (effect != null)
                {
                    m_FlipHorizontal.Checked = true;
                }
                else
                {
                    m_FlipHorizontal.Checked = false;
                }

                // The stored mask name is passed through Lang.GetText for display. MaskItemClick
                // stores the clicked button's text as that name.
                if (string.IsNullOrEmpty(firstObject.Mask.Object))
                {
                    m_Mask.Text = Lang.GetText("None");
                }
                else
                {
                    m_Mask.Text = Lang.GetText(firstObject.Mask.Object);
                }

                // A null StaticValue falls back to a default range. Edges are stored as 0 to 1 and
                // shown as percentages, so X0 of 0.2 shows as 20. Feather is shown as its unscaled
                // X0, matching how m_CropX0_ValueChanged writes the same value to all four sides.
                GraphicsCrop crop = firstObject.Crop;
                object staticValue = crop.GetProperty("Range").StaticValue;
                GraphicsRange graphicsRange = staticValue == null ? default(GraphicsRange) : ((GraphicsRange)staticValue);
                object staticValue2 = crop.GetProperty("Feather").StaticValue;
                GraphicsRange graphicsRange2 = staticValue2 == null ? default(GraphicsRange) : ((GraphicsRange)staticValue2);
                m_CropX0.Value = (int)Math.Round(graphicsRange.X0 * 100f);
                m_CropX1.Value = (int)Math.Round(graphicsRange.X1 * 100f);
                m_CropY0.Value = (int)Math.Round(graphicsRange.Y0 * 100f);
                m_CropY1.Value = (int)Math.Round(graphicsRange.Y1 * 100f);
                m_CropFeather.Value = (int)Math.Round(graphicsRange2.X0);
            }
            else
            {
                m_Tab.Enabled = false;
            }

            EndUpdate();
        }

        /// <summary>
        /// Converts the 0 to 100 bar value to object opacity, so 75 becomes 0.75.
        /// </summary>
        private void m_Opacity_ValueChanged(object sender, EventArgs e)
        {
            if (!Updating)
            {
                GraphicsObject firstObject = GetFirstObject();
                if (firstObject != null)
                {
                    firstObject.Opacity = (float)((double)m_Opacity.Value / 100.0);
                }
            }
        }

        /// <summary>
        /// Undo is recorded once when the change begins, not on each value change.
        /// </summary>
        private void m_Opacity_BeginChange(object sender, EventArgs e)
        {
            AddUndo("Opacity");
        }

        /// <summary>
        /// Records undo and zeroes the angle only when a rotate effect exists and its angle is not
        /// zero, so a click with nothing to reset adds no undo step. The effect stays in the list
        /// with a zero angle; the slider handler, by contrast, removes it. UpdateUI then shows both
        /// bars at 0.
        /// </summary>
        private void m_SkewReset_Click(object sender, EventArgs e)
        {
            GraphicsObject firstObject = GetFirstObject();
            if (firstObject != null)
            {
                GraphicsEffectProperties eP = GraphicsEffectProperties.Defaults();
                eP.Type = GraphicsEffectType.Rotate;
                eP.Mode = GraphicsEffectMode.Replace;
                GraphicsEffect effect = GetEffect(firstObject, eP);
                if (effect != null && effect.Angle != new GraphicsVector2(0f, 0f))
                {
                    AddUndo("SkewReset");
                    effect.Angle = new GraphicsVector2(0f, 0f);
                    UpdateUI();
                }
            }
        }

        /// <summary>
        /// Serves both skew bars and rebuilds the angle from both current values, whichever bar
        /// moved. An angle of (0,0) removes the rotate effect. Any other angle updates the existing
        /// effect or inserts a new one at the front of the list. Example: X at 10 and Y at 0 give
        /// angle (10,0), so the effect is kept.
        /// </summary>
        private void m_SkewX_ValueChanged(object sender, EventArgs e)
        {
            if (!Updating)
            {
                GraphicsObject firstObject = GetFirstObject();
                if (firstObject != null)
                {
                    // Holding the lock across lookup, insert and update keeps the whole edit under
                    // one lock on the object's effects.
                    lock (firstObject.Effects.SyncRoot)
                    {
                        GraphicsEffectProperties graphicsEffectProperties = GraphicsEffectProperties.Defaults();
                        graphicsEffectProperties.Type = GraphicsEffectType.Rotate;
                        graphicsEffectProperties.Mode = GraphicsEffectMode.Replace;
                        graphicsEffectProperties.Angle = new GraphicsVector2(m_SkewX.Value, m_SkewY.Value);
                        GraphicsEffect effect = GetEffect(firstObject, graphicsEffectProperties);
                        if (graphicsEffectProperties.Angle.X == 0f && graphicsEffectProperties.Angle.Y == 0f)
                        {
                            if (effect != null)
                            {
                                firstObject.Effects.Remove(effect);
                            }
                        }
                        else
                        {
                            if (effect == null)
                            {
                                // A new effect belongs to the object's owner composition and goes
                                // to index 0. Its type, mode and angle are filled by
                                // FromProperties just after.
                                effect = new GraphicsEffect(firstObject.OwnerComposition);
                                firstObject.Effects.Insert(0, effect);
                            }

                            effect.FromProperties(graphicsEffectProperties);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Shared BeginChange for both skew bars; the undo entry is named Skew whichever bar starts
        /// the drag.
        /// </summary>
        private void m_SkewX_BeginChange(object sender, EventArgs e)
        {
            AddUndo("Skew");
        }

        /// <summary>
        /// Applies the selected reflection preset inside a CreateUndoXML scope, which is disposed
        /// when the using block ends. The gallery text is set to the chosen preset's name.
        /// </summary>
        private void m_ReflectionGallery_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (!Updating)
            {
                GraphicsObject firstObject = GetFirstObject();
                if (firstObject != null)
                {
                    using (CreateUndoXML("Reflection"))
                    {
                        RibbonGalleryItem selectedItem = m_ReflectionGallery.SelectedItem;
                        object tag = selectedItem.Tag;
                        GraphicsEffectProperties eP = tag == null ? default(GraphicsEffectProperties) : ((GraphicsEffectProperties)tag);
                        SetReflection(firstObject, eP);
                        m_ReflectionGallery.Text = selectedItem.Text;
                    }
                }
            }
        }

        /// <summary>
        /// Depth 0 deletes the reflection effect. Any other depth updates the existing effect or
        /// appends a new one at the end of the list; shadow, skew and flip effects go to index 0
        /// instead. Used both for the selected object and for the preview rectangles.
        /// </summary>
        private void SetReflection(GraphicsObject o, GraphicsEffectProperties d)
        {
            GraphicsEffect graphicsEffect = GetEffect(o, d);
            lock (o.Effects.SyncRoot)
            {
                if (d.Depth == 0f)
                {
                    if (graphicsEffect != null)
                    {
                        o.Effects.Remove(graphicsEffect);
                    }
                }
                else
                {
                    if (graphicsEffect == null)
                    {
                        graphicsEffect = new GraphicsEffect(o.OwnerComposition);
                        o.Effects.Add(graphicsEffect);
                    }

                    graphicsEffect.FromProperties(d);
                }
            }
        }

        /// <summary>
        /// Reapplies the selected shadow preset using the color currently shown in the color UI.
        /// </summary>
        private void m_ShadowGallery_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (!Updating)
            {
                using (CreateUndoXML("Shadow"))
                {
                    SetShadow(GetColorUI());
                }
            }
        }

        /// <summary>
        /// Copies the selected preset, replaces its black color with c, applies it to the first
        /// object and shows the preset's name.
        /// </summary>
        private void SetShadow(ColorF c)
        {
            GraphicsObject firstObject = GetFirstObject();
            RibbonGalleryItem selectedItem = m_ShadowGallery.SelectedItem;
            object tag = selectedItem.Tag;
            GraphicsEffectProperties eP = tag == null ? default(GraphicsEffectProperties) : ((GraphicsEffectProperties)tag);
            eP.Color = c;
            SetShadow(firstObject, eP);
            m_ShadowGallery.Text = selectedItem.Text;
        }

        /// <summary>
        /// Changes only the color of an existing shadow. With no shadow effect, nothing happens.
        /// </summary>
        private void UpdateShadow(ColorF c)
        {
            GraphicsObject firstObject = GetFirstObject();
            if (firstObject != null)
            {
                GraphicsEffect effect = GetEffect(firstObject, GraphicsEffectType.Shadow, GraphicsEffectMode.Shadow);
                if (effect != null)
                {
                    effect.Color = c;
                }
            }
        }

        /// <summary>
        /// Replaces rather than updates. Every shadow effect is removed first, and a new one is
        /// inserted at index 0 only if the preset has a non-zero offset or blur. Example: None
        /// (offset 0,0 and blur 0) leaves no shadow, while GlowSmall (offset 0,0 and blur 3) adds
        /// one.
        /// </summary>
        private void SetShadow(GraphicsObject o, GraphicsEffectProperties d)
        {
            lock (o.Effects.SyncRoot)
            {
                RemoveEffects(o, GraphicsEffectType.Shadow, GraphicsEffectMode.Shadow);
                if (d.Offset != GraphicsVector2.Zero || d.BlurAmount != 0f)
                {
                    GraphicsEffect graphicsEffect = new GraphicsEffect(o.OwnerComposition);
                    graphicsEffect.Type = GraphicsEffectType.Shadow;
                    graphicsEffect.Mode = GraphicsEffectMode.Shadow;
                    graphicsEffect.Color = d.Color;
                    graphicsEffect.BlurAmount = d.BlurAmount;
                    graphicsEffect.Offset = d.Offset;
                    o.Effects.Insert(0, graphicsEffect);
                }
            }
        }

        /// <summary>
        /// Shared by both flip boxes; the effect type comes from the sender. Any existing effect of
        /// that type is removed, and a new one is inserted at the front only when the box is
        /// checked, so the effect's presence alone records the flip.
        /// </summary>
        private void m_FlipVertical_CheckedChanged(object sender, EventArgs e)
        {
            RibbonCheckBox ribbonCheckBox = (RibbonCheckBox)sender;
            if (!Updating)
            {
                using (CreateUndoXML("Flip"))
                {
                    GraphicsEffectType graphicsEffectType = GraphicsEffectType.FlipVertical;
                    // The sender is compared by reference against the horizontal box.
                    if (sender == m_FlipHorizontal)
                    {
                        graphicsEffectType = GraphicsEffectType.FlipHorizontal;
                    }

                    GraphicsObject firstObject = GetFirstObject();
                    if (firstObject != null)
                    {
                        lock (firstObject.Effects.SyncRoot)
                        {
                            RemoveEffects(firstObject, graphicsEffectType, GraphicsEffectMode.Replace);
                            if (ribbonCheckBox.Checked)
                            {
                                GraphicsEffect graphicsEffect = new GraphicsEffect(firstObject.OwnerComposition);
                                graphicsEffect.Type = graphicsEffectType;
                                graphicsEffect.Mode = GraphicsEffectMode.Replace;
                                firstObject.Effects.Insert(0, graphicsEffect);
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Refills the mask menu each time it opens, with MaskItemClick as the click handler for
        /// its items.
        /// </summary>
        private void m_Mask_DropDown(object sender, EventArgs e)
        {
            FillObjectMenu(m_Mask, MaskItemClick);
        }

        /// <summary>
        /// The localized None entry clears the mask; the text of any other button is stored as the
        /// mask object name. TextCompare false makes the comparison with None case-sensitive.
        /// </summary>
        private void MaskItemClick(object sender, EventArgs e)
        {
            RibbonButton ribbonButton = (RibbonButton)sender;
            GraphicsObject firstObject = GetFirstObject();
            if (firstObject != null)
            {
                using (CreateUndoXML("Mask"))
                {
                    if (Operators.CompareString(ribbonButton.Text, Lang.GetText("None"), TextCompare: false) == 0)
                    {
                        firstObject.Mask.Object = null;
                    }
                    else
                    {
                        firstObject.Mask.Object = ribbonButton.Text;
                    }

                    m_Mask.Text = ribbonButton.Text;
                }
            }
        }

        /// <summary>
        /// Restores the default Range and Feather, but only when either one differs from its
        /// default, so a click with nothing to reset records no undo. Values are written through
        /// each property's Value, and UpdateUI then reloads the bars.
        /// </summary>
        private void m_CropReset_Click(object sender, EventArgs e)
        {
            GraphicsObject firstObject = GetFirstObject();
            if (firstObject != null)
            {
                GraphicsCrop crop = firstObject.Crop;
                GraphicsProperty property = crop.GetProperty("Range");
                GraphicsProperty property2 = crop.GetProperty("Feather");
                object staticValue = property.StaticValue;
                GraphicsRange graphicsRange = staticValue == null ? default(GraphicsRange) : ((GraphicsRange)staticValue);
                object defaultValue = property.DefaultValue;
                GraphicsRange graphicsRange2 = defaultValue == null ? default(GraphicsRange) : ((GraphicsRange)defaultValue);
                object staticValue2 = property2.StaticValue;
                GraphicsRange graphicsRange3 = staticValue2 == null ? default(GraphicsRange) : ((GraphicsRange)staticValue2);
                object defaultValue2 = property2.DefaultValue;
                GraphicsRange graphicsRange4 = defaultValue2 == null ? default(GraphicsRange) : ((GraphicsRange)defaultValue2);
                if (graphicsRange != graphicsRange2 || graphicsRange3 != graphicsRange4)
                {
                    AddUndo("CropReset");
                    property.Value = graphicsRange2;
                    property2.Value = graphicsRange4;
                    UpdateUI();
                }
            }
        }

        /// <summary>
        /// Handles all four crop bars and the feather bar. For an edge bar, the current Range is
        /// read, that one edge is set to value/100 (35 becomes 0.35), and the whole range is
        /// written back through crop.Range. Any other sender is treated as the feather bar.
        /// </summary>
        private void m_CropX0_ValueChanged(object sender, EventArgs e)
        {
            if (!Updating)
            {
                GraphicsObject firstObject = GetFirstObject();
                if (firstObject != null)
                {
                    UITrackTextBar uITrackTextBar = (UITrackTextBar)sender;
                    float amount = (float)uITrackTextBar.Value / 100f;
                    GraphicsCrop crop = firstObject.Crop;
                    object staticValue = crop.GetProperty("Range").StaticValue;
                    GraphicsRange graphicsRange = staticValue == null ? default(GraphicsRange) : ((GraphicsRange)staticValue);
                    // Bars are identified by reference against the crop properties, so each crop
                    // property must hold its own distinct bar.
                    if (uITrackTextBar == m_CropX0)
                    {
                        graphicsRange.X0 = amount;
                    }
                    else if (uITrackTextBar == m_CropX1)
                    {
                        graphicsRange.X1 = amount;
                    }
                    else if (uITrackTextBar == m_CropY0)
                    {
                        graphicsRange.Y0 = amount;
                    }
                    else if (uITrackTextBar == m_CropY1)
                    {
                        graphicsRange.Y1 = amount;
                    }
                    else
                    {
                        // Feather is not divided by 100. The raw value goes to all four sides of
                        // Feather, and the method returns before Range is written.
                        amount = uITrackTextBar.Value;
                        object staticValue2 = crop.GetProperty("Feather").StaticValue;
                        GraphicsRange graphicsRange2 = staticValue2 == null ? default(GraphicsRange) : ((GraphicsRange)staticValue2);
                        graphicsRange2.X0 = amount;
                        graphicsRange2.X1 = amount;
                        graphicsRange2.Y0 = amount;
                        graphicsRange2.Y1 = amount;
                        crop.Feather = graphicsRange2;
                        return;
                    }

                    crop.Range = graphicsRange;
                }
            }
        }

        /// <summary>
        /// Shared BeginChange for every crop and feather bar; each drag is recorded under the undo
        /// name Crop.
        /// </summary>
        private void m_CropX0_BeginChange(object sender, EventArgs e)
        {
            AddUndo("Crop");
        }

        /// <summary>
        /// Refreshes recent colors before the shadow gallery's list is shown.
        /// </summary>
        private void m_ShadowGallery_DropDown(object sender, EventArgs e)
        {
            UpdateRecentColors();
        }
    }
}
