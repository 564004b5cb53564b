using Microsoft.VisualBasic;
using System.Windows.Forms;
using GraphicsEngine;
using GraphicsUI;
using C1.Win.C1Ribbon;
namespace TitleEditor
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public partial class frmmain : Form
    {
        /// <summary>
        /// The Win32 message number 0x4A (WM_COPYDATA). A message with this Msg carries a
        /// COPYDATASTRUCT pointer in LParam. That pointer is valid only while the sender is blocked
        /// in SendMessage, so any data read from it must be copied out before the message returns.
        /// </summary>
        private const int WM_COPYDATA = 74;
        private GraphicsInstance m_Instance;
        private GraphicsWindow m_Window;
        /// <summary>
        /// Filter text for the common file dialogs. It is a list of description|pattern pairs
        /// joined by '|', so the number of pieces must stay even, or assigning it to Filter throws
        /// ArgumentException. Patterns inside one pair are separated by ';'. FilterIndex counts
        /// pairs from 1: index 1 shows both *.gtxml and *.gtzip, 2 shows only *.gtzip and 3 only
        /// *.gtxml. Inserting or reordering a pair shifts every index after it.
        /// </summary>
        private const string GT_FILTER = "GT Documents (*.gtxml;*.gtzip)|*.gtxml;*.gtzip|GT Zip (*.gtzip)|*.gtzip|GT XML (*.gtxml)|*.gtxml";
        private GraphicsVector m_PanZoom;
        private string m_Filename;
#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        /// <summary>
        /// Container whose components are disposed together in Dispose.
        /// </summary>
        private System.ComponentModel.IContainer components;
#endif

        /// <summary>
        /// The designer container is disposed first; it releases the components that were created
        /// against it. Form's own cleanup of child controls and the window handle follows. When
        /// disposing is false, as on the finalizer path, managed objects are left alone and only
        /// the base call runs.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // components stays null when the designer created nothing that needs a container, so
            // the check is required.
            if (disposing && components is not null)
            {
                components.Dispose();
                // Mono's ContextMenuStrip does not add itself to the container it is given, and its
                // items leave their submenus undisposed.
                foreach (ToolStripItem i in ctxRightClick.Items)
                    if (i is ToolStripMenuItem m)
                        m.DropDown.Dispose();
                ctxRightClick.Dispose();
                // Mono's message boxes are not disposed either: they stay owned by this form.
                foreach (Form f in OwnedForms)
                    f.Dispose();
            }

            // Runs whether or not components was null, so the form's own cleanup always takes
            // place.
            base.Dispose(disposing);
        }

        private UIObjectsManager _m_Objects;

        private UIBrushManager m_FillBrush;
        private UIBrushManager m_StrokeBrush;
        private UITextManager m_Text;
        private UIAnimationsManager m_Transitions;
        private UIArrangeManager m_Arrange;
        private UIFormatManager m_Format;
        private UIEffectsManager m_Effects;
        private UIStylesManager m_Styles;
        private UIDataManager m_Data;
        private string m_Title;
        private System.Diagnostics.Stopwatch m_StopWatch;
        private int m_Updating;
        /// <summary>
        /// A System.Windows.Forms.Timer is driven by WM_TIMER messages. Tick therefore runs on the
        /// UI thread and may touch controls directly. It is also held back for as long as that
        /// thread is busy and never fires faster than the message loop gets to it.
        /// </summary>
        private System.Windows.Forms.Timer _timTick;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        /// <summary>
        /// Unlike the control wrappers, this property attaches no handlers. It only reads and
        /// writes _m_Objects, so replacing the manager needs no unhooking here.
        /// </summary>
        internal UIObjectsManager m_Objects
        {
            get
            {
                return _m_Objects;
            }

            set
            {
                _m_Objects = value;
            }
        }

        /// <summary>
        /// Wrapper in the WithEvents style. The setter unhooks timTick_Tick from the outgoing timer
        /// before storing the new one, then hooks it on the new one. Without the unhook, a replaced
        /// timer would keep calling into this form. The null checks cover the first assignment,
        /// when the field is still null, and an explicit null, which simply leaves the form
        /// unsubscribed. Assigning the same instance again still leaves exactly one subscription,
        /// because it is removed and then added.
        /// </summary>
        private System.Windows.Forms.Timer timTick
        {
            get
            {
                return _timTick;
            }

            set
            {
                if (_timTick is not null)
                {
                    _timTick.Tick -= timTick_Tick;
                }

                _timTick = value;
                if (_timTick is not null)
                {
                    _timTick.Tick += timTick_Tick;
                }
            }
        }
#endif

        private System.Windows.Forms.Panel _pContent;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        /// <summary>
        /// Each of the nine handlers attached below has a matching removal above. Keep the two
        /// lists identical when adding or dropping an event. A handler left out of the removal list
        /// stays on the old panel after reassignment, and one added twice runs twice per event.
        /// </summary>
        internal System.Windows.Forms.Panel pContent
        {
            get
            {
                return _pContent;
            }
            set
            {
                if (_pContent is not null)
                {
                    _pContent.Resize -= pContent_Resize;
                    _pContent.MouseDown -= pContent_MouseDown;
                    _pContent.MouseMove -= pContent_MouseMove;
                    _pContent.MouseLeave -= pContent_MouseLeave;
                    _pContent.MouseUp -= pContent_MouseUp;
                    _pContent.MouseEnter -= pContent_MouseEnter;
                    _pContent.MouseWheel -= pContent_MouseWheel;
                    _pContent.DragDrop -= pContent_DragDrop;
                    _pContent.DragEnter -= pContent_DragEnter;
                }

                _pContent = value;
                if (_pContent is not null)
                {
                    _pContent.Resize += pContent_Resize;
                    _pContent.MouseDown += pContent_MouseDown;
                    _pContent.MouseMove += pContent_MouseMove;
                    _pContent.MouseLeave += pContent_MouseLeave;
                    _pContent.MouseUp += pContent_MouseUp;
                    _pContent.MouseEnter += pContent_MouseEnter;
                    _pContent.MouseWheel += pContent_MouseWheel;
                    // DragEnter and DragDrop are raised only while the panel's AllowDrop is true.
                    // DragDrop also needs a DragEnter or DragOver handler to have set Effect to
                    // something other than None; otherwise the drop never arrives.
                    _pContent.DragDrop += pContent_DragDrop;
                    _pContent.DragEnter += pContent_DragEnter;
                }
            }
        }
#endif

        private System.Windows.Forms.Panel _pLayers;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal System.Windows.Forms.Panel pLayers
        {
            get
            {
                return _pLayers;
            }
            set
            {
                if (_pLayers is not null)
                {
                    _pLayers.PaddingChanged -= pLayers_PaddingChanged;
                    _pLayers.Resize -= pLayers_Resize;
                    _pLayers.DragEnter -= pLayers_DragEnter;
                    _pLayers.DragDrop -= pLayers_DragDrop;
                }

                _pLayers = value;
                if (_pLayers is not null)
                {
                    _pLayers.PaddingChanged += pLayers_PaddingChanged;
                    _pLayers.Resize += pLayers_Resize;
                    // Same drag rules as the content panel: AllowDrop must be true, and
                    // pLayers_DragEnter must set a non-None Effect for pLayers_DragDrop to run.
                    _pLayers.DragEnter += pLayers_DragEnter;
                    _pLayers.DragDrop += pLayers_DragDrop;
                }
            }
        }
#endif

        private UIObjectList _oObjects;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal UIObjectList oObjects
        {
            get
            {
                return _oObjects;
            }
            set
            {
                if (_oObjects is not null)
                {
                    // Only SelectedIndexChanged is wired on the object list. A replaced list stops
                    // calling oObjects_SelectedIndexChanged once this removal runs.
                    _oObjects.SelectedIndexChanged -= oObjects_SelectedIndexChanged;
                }

                _oObjects = value;
                if (_oObjects is not null)
                {
                    _oObjects.SelectedIndexChanged += oObjects_SelectedIndexChanged;
                }
            }
        }
#endif

        private System.Windows.Forms.Panel _pLayersToolbar;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal System.Windows.Forms.Panel pLayersToolbar
        {
            get
            {
                return _pLayersToolbar;
            }
            set
            {
                if (_pLayersToolbar is not null)
                {
                    _pLayersToolbar.PaddingChanged -= pLayersToolbar_PaddingChanged;
                    _pLayersToolbar.Resize -= pLayersToolbar_Resize;
                }

                _pLayersToolbar = value;
                if (_pLayersToolbar is not null)
                {
                    _pLayersToolbar.PaddingChanged += pLayersToolbar_PaddingChanged;
                    _pLayersToolbar.Resize += pLayersToolbar_Resize;
                }
            }
        }
#endif

        private GraphicsUI.UIButton _cmdAddObject;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal GraphicsUI.UIButton cmdAddObject
        {
            get
            {
                return _cmdAddObject;
            }
            set
            {
                if (_cmdAddObject is not null)
                {
                    _cmdAddObject.Click -= cmdAddObject_Click;
                }

                _cmdAddObject = value;
                if (_cmdAddObject is not null)
                {
                    _cmdAddObject.Click += cmdAddObject_Click;
                }
            }
        }
#endif

        private GraphicsUI.UIButton _cmdDeleteObject;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal GraphicsUI.UIButton cmdDeleteObject
        {
            get
            {
                return _cmdDeleteObject;
            }
            set
            {
                if (_cmdDeleteObject is not null)
                {
                    _cmdDeleteObject.Click -= cmdDeleteObject_Click;
                }

                _cmdDeleteObject = value;
                if (_cmdDeleteObject is not null)
                {
                    _cmdDeleteObject.Click += cmdDeleteObject_Click;
                }
            }
        }
#endif

        private UIObjectPanel _pObjectsHolder;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal UIObjectPanel pObjectsHolder
        {
            get
            {
                return _pObjectsHolder;
            }
            set
            {
                if (_pObjectsHolder is not null)
                {
                    _pObjectsHolder.PaddingChanged -= pObjectsHolder_PaddingChanged;
                }

                _pObjectsHolder = value;
                if (_pObjectsHolder is not null)
                {
                    _pObjectsHolder.PaddingChanged += pObjectsHolder_PaddingChanged;
                }
            }
        }
#endif

        private System.Windows.Forms.Panel _pTools;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal System.Windows.Forms.Panel pTools
        {
            get
            {
                return _pTools;
            }
            set
            {
                if (_pTools is not null)
                {
                    _pTools.PaddingChanged -= pTools_PaddingChanged;
                    _pTools.Resize -= pTools_Resize;
                }

                _pTools = value;
                if (_pTools is not null)
                {
                    _pTools.PaddingChanged += pTools_PaddingChanged;
                    _pTools.Resize += pTools_Resize;
                }
            }
        }
#endif

        private System.Windows.Forms.ToolStrip _tControls;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        /// <summary>
        /// ToolStrip.ItemClicked fires for a click on any item of the strip. A tool button placed
        /// on tControls that also has its own Click handler runs both handlers for a single click.
        /// </summary>
        internal System.Windows.Forms.ToolStrip tControls
        {
            get
            {
                return _tControls;
            }
            set
            {
                if (_tControls is not null)
                {
                    _tControls.ItemClicked -= tControls_ItemClicked;
                }

                _tControls = value;
                if (_tControls is not null)
                {
                    _tControls.ItemClicked += tControls_ItemClicked;
                }
            }
        }
#endif

        private System.Windows.Forms.ToolStripButton _toolCursor;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal System.Windows.Forms.ToolStripButton toolCursor
        {
            get
            {
                return _toolCursor;
            }
            set
            {
                if (_toolCursor is not null)
                {
                    _toolCursor.Click -= toolCursor_Click;
                }

                _toolCursor = value;
                if (_toolCursor is not null)
                {
                    _toolCursor.Click += toolCursor_Click;
                }
            }
        }
#endif

        private System.Windows.Forms.ToolStripButton _toolText;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal System.Windows.Forms.ToolStripButton toolText
        {
            get
            {
                return _toolText;
            }
            set
            {
                if (_toolText is not null)
                {
                    _toolText.Click -= toolText_Click;
                }

                _toolText = value;
                if (_toolText is not null)
                {
                    _toolText.Click += toolText_Click;
                }
            }
        }
#endif

        private System.Windows.Forms.ToolStripButton _toolRectangle;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal System.Windows.Forms.ToolStripButton toolRectangle
        {
            get
            {
                return _toolRectangle;
            }
            set
            {
                if (_toolRectangle is not null)
                {
                    _toolRectangle.Click -= toolRectangle_Click;
                }

                _toolRectangle = value;
                if (_toolRectangle is not null)
                {
                    _toolRectangle.Click += toolRectangle_Click;
                }
            }
        }
#endif

        private System.Windows.Forms.ToolStripButton _toolEllipse;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal System.Windows.Forms.ToolStripButton toolEllipse
        {
            get
            {
                return _toolEllipse;
            }
            set
            {
                if (_toolEllipse is not null)
                {
                    _toolEllipse.Click -= toolEllipse_Click;
                }

                _toolEllipse = value;
                if (_toolEllipse is not null)
                {
                    _toolEllipse.Click += toolEllipse_Click;
                }
            }
        }
#endif

        private System.Windows.Forms.ToolStripButton _toolImage;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal System.Windows.Forms.ToolStripButton toolImage
        {
            get
            {
                return _toolImage;
            }
            set
            {
                if (_toolImage is not null)
                {
                    _toolImage.Click -= toolImage_Click;
                }

                _toolImage = value;
                if (_toolImage is not null)
                {
                    _toolImage.Click += toolImage_Click;
                }
            }
        }
#endif

        private UIRenderTarget _pctPreview;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        /// <summary>
        /// The three rendering events are removed from the old render target before the new one is
        /// stored. Two targets therefore never drive the same handlers at once, and the removal
        /// list must keep mirroring the attach list.
        /// </summary>
        internal UIRenderTarget pctPreview
        {
            get
            {
                return _pctPreview;
            }
            set
            {
                if (_pctPreview is not null)
                {
                    _pctPreview.FormatRendering -= pctPreview_FormatRendering;
                    _pctPreview.FrameRendering -= pctPreview_FrameRendering;
                    _pctPreview.FormatRenderingEnd -= pctPreview_FormatRenderingEnd;
                }

                _pctPreview = value;
                if (_pctPreview is not null)
                {
                    _pctPreview.FormatRendering += pctPreview_FormatRendering;
                    _pctPreview.FrameRendering += pctPreview_FrameRendering;
                    _pctPreview.FormatRenderingEnd += pctPreview_FormatRenderingEnd;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.C1Ribbon _rMenu;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.C1Ribbon rMenu
        {
            get
            {
                return _rMenu;
            }
            set
            {
                if (_rMenu is not null)
                {
                    _rMenu.HelpButtonClicked -= rMenu_HelpButtonClicked;
                }

                _rMenu = value;
                if (_rMenu is not null)
                {
                    _rMenu.HelpButtonClicked += rMenu_HelpButtonClicked;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonApplicationMenu _rAppMenu;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonApplicationMenu rAppMenu
        {
            get
            {
                return _rAppMenu;
            }
            set
            {
                if (_rAppMenu is not null)
                {
                    _rAppMenu.ItemClicked -= rAppMenu_ItemClicked;
                }

                _rAppMenu = value;
                if (_rAppMenu is not null)
                {
                    _rAppMenu.ItemClicked += rAppMenu_ItemClicked;
                }
            }
        }
#endif

        /// <summary>
        /// Fields declared without a wrapper property, like these, get no event handlers from the
        /// setters in this file. To react to their events, give them a wrapper in the same style or
        /// subscribe and unsubscribe explicitly.
        /// </summary>
        private global::C1.Win.C1Ribbon.RibbonBottomToolBar _RibbonBottomToolBar1;
        private global::C1.Win.C1Ribbon.RibbonConfigToolBar _RibbonConfigToolBar1;
        private global::C1.Win.C1Ribbon.RibbonQat _RibbonQat1;

        private global::C1.Win.C1Ribbon.RibbonTab _rHome;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonTab rHome
        {
            get
            {
                return _rHome;
            }
            set
            {
                if (_rHome is not null)
                {
                    _rHome.Click -= rHome_Click;
                }

                _rHome = value;
                if (_rHome is not null)
                {
                    _rHome.Click += rHome_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonTopToolBar _RibbonTopToolBar1;

        private global::C1.Win.C1Ribbon.RibbonTab _rFormat;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonTab rFormat
        {
            get
            {
                return _rFormat;
            }
            set
            {
                // This tab has two handlers, Loading and Click. Both are removed before the
                // reference changes and both are attached to the new tab.
                if (_rFormat is not null)
                {
                    _rFormat.Loading -= rFormat_Loading;
                    _rFormat.Click -= rFormat_Click;
                }

                _rFormat = value;
                if (_rFormat is not null)
                {
                    _rFormat.Loading += rFormat_Loading;
                    _rFormat.Click += rFormat_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonGroup _gLocation;
        private global::C1.Win.C1Ribbon.RibbonGroup _gDimensions;
        private global::C1.Win.C1Ribbon.RibbonGroup _gFont;
        private global::C1.Win.C1Ribbon.RibbonToolBar _rtFont;
        private UIFontControlHost _cboRFontName;

        private UIComboControlHost _cboRFontSize;
        private global::C1.Win.C1Ribbon.RibbonToolBar _rtFontStyle;

        private global::C1.Win.C1Ribbon.RibbonToggleButton _cmdItalic;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonToggleButton cmdItalic
        {
            get
            {
                return _cmdItalic;
            }
            set
            {
                if (_cmdItalic is not null)
                {
                    _cmdItalic.Click -= cmdItalic_Click;
                }

                _cmdItalic = value;
                if (_cmdItalic is not null)
                {
                    _cmdItalic.Click += cmdItalic_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonToggleButton _cmdStrikethrough;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonToggleButton cmdStrikethrough
        {
            get
            {
                return _cmdStrikethrough;
            }
            set
            {
                if (_cmdStrikethrough is not null)
                {
                    _cmdStrikethrough.Click -= cmdStrikethrough_Click;
                }

                _cmdStrikethrough = value;
                if (_cmdStrikethrough is not null)
                {
                    _cmdStrikethrough.Click += cmdStrikethrough_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonTab _rStoryboards;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonTab rStoryboards
        {
            get
            {
                return _rStoryboards;
            }
            set
            {
                if (_rStoryboards is not null)
                {
                    _rStoryboards.Click -= rStoryboards_Click;
                }

                _rStoryboards = value;
                if (_rStoryboards is not null)
                {
                    _rStoryboards.Click += rStoryboards_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonGroup _gStoryboard;

        private global::C1.Win.C1Ribbon.RibbonButton _cmdTransitionsPlayStop;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonButton cmdTransitionsPlayStop
        {
            get
            {
                return _cmdTransitionsPlayStop;
            }
            set
            {
                if (_cmdTransitionsPlayStop is not null)
                {
                    _cmdTransitionsPlayStop.Click -= cmdTransitionsPlayStop_Click;
                }

                _cmdTransitionsPlayStop = value;
                if (_cmdTransitionsPlayStop is not null)
                {
                    _cmdTransitionsPlayStop.Click += cmdTransitionsPlayStop_Click;
                }
            }
        }
#endif

        private C1.Win.C1Ribbon.RibbonSeparator _RibbonSeparatorLang;

        private global::C1.Win.C1Ribbon.RibbonMenu _mnuLanguage;

        private global::C1.Win.C1Ribbon.RibbonButton _cmdNew;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonButton cmdNew
        {
            get
            {
                return _cmdNew;
            }
            set
            {
                if (_cmdNew is not null)
                {
                    _cmdNew.Click -= cmdNew_Click;
                }

                _cmdNew = value;
                if (_cmdNew is not null)
                {
                    _cmdNew.Click += cmdNew_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonButton _cmdOpen;

        private global::C1.Win.C1Ribbon.RibbonButton _cmdSave;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonButton cmdSave
        {
            get
            {
                return _cmdSave;
            }
            set
            {
                if (_cmdSave is not null)
                {
                    _cmdSave.Click -= cmdSave_Click;
                }

                _cmdSave = value;
                if (_cmdSave is not null)
                {
                    _cmdSave.Click += cmdSave_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonButton _cmdSaveAs;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonButton cmdSaveAs
        {
            get
            {
                return _cmdSaveAs;
            }
            set
            {
                if (_cmdSaveAs is not null)
                {
                    _cmdSaveAs.Click -= cmdSaveAs_Click;
                }

                _cmdSaveAs = value;
                if (_cmdSaveAs is not null)
                {
                    _cmdSaveAs.Click += cmdSaveAs_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonButton _cmdSavedCast;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonButton cmdSavedCast
        {
            get
            {
                return _cmdSavedCast;
            }
            set
            {
                if (_cmdSavedCast is not null)
                {
                    _cmdSavedCast.Click -= cmdSavedCast_Click;
                }

                _cmdSavedCast = value;
                if (_cmdSavedCast is not null)
                {
                    _cmdSavedCast.Click += cmdSavedCast_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonGroup _gRadius;
        private global::C1.Win.C1Ribbon.RibbonGroup _gText;

        private global::C1.Win.C1Ribbon.RibbonToolBar _tblTextHAlign;
        private global::C1.Win.C1Ribbon.RibbonToggleButton _cmdTextLeft;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonToggleButton cmdTextLeft
        {
            get
            {
                return _cmdTextLeft;
            }
            set
            {
                if (_cmdTextLeft is not null)
                {
                    _cmdTextLeft.Click -= cmdTextLeft_Click;
                }

                _cmdTextLeft = value;
                if (_cmdTextLeft is not null)
                {
                    _cmdTextLeft.Click += cmdTextLeft_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonToggleButton _cmdTextCenter;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonToggleButton cmdTextCenter
        {
            get
            {
                return _cmdTextCenter;
            }
            set
            {
                if (_cmdTextCenter is not null)
                {
                    _cmdTextCenter.Click -= cmdTextCenter_Click;
                }

                _cmdTextCenter = value;
                if (_cmdTextCenter is not null)
                {
                    _cmdTextCenter.Click += cmdTextCenter_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonToggleButton _cmdTextRight;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonToggleButton cmdTextRight
        {
            get
            {
                return _cmdTextRight;
            }
            set
            {
                if (_cmdTextRight is not null)
                {
                    _cmdTextRight.Click -= cmdTextRight_Click;
                }

                _cmdTextRight = value;
                if (_cmdTextRight is not null)
                {
                    _cmdTextRight.Click += cmdTextRight_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonToggleButton _cmdTextJustify;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonToggleButton cmdTextJustify
        {
            get
            {
                return _cmdTextJustify;
            }
            set
            {
                if (_cmdTextJustify is not null)
                {
                    _cmdTextJustify.Click -= cmdTextJustify_Click;
                }

                _cmdTextJustify = value;
                if (_cmdTextJustify is not null)
                {
                    _cmdTextJustify.Click += cmdTextJustify_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonToggleButton _cmdUnderline;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonToggleButton cmdUnderline
        {
            get
            {
                return _cmdUnderline;
            }
            set
            {
                if (_cmdUnderline is not null)
                {
                    _cmdUnderline.Click -= cmdUnderline_Click;
                }

                _cmdUnderline = value;
                if (_cmdUnderline is not null)
                {
                    _cmdUnderline.Click += cmdUnderline_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonToolBar _tblTextValign;
        private global::C1.Win.C1Ribbon.RibbonToggleButton _cmdTextVAlignTop;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonToggleButton cmdTextVAlignTop
        {
            get
            {
                return _cmdTextVAlignTop;
            }
            set
            {
                if (_cmdTextVAlignTop is not null)
                {
                    _cmdTextVAlignTop.Click -= cmdTextVAlignTop_Click;
                }

                _cmdTextVAlignTop = value;
                if (_cmdTextVAlignTop is not null)
                {
                    _cmdTextVAlignTop.Click += cmdTextVAlignTop_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonToggleButton _cmdTextVAlignMiddle;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonToggleButton cmdTextVAlignMiddle
        {
            get
            {
                return _cmdTextVAlignMiddle;
            }
            set
            {
                if (_cmdTextVAlignMiddle is not null)
                {
                    _cmdTextVAlignMiddle.Click -= cmdTextVAlignMiddle_Click;
                }

                _cmdTextVAlignMiddle = value;
                if (_cmdTextVAlignMiddle is not null)
                {
                    _cmdTextVAlignMiddle.Click += cmdTextVAlignMiddle_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonToggleButton _cmdTextVAlignBottom;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonToggleButton cmdTextVAlignBottom
        {
            get
            {
                return _cmdTextVAlignBottom;
            }
            set
            {
                if (_cmdTextVAlignBottom is not null)
                {
                    _cmdTextVAlignBottom.Click -= cmdTextVAlignBottom_Click;
                }

                _cmdTextVAlignBottom = value;
                if (_cmdTextVAlignBottom is not null)
                {
                    _cmdTextVAlignBottom.Click += cmdTextVAlignBottom_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonGroup _gTransitions;
        private global::C1.Win.C1Ribbon.RibbonGallery _glTransitions;

        private global::C1.Win.C1Ribbon.C1StatusBar _cStatusBar;

        private global::C1.Win.C1Ribbon.RibbonTrackBar _tbZoom;
        private global::C1.Win.C1Ribbon.RibbonGroup _gFillBrush;

        private global::C1.Win.C1Ribbon.RibbonMenu _mnuFillBrush;
        private global::C1.Win.C1Ribbon.RibbonColorPickerItem _RibbonColorPickerItem1;

        private global::C1.Win.C1Ribbon.RibbonMenu _RibbonMenu2;

        private global::C1.Win.C1Ribbon.RibbonButton _RibbonButton1;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonButton RibbonButton1
        {
            get
            {
                return _RibbonButton1;
            }
            set
            {
                if (_RibbonButton1 is not null)
                {
                    _RibbonButton1.Click -= RibbonButton1_Click;
                }

                _RibbonButton1 = value;
                if (_RibbonButton1 is not null)
                {
                    _RibbonButton1.Click += RibbonButton1_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonGallery _RibbonGallery1;
        private global::C1.Win.C1Ribbon.RibbonGalleryItem _RibbonGalleryItem1;

        private global::C1.Win.C1Ribbon.RibbonGroup _gStrokeBrush;

        private global::C1.Win.C1Ribbon.RibbonMenu _mnuStrokeBrush;
        private global::C1.Win.C1Ribbon.RibbonColorPickerItem _RibbonColorPickerItem11;

        private global::C1.Win.C1Ribbon.RibbonMenu _RibbonMenu21;

        private global::C1.Win.C1Ribbon.RibbonButton _RibbonButton11;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonButton RibbonButton11
        {
            get
            {
                return _RibbonButton11;
            }
            set
            {
                if (_RibbonButton11 is not null)
                {
                    _RibbonButton11.Click -= RibbonButton11_Click;
                }

                _RibbonButton11 = value;
                if (_RibbonButton11 is not null)
                {
                    _RibbonButton11.Click += RibbonButton11_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonGallery _RibbonGallery11;
        private global::C1.Win.C1Ribbon.RibbonGalleryItem _RibbonGalleryItem11;
        private global::C1.Win.C1Ribbon.RibbonComboBox _cboStrokeThickness;

        private global::C1.Win.C1Ribbon.RibbonComboBox _cboStrokeStyle;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonComboBox cboStrokeStyle
        {
            get
            {
                return _cboStrokeStyle;
            }
            set
            {
                if (_cboStrokeStyle is not null)
                {
                    _cboStrokeStyle.SelectedIndexChanged -= cboStrokeStyle_SelectedIndexChanged;
                }

                _cboStrokeStyle = value;
                if (_cboStrokeStyle is not null)
                {
                    _cboStrokeStyle.SelectedIndexChanged += cboStrokeStyle_SelectedIndexChanged;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonGroup _gArrange;
        private global::C1.Win.C1Ribbon.RibbonToolBar _RibbonToolBar1;

        private global::C1.Win.C1Ribbon.RibbonMenu _mnuAlign;

        private global::C1.Win.C1Ribbon.RibbonSplitButton _cmdBringForward;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        /// <summary>
        /// Two events are wired here. ButtonClick goes to cmdBringForward_ButtonClick.
        /// cmdBringForward_Click, despite its name, is attached to MenuButtonClick and not to
        /// Click. Rewiring either must keep the other pairing as it is.
        /// </summary>
        internal global::C1.Win.C1Ribbon.RibbonSplitButton cmdBringForward
        {
            get
            {
                return _cmdBringForward;
            }
            set
            {
                if (_cmdBringForward is not null)
                {
                    _cmdBringForward.ButtonClick -= cmdBringForward_ButtonClick;
                    // Removal mirrors the attach block below, pairing for pairing. A mismatch
                    // would leave the menu part of a replaced split button calling into the form.
                    _cmdBringForward.MenuButtonClick -= cmdBringForward_Click;
                }

                _cmdBringForward = value;
                if (_cmdBringForward is not null)
                {
                    _cmdBringForward.ButtonClick += cmdBringForward_ButtonClick;
                    _cmdBringForward.MenuButtonClick += cmdBringForward_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonSplitButton _cmdSendBackward;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        /// <summary>
        /// Same split as cmdBringForward. ButtonClick is wired to cmdSendBackward_ButtonClick, and
        /// MenuButtonClick is wired to the handler named cmdSendBackward_Click.
        /// </summary>
        internal global::C1.Win.C1Ribbon.RibbonSplitButton cmdSendBackward
        {
            get
            {
                return _cmdSendBackward;
            }
            set
            {
                if (_cmdSendBackward is not null)
                {
                    _cmdSendBackward.ButtonClick -= cmdSendBackward_ButtonClick;
                    _cmdSendBackward.MenuButtonClick -= cmdSendBackward_Click;
                }

                _cmdSendBackward = value;
                if (_cmdSendBackward is not null)
                {
                    _cmdSendBackward.ButtonClick += cmdSendBackward_ButtonClick;
                    _cmdSendBackward.MenuButtonClick += cmdSendBackward_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonButton _cmdAlignLeft;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonButton cmdAlignLeft
        {
            get
            {
                return _cmdAlignLeft;
            }
            set
            {
                if (_cmdAlignLeft is not null)
                {
                    _cmdAlignLeft.Click -= cmdAlignLeft_Click;
                }

                _cmdAlignLeft = value;
                if (_cmdAlignLeft is not null)
                {
                    _cmdAlignLeft.Click += cmdAlignLeft_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonButton _cmdAlignCenter;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonButton cmdAlignCenter
        {
            get
            {
                return _cmdAlignCenter;
            }
            set
            {
                if (_cmdAlignCenter is not null)
                {
                    _cmdAlignCenter.Click -= cmdAlignCenter_Click;
                }

                _cmdAlignCenter = value;
                if (_cmdAlignCenter is not null)
                {
                    _cmdAlignCenter.Click += cmdAlignCenter_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonButton _cmdAlignRight;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonButton cmdAlignRight
        {
            get
            {
                return _cmdAlignRight;
            }
            set
            {
                if (_cmdAlignRight is not null)
                {
                    _cmdAlignRight.Click -= cmdAlignRight_Click;
                }

                _cmdAlignRight = value;
                if (_cmdAlignRight is not null)
                {
                    _cmdAlignRight.Click += cmdAlignRight_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonSeparator _sepAlign;

        private global::C1.Win.C1Ribbon.RibbonButton _cmdAlignTop;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonButton cmdAlignTop
        {
            get
            {
                return _cmdAlignTop;
            }
            set
            {
                if (_cmdAlignTop is not null)
                {
                    _cmdAlignTop.Click -= cmdAlignTop_Click;
                }

                _cmdAlignTop = value;
                if (_cmdAlignTop is not null)
                {
                    _cmdAlignTop.Click += cmdAlignTop_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonButton _cmdAlignMiddle;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonButton cmdAlignMiddle
        {
            get
            {
                return _cmdAlignMiddle;
            }
            set
            {
                if (_cmdAlignMiddle is not null)
                {
                    _cmdAlignMiddle.Click -= cmdAlignMiddle_Click;
                }

                _cmdAlignMiddle = value;
                if (_cmdAlignMiddle is not null)
                {
                    _cmdAlignMiddle.Click += cmdAlignMiddle_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonButton _cmdAlignBottom;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonButton cmdAlignBottom
        {
            get
            {
                return _cmdAlignBottom;
            }
            set
            {
                if (_cmdAlignBottom is not null)
                {
                    _cmdAlignBottom.Click -= cmdAlignBottom_Click;
                }

                _cmdAlignBottom = value;
                if (_cmdAlignBottom is not null)
                {
                    _cmdAlignBottom.Click += cmdAlignBottom_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonTab _rEffects;
        private global::C1.Win.C1Ribbon.RibbonGroup _gShadow;
        private global::C1.Win.C1Ribbon.RibbonGroup _gSkew;

        private UITrackBarControlHost _skewX;

        private UITrackBarControlHost _skewY;
        private global::C1.Win.C1Ribbon.RibbonGroup _gReflections;
        private global::C1.Win.C1Ribbon.RibbonGallery _galReflection;
        private global::C1.Win.C1Ribbon.RibbonGallery _galShadow;
        private global::C1.Win.C1Ribbon.RibbonGroup _gFlipEffect;

        private global::C1.Win.C1Ribbon.RibbonCheckBox _chkVertical;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonCheckBox chkVertical
        {
            get
            {
                return _chkVertical;
            }
            set
            {
                if (_chkVertical is not null)
                {
                    // CheckChanged is the only event wired for this check box. Its pairs of
                    // removal and attachment follow the same rule as every wrapper here.
                    _chkVertical.CheckChanged -= chkVertical_CheckChanged;
                }

                _chkVertical = value;
                if (_chkVertical is not null)
                {
                    _chkVertical.CheckChanged += chkVertical_CheckChanged;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonCheckBox _chkHorizontal;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonCheckBox chkHorizontal
        {
            get
            {
                return _chkHorizontal;
            }
            set
            {
                if (_chkHorizontal is not null)
                {
                    _chkHorizontal.CheckChanged -= chkHorizontal_CheckChanged;
                }

                _chkHorizontal = value;
                if (_chkHorizontal is not null)
                {
                    _chkHorizontal.CheckChanged += chkHorizontal_CheckChanged;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonSeparator _RibbonSeparator1;
#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        private global::C1.Win.C1Ribbon.RibbonButton _cmdImportPSD;

        internal global::C1.Win.C1Ribbon.RibbonButton cmdImportPSD
        {
            get
            {
                return _cmdImportPSD;
            }
            set
            {
                if (_cmdImportPSD is not null)
                {
                    _cmdImportPSD.Click -= cmdImportPSD_Click;
                }

                _cmdImportPSD = value;
                if (_cmdImportPSD is not null)
                {
                    _cmdImportPSD.Click += cmdImportPSD_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonLabel _lblFPS;
#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        private global::C1.Win.C1Ribbon.RibbonButton _cmdExportPNG;

        internal global::C1.Win.C1Ribbon.RibbonButton cmdExportPNG
        {
            get
            {
                return _cmdExportPNG;
            }
            set
            {
                if (_cmdExportPNG is not null)
                {
                    _cmdExportPNG.Click -= cmdExportPNG_Click;
                }

                _cmdExportPNG = value;
                if (_cmdExportPNG is not null)
                {
                    _cmdExportPNG.Click += cmdExportPNG_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonSeparator _RibbonSeparator2;
        private global::C1.Win.C1Ribbon.RibbonLabel _lblPosition;

        private global::C1.Win.C1Ribbon.RibbonMenu _mnuDock;

        private global::C1.Win.C1Ribbon.RibbonButton _cmdDockTop;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonButton cmdDockTop
        {
            get
            {
                return _cmdDockTop;
            }
            set
            {
                if (_cmdDockTop is not null)
                {
                    _cmdDockTop.Click -= cmdDockTop_Click;
                }

                _cmdDockTop = value;
                if (_cmdDockTop is not null)
                {
                    _cmdDockTop.Click += cmdDockTop_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonButton _cmdDockFill;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonButton cmdDockFill
        {
            get
            {
                return _cmdDockFill;
            }
            set
            {
                if (_cmdDockFill is not null)
                {
                    _cmdDockFill.Click -= cmdDockFill_Click;
                }

                _cmdDockFill = value;
                if (_cmdDockFill is not null)
                {
                    _cmdDockFill.Click += cmdDockFill_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonButton _cmdDockLeft;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonButton cmdDockLeft
        {
            get
            {
                return _cmdDockLeft;
            }
            set
            {
                if (_cmdDockLeft is not null)
                {
                    _cmdDockLeft.Click -= cmdDockLeft_Click;
                }

                _cmdDockLeft = value;
                if (_cmdDockLeft is not null)
                {
                    _cmdDockLeft.Click += cmdDockLeft_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonButton _cmdDockRight;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonButton cmdDockRight
        {
            get
            {
                return _cmdDockRight;
            }
            set
            {
                if (_cmdDockRight is not null)
                {
                    _cmdDockRight.Click -= cmdDockRight_Click;
                }

                _cmdDockRight = value;
                if (_cmdDockRight is not null)
                {
                    _cmdDockRight.Click += cmdDockRight_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonButton _cmdDockBottom;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonButton cmdDockBottom
        {
            get
            {
                return _cmdDockBottom;
            }
            set
            {
                if (_cmdDockBottom is not null)
                {
                    _cmdDockBottom.Click -= cmdDockBottom_Click;
                }

                _cmdDockBottom = value;
                if (_cmdDockBottom is not null)
                {
                    _cmdDockBottom.Click += cmdDockBottom_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonGroup _gTransitionOptions;

        private global::C1.Win.C1Ribbon.RibbonComboBox _cboTransitionDelay;

        private global::C1.Win.C1Ribbon.RibbonComboBox _cboTransitionDuration;

        private global::C1.Win.C1Ribbon.RibbonCheckBox _chkReverse;

        private global::C1.Win.C1Ribbon.RibbonButton _cmdPlayInOut;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonButton cmdPlayInOut
        {
            get
            {
                return _cmdPlayInOut;
            }
            set
            {
                if (_cmdPlayInOut is not null)
                {
                    _cmdPlayInOut.Click -= cmdPlayInOut_Click;
                }

                _cmdPlayInOut = value;
                if (_cmdPlayInOut is not null)
                {
                    _cmdPlayInOut.Click += cmdPlayInOut_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonComboBox _cboAnimationStyle;

        private global::C1.Win.C1Ribbon.RibbonGroup _gTest;

        private global::C1.Win.C1Ribbon.RibbonButton _cmdTest;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonButton cmdTest
        {
            get
            {
                return _cmdTest;
            }
            set
            {
                if (_cmdTest is not null)
                {
                    _cmdTest.Click -= cmdTest_Click;
                }

                _cmdTest = value;
                if (_cmdTest is not null)
                {
                    _cmdTest.Click += cmdTest_Click;
                }
            }
        }

        private System.Windows.Forms.ToolStripButton _toolText3D;

        internal System.Windows.Forms.ToolStripButton toolText3D
        {
            get
            {
                return _toolText3D;
            }
            set
            {
                if (_toolText3D is not null)
                {
                    _toolText3D.Click -= toolText3D_Click;
                }

                _toolText3D = value;
                if (_toolText3D is not null)
                {
                    _toolText3D.Click += toolText3D_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonGroup _gMask;
        private global::C1.Win.C1Ribbon.RibbonMenu _mnuMask;

        private global::C1.Win.C1Ribbon.RibbonToggleButton _cmdWordWrapping;
#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        private System.Windows.Forms.ToolStripButton _toolTicker;

        internal System.Windows.Forms.ToolStripButton toolTicker
        {
            get
            {
                return _toolTicker;
            }
            set
            {
                if (_toolTicker is not null)
                {
                    _toolTicker.Click -= toolTicker_Click;
                }

                _toolTicker = value;
                if (_toolTicker is not null)
                {
                    _toolTicker.Click += toolTicker_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonGroup _gGeometry;

        private global::C1.Win.C1Ribbon.RibbonGallery _galGeometry;

        private global::C1.Win.C1Ribbon.RibbonGroup _gClock;

        private global::C1.Win.C1Ribbon.RibbonToolBar _tlbClock;

        private global::C1.Win.C1Ribbon.RibbonButton _cmdClockPlay;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonButton cmdClockPlay
        {
            get
            {
                return _cmdClockPlay;
            }
            set
            {
                if (_cmdClockPlay is not null)
                {
                    _cmdClockPlay.Click -= cmdClockPlay_Click;
                }

                _cmdClockPlay = value;
                if (_cmdClockPlay is not null)
                {
                    _cmdClockPlay.Click += cmdClockPlay_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonButton _cmdClockPause;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonButton cmdClockPause
        {
            get
            {
                return _cmdClockPause;
            }
            set
            {
                if (_cmdClockPause is not null)
                {
                    _cmdClockPause.Click -= cmdClockPause_Click;
                }

                _cmdClockPause = value;
                if (_cmdClockPause is not null)
                {
                    _cmdClockPause.Click += cmdClockPause_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonGroup _gDirection;

        private UIDirectionControlHost _UiDirectionControlHost1;

        private global::C1.Win.C1Ribbon.RibbonToggleButton _cmdUppercase;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonToggleButton cmdUppercase
        {
            get
            {
                return _cmdUppercase;
            }
            set
            {
                if (_cmdUppercase is not null)
                {
                    _cmdUppercase.Click -= cmdUppercase_Click;
                }

                _cmdUppercase = value;
                if (_cmdUppercase is not null)
                {
                    _cmdUppercase.Click += cmdUppercase_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonGroup _gTransitionOptionsContinuous;

        private global::C1.Win.C1Ribbon.RibbonComboBox _cboTransitionSpeed;

        private global::C1.Win.C1Ribbon.RibbonGroup _gRotate;

        private global::C1.Win.C1Ribbon.RibbonGroup _gOpacity;

        private UITrackBarControlHost _tbTransparencyHost;

        private global::C1.Win.C1Ribbon.RibbonToggleButton _tbTransition1;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonToggleButton tbTransition1
        {
            get
            {
                return _tbTransition1;
            }
            set
            {
                if (_tbTransition1 is not null)
                {
                    _tbTransition1.Click -= tbTransition1_Click;
                }

                _tbTransition1 = value;
                if (_tbTransition1 is not null)
                {
                    _tbTransition1.Click += tbTransition1_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonToggleButton _tbTransition2;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonToggleButton tbTransition2
        {
            get
            {
                return _tbTransition2;
            }
            set
            {
                if (_tbTransition2 is not null)
                {
                    _tbTransition2.Click -= tbTransition2_Click;
                }

                _tbTransition2 = value;
                if (_tbTransition2 is not null)
                {
                    _tbTransition2.Click += tbTransition2_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonToggleButton _tbTransition3;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonToggleButton tbTransition3
        {
            get
            {
                return _tbTransition3;
            }
            set
            {
                if (_tbTransition3 is not null)
                {
                    _tbTransition3.Click -= tbTransition3_Click;
                }

                _tbTransition3 = value;
                if (_tbTransition3 is not null)
                {
                    _tbTransition3.Click += tbTransition3_Click;
                }
            }
        }
#endif

        private UIDragNumberBoxHost _txtLocationX;
        private UIDragNumberBoxHost _txtLocationY;
        private UIDragNumberBoxHost _txtLocationZ;
        private UIDragNumberBoxHost _txtRotateX;
        private UIDragNumberBoxHost _txtRotateY;
        private UIDragNumberBoxHost _txtRotateZ;
        private UIDragNumberBoxHost _txtDimensionsWidth;
        private UIDragNumberBoxHost _txtDimensionsHeight;
        private UIDragNumberBoxHost _txtDimensionsDepth;
        private UIDragNumberBoxHost _txtRadiusX;
        private UIDragNumberBoxHost _txtRadiusY;
        private global::C1.Win.C1Ribbon.RibbonTab _tStyles;
        private global::C1.Win.C1Ribbon.RibbonGroup _gStyleOptions;

        private global::C1.Win.C1Ribbon.RibbonGroup _gStyles;

        private global::C1.Win.C1Ribbon.RibbonGallery _galStyles;

        private global::C1.Win.C1Ribbon.RibbonMenu _mnuStyleSets;

        private global::C1.Win.C1Ribbon.RibbonSplitButton _cmdUndoSmall;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        /// <summary>
        /// The small and big undo split buttons route MenuButtonClick to the same
        /// cmdUndo_MenuButtonClick, while each has its own ButtonClick handler. Unhooking here
        /// removes only this button's subscription, and the other button keeps calling the shared
        /// handler.
        /// </summary>
        internal global::C1.Win.C1Ribbon.RibbonSplitButton cmdUndoSmall
        {
            get
            {
                return _cmdUndoSmall;
            }
            set
            {
                if (_cmdUndoSmall is not null)
                {
                    _cmdUndoSmall.ButtonClick -= cmdUndoSmall_ButtonClick;
                    _cmdUndoSmall.MenuButtonClick -= cmdUndo_MenuButtonClick;
                }

                _cmdUndoSmall = value;
                if (_cmdUndoSmall is not null)
                {
                    _cmdUndoSmall.ButtonClick += cmdUndoSmall_ButtonClick;
                    _cmdUndoSmall.MenuButtonClick += cmdUndo_MenuButtonClick;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonSplitButton _cmdRedoSmall;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        /// <summary>
        /// Same sharing as undo. cmdRedo_MenuButtonClick is attached to the menu part of both redo
        /// split buttons, and each main part has its own ButtonClick handler.
        /// </summary>
        internal global::C1.Win.C1Ribbon.RibbonSplitButton cmdRedoSmall
        {
            get
            {
                return _cmdRedoSmall;
            }
            set
            {
                if (_cmdRedoSmall is not null)
                {
                    _cmdRedoSmall.ButtonClick -= cmdRedoSmall_ButtonClick;
                    _cmdRedoSmall.MenuButtonClick -= cmdRedo_MenuButtonClick;
                }

                _cmdRedoSmall = value;
                if (_cmdRedoSmall is not null)
                {
                    _cmdRedoSmall.ButtonClick += cmdRedoSmall_ButtonClick;
                    _cmdRedoSmall.MenuButtonClick += cmdRedo_MenuButtonClick;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonMenu _mnuTextAutoSize;

        private global::C1.Win.C1Ribbon.RibbonGroup _gTicker;

        private global::C1.Win.C1Ribbon.RibbonComboBox _cboTickerType;

        private global::C1.Win.C1Ribbon.RibbonComboBox _cboTickerSpeed;

        private global::C1.Win.C1Ribbon.RibbonComboBox _cboTickerDirection;
        private global::C1.Win.C1Ribbon.RibbonTab _tData;
        private global::C1.Win.C1Ribbon.RibbonGroup _gData;

        private global::C1.Win.C1Ribbon.RibbonCheckBox _chkDataHidden;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonCheckBox chkDataHidden
        {
            get
            {
                return _chkDataHidden;
            }
            set
            {
                if (_chkDataHidden is not null)
                {
                    _chkDataHidden.CheckChanged -= chkDataHidden_CheckChanged;
                }

                _chkDataHidden = value;
                if (_chkDataHidden is not null)
                {
                    _chkDataHidden.CheckChanged += chkDataHidden_CheckChanged;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonCheckBox _chkDataNoEvents;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonCheckBox chkDataNoEvents
        {
            get
            {
                return _chkDataNoEvents;
            }
            set
            {
                if (_chkDataNoEvents is not null)
                {
                    _chkDataNoEvents.CheckChanged -= chkDataNoEvents_CheckChanged;
                }

                _chkDataNoEvents = value;
                if (_chkDataNoEvents is not null)
                {
                    _chkDataNoEvents.CheckChanged += chkDataNoEvents_CheckChanged;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonGroup _gCrop;
        private global::C1.Win.C1Ribbon.RibbonToolBar _RibbonToolBar2;
        private UITrackBarControlHost _tbCropX0;

        private UITrackBarControlHost _tbCropX1;
        private global::C1.Win.C1Ribbon.RibbonToolBar _RibbonToolBar3;
        private UITrackBarControlHost _tbCropY0;

        private UITrackBarControlHost _tbCropY1;
        private global::C1.Win.C1Ribbon.RibbonToolBar _RibbonToolBar4;

        private UITrackBarControlHost _tbCropFeather;
        private global::C1.Win.C1Ribbon.RibbonButton _cmdPrevEvent;

        private global::C1.Win.C1Ribbon.RibbonButton _cmdNextEvent;

        private global::C1.Win.C1Ribbon.RibbonGroup _gImage;

        private global::C1.Win.C1Ribbon.RibbonToolBar _tbImage;

        private global::C1.Win.C1Ribbon.RibbonButton _cmdImageBrowse;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonButton cmdImageBrowse
        {
            get
            {
                return _cmdImageBrowse;
            }
            set
            {
                if (_cmdImageBrowse is not null)
                {
                    _cmdImageBrowse.Click -= cmdImageBrowse_Click;
                }

                _cmdImageBrowse = value;
                if (_cmdImageBrowse is not null)
                {
                    _cmdImageBrowse.Click += cmdImageBrowse_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonComboBox _cboImageSize;
        private global::C1.Win.C1Ribbon.RibbonButton _cmdGroup;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonButton cmdGroup
        {
            get
            {
                return _cmdGroup;
            }
            set
            {
                if (_cmdGroup is not null)
                {
                    _cmdGroup.Click -= cmdGroup_Click;
                }

                _cmdGroup = value;
                if (_cmdGroup is not null)
                {
                    _cmdGroup.Click += cmdGroup_Click;
                }
            }
        }
#endif

        private System.Windows.Forms.ToolTip _ToolTip1;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        /// <summary>
        /// ToolTip.Popup is raised before each tip is shown. Its PopupEventArgs lets ToolTip1_Popup
        /// change the tip's size or set Cancel to suppress it.
        /// </summary>
        internal System.Windows.Forms.ToolTip ToolTip1
        {
            get
            {
                return _ToolTip1;
            }
            set
            {
                if (_ToolTip1 is not null)
                {
                    _ToolTip1.Popup -= ToolTip1_Popup;
                }

                _ToolTip1 = value;
                if (_ToolTip1 is not null)
                {
                    _ToolTip1.Popup += ToolTip1_Popup;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonButton _cmdCutSmall;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonButton cmdCutSmall
        {
            get
            {
                return _cmdCutSmall;
            }
            set
            {
                if (_cmdCutSmall is not null)
                {
                    _cmdCutSmall.Click -= cmdCutSmall_Click;
                }

                _cmdCutSmall = value;
                if (_cmdCutSmall is not null)
                {
                    _cmdCutSmall.Click += cmdCutSmall_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonButton _cmdCopySmall;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonButton cmdCopySmall
        {
            get
            {
                return _cmdCopySmall;
            }
            set
            {
                if (_cmdCopySmall is not null)
                {
                    _cmdCopySmall.Click -= cmdCopySmall_Click;
                }

                _cmdCopySmall = value;
                if (_cmdCopySmall is not null)
                {
                    _cmdCopySmall.Click += cmdCopySmall_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonButton _cmdPasteSmall;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonButton cmdPasteSmall
        {
            get
            {
                return _cmdPasteSmall;
            }
            set
            {
                if (_cmdPasteSmall is not null)
                {
                    _cmdPasteSmall.Click -= cmdPasteSmall_Click;
                }

                _cmdPasteSmall = value;
                if (_cmdPasteSmall is not null)
                {
                    _cmdPasteSmall.Click += cmdPasteSmall_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonSeparator _RibbonSeparator3;

        private global::C1.Win.C1Ribbon.RibbonMenu _mnuStoryboardTools;

        private global::C1.Win.C1Ribbon.RibbonMenu _mnuStoryboardCopyTo;

        private global::C1.Win.C1Ribbon.RibbonLabel _lblFormat;
        private global::C1.Win.C1Ribbon.RibbonSeparator _RibbonSeparator4;

        private global::C1.Win.C1Ribbon.RibbonListItem _lstRecent;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        /// <summary>
        /// The recent-files list item has a single Click handler, moved from the old item to the
        /// new one like the other wrappers.
        /// </summary>
        internal global::C1.Win.C1Ribbon.RibbonListItem lstRecent
        {
            get
            {
                return _lstRecent;
            }
            set
            {
                if (_lstRecent is not null)
                {
                    _lstRecent.Click -= lstRecent_Click;
                }

                _lstRecent = value;
                if (_lstRecent is not null)
                {
                    _lstRecent.Click += lstRecent_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonGroup _gAdvanced;

        private global::C1.Win.C1Ribbon.RibbonComboBox _cboCompositingMode;

        private global::C1.Win.C1Ribbon.RibbonButton _cmdTest2;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonButton cmdTest2
        {
            get
            {
                return _cmdTest2;
            }
            set
            {
                if (_cmdTest2 is not null)
                {
                    _cmdTest2.Click -= cmdTest2_Click;
                }

                _cmdTest2 = value;
                if (_cmdTest2 is not null)
                {
                    _cmdTest2.Click += cmdTest2_Click;
                }
            }
        }

        private System.Windows.Forms.ToolStripButton _toolTriangle;

        internal System.Windows.Forms.ToolStripButton toolTriangle
        {
            get
            {
                return _toolTriangle;
            }
            set
            {
                if (_toolTriangle is not null)
                {
                    _toolTriangle.Click -= toolTriangle_Click;
                }

                _toolTriangle = value;
                if (_toolTriangle is not null)
                {
                    _toolTriangle.Click += toolTriangle_Click;
                }
            }
        }

        private System.Windows.Forms.ToolStripButton _toolRightTriangle;

        internal System.Windows.Forms.ToolStripButton toolRightTriangle
        {
            get
            {
                return _toolRightTriangle;
            }
            set
            {
                if (_toolRightTriangle is not null)
                {
                    _toolRightTriangle.Click -= toolRightTriangle_Click;
                }

                _toolRightTriangle = value;
                if (_toolRightTriangle is not null)
                {
                    _toolRightTriangle.Click += toolRightTriangle_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonGroup _gPlayback;

        private global::C1.Win.C1Ribbon.RibbonToolBar _tPlayback1;

        private global::C1.Win.C1Ribbon.RibbonComboBox _cboTransition;

        private global::C1.Win.C1Ribbon.RibbonGroup _gUndo;
        private global::C1.Win.C1Ribbon.RibbonGroup _gClipboard;

        private global::C1.Win.C1Ribbon.RibbonButton _cmdCut;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonButton cmdCut
        {
            get
            {
                return _cmdCut;
            }
            set
            {
                if (_cmdCut is not null)
                {
                    _cmdCut.Click -= cmdCut_Click;
                }

                _cmdCut = value;
                if (_cmdCut is not null)
                {
                    _cmdCut.Click += cmdCut_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonButton _cmdCopy;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonButton cmdCopy
        {
            get
            {
                return _cmdCopy;
            }
            set
            {
                if (_cmdCopy is not null)
                {
                    _cmdCopy.Click -= cmdCopy_Click;
                }

                _cmdCopy = value;
                if (_cmdCopy is not null)
                {
                    _cmdCopy.Click += cmdCopy_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonButton _cmdPaste;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        internal global::C1.Win.C1Ribbon.RibbonButton cmdPaste
        {
            get
            {
                return _cmdPaste;
            }
            set
            {
                if (_cmdPaste is not null)
                {
                    _cmdPaste.Click -= cmdPaste_Click;
                }

                _cmdPaste = value;
                if (_cmdPaste is not null)
                {
                    _cmdPaste.Click += cmdPaste_Click;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonSplitButton _cmdUndoBig;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        /// <summary>
        /// Shares cmdUndo_MenuButtonClick with cmdUndoSmall. Its ButtonClick goes to
        /// cmdUndoBig_ButtonClick, kept separate from the small button's handler.
        /// </summary>
        internal global::C1.Win.C1Ribbon.RibbonSplitButton cmdUndoBig
        {
            get
            {
                return _cmdUndoBig;
            }
            set
            {
                if (_cmdUndoBig is not null)
                {
                    _cmdUndoBig.ButtonClick -= cmdUndoBig_ButtonClick;
                    _cmdUndoBig.MenuButtonClick -= cmdUndo_MenuButtonClick;
                }

                _cmdUndoBig = value;
                if (_cmdUndoBig is not null)
                {
                    _cmdUndoBig.ButtonClick += cmdUndoBig_ButtonClick;
                    _cmdUndoBig.MenuButtonClick += cmdUndo_MenuButtonClick;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonSplitButton _cmdRedoBig;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        /// <summary>
        /// Shares cmdRedo_MenuButtonClick with cmdRedoSmall. Its ButtonClick goes to its own
        /// cmdRedoBig_ButtonClick.
        /// </summary>
        internal global::C1.Win.C1Ribbon.RibbonSplitButton cmdRedoBig
        {
            get
            {
                return _cmdRedoBig;
            }
            set
            {
                if (_cmdRedoBig is not null)
                {
                    _cmdRedoBig.ButtonClick -= cmdRedoBig_ButtonClick;
                    _cmdRedoBig.MenuButtonClick -= cmdRedo_MenuButtonClick;
                }

                _cmdRedoBig = value;
                if (_cmdRedoBig is not null)
                {
                    _cmdRedoBig.ButtonClick += cmdRedoBig_ButtonClick;
                    _cmdRedoBig.MenuButtonClick += cmdRedo_MenuButtonClick;
                }
            }
        }
#endif

        private global::C1.Win.C1Ribbon.RibbonButton _cmdSkewReset;
        private global::C1.Win.C1Ribbon.RibbonButton _cmdCropReset;
        private global::C1.Win.C1Ribbon.RibbonButton _cmdRadiusReset;

#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        private global::C1.Win.C1Ribbon.RibbonToggleButton _cmdSafeAreas;
#endif

        private System.Windows.Forms.ContextMenuStrip _ctxRightClick;
        private GraphicsUI.UIButton _cmdPlayTransitions;
        private GraphicsUI.UIButton _cmdPlayInOutTransitions;
        private global::C1.Win.C1Ribbon.RibbonToolBar _RibbonToolBar5;
        private global::C1.Win.C1Ribbon.RibbonGroup _gTransitionExtra;

        private global::C1.Win.C1Ribbon.RibbonComboBox _cboAxis;
#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        private System.Windows.Forms.HScrollBar _ContentHScroll;

        /// <summary>
        /// ScrollBar.ValueChanged fires for programmatic changes to Value as well as for user
        /// scrolling. Code that sets Value on either scrollbar therefore re-enters a ValueChanged
        /// handler. Setting Value outside Minimum..Maximum throws ArgumentOutOfRangeException.
        /// </summary>
        internal System.Windows.Forms.HScrollBar ContentHScroll
        {
            get
            {
                return _ContentHScroll;
            }
            set
            {
                if (_ContentHScroll is not null)
                {
                    _ContentHScroll.ValueChanged -= ContentHScroll_ValueChanged;
                }

                _ContentHScroll = value;
                if (_ContentHScroll is not null)
                {
                    _ContentHScroll.ValueChanged += ContentHScroll_ValueChanged;
                }
            }
        }

        private System.Windows.Forms.VScrollBar _ContentVScroll;

        /// <summary>
        /// Same behavior as the horizontal bar. Any code that writes Value triggers
        /// ContentVScroll_ValueChanged, and the value must stay within Minimum..Maximum.
        /// </summary>
        internal System.Windows.Forms.VScrollBar ContentVScroll
        {
            get
            {
                return _ContentVScroll;
            }
            set
            {
                if (_ContentVScroll is not null)
                {
                    _ContentVScroll.ValueChanged -= ContentVScroll_ValueChanged;
                }

                _ContentVScroll = value;
                if (_ContentVScroll is not null)
                {
                    _ContentVScroll.ValueChanged += ContentVScroll_ValueChanged;
                }
            }
        }

        private global::C1.Win.C1Ribbon.RibbonButton _cmdFitWindow;
#endif
        private global::C1.Win.C1Ribbon.RibbonToggleButton _cmdRTL;
        private global::C1.Win.C1Ribbon.RibbonComboBox _cboFontWeight;
#if FRMMAIN_F1 // never defined: repeats frmmain.SetupAndFiles.cs, frmmain.ViewAndControls.cs or the designer files, or hooks handlers that exist nowhere
        private global::C1.Win.C1Ribbon.RibbonToggleButton _cmdAlignLock;

        private global::C1.Win.C1Ribbon.RibbonButton _cmdAnimationReport;

        internal global::C1.Win.C1Ribbon.RibbonButton cmdAnimationReport
        {
            get
            {
                return _cmdAnimationReport;
            }
            set
            {
                if (_cmdAnimationReport is not null)
                {
                    _cmdAnimationReport.Click -= cmdAnimationReport_Click;
                }

                _cmdAnimationReport = value;
                if (_cmdAnimationReport is not null)
                {
                    _cmdAnimationReport.Click += cmdAnimationReport_Click;
                }
            }
        }

        private global::C1.Win.C1Ribbon.RibbonButton _cmdResize;
        private global::C1.Win.C1Ribbon.RibbonComboBox _cboStrokeCorners;
        private System.Windows.Forms.ToolStripButton _toolQRCode;

        internal System.Windows.Forms.ToolStripButton toolQRCode
        {
            get
            {
                return _toolQRCode;
            }
            set
            {
                if (_toolQRCode is not null)
                {
                    _toolQRCode.Click -= toolQRCode_Click;
                }

                _toolQRCode = value;
                if (_toolQRCode is not null)
                {
                    _toolQRCode.Click += toolQRCode_Click;
                }
            }
        }

        private global::C1.Win.C1Ribbon.RibbonCheckBox _chkDataVisible;
        private global::C1.Win.C1Ribbon.RibbonGroup _gBounding;
        private global::C1.Win.C1Ribbon.RibbonMenu _mnuBoundingSource;
        private global::C1.Win.C1Ribbon.RibbonSeparator _RibbonSeparator5;
        private global::C1.Win.C1Ribbon.RibbonSeparator _RibbonSeparator6;
        private UIDragNumberBoxHost _txtBoundingX0;

        private UIDragNumberBoxHost _txtBoundingX1;
        private UIDragNumberBoxHost _txtBoundingY0;

        private UIDragNumberBoxHost _txtBoundingY1;
        private global::C1.Win.C1Ribbon.RibbonMenu _mnuTextLineHeight;
#endif
    }
}
