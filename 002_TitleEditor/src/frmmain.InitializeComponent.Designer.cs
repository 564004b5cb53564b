using GraphicsEngine;
using GraphicsUI;
using C1.Win.C1Ribbon;
using System.Drawing;
using System.Windows.Forms;

namespace TitleEditor
{
    public partial class frmmain : Form
    {
        //Required by the Windows Form Designer
        private System.ComponentModel.IContainer components;

        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmmain));
            this.timTick = new System.Windows.Forms.Timer(this.components);
            this.pContent = new System.Windows.Forms.Panel();
            this.ContentHScroll = new System.Windows.Forms.HScrollBar();
            this.ContentVScroll = new System.Windows.Forms.VScrollBar();
            this.pctPreview = new UIRenderTarget();
            this.pLayers = new System.Windows.Forms.Panel();
            this.pObjectsHolder = new UIObjectPanel();
            this.oObjects = new UIObjectList();
            this.pLayersToolbar = new System.Windows.Forms.Panel();
            this.cmdPlayInOutTransitions = new GraphicsUI.UIButton();
            this.cmdPlayTransitions = new GraphicsUI.UIButton();
            this.cmdDeleteObject = new GraphicsUI.UIButton();
            this.cmdAddObject = new GraphicsUI.UIButton();
            this.pTools = new System.Windows.Forms.Panel();
            this.tControls = new System.Windows.Forms.ToolStrip();
            this.toolCursor = new System.Windows.Forms.ToolStripButton();
            this.toolText = new System.Windows.Forms.ToolStripButton();
            this.toolRectangle = new System.Windows.Forms.ToolStripButton();
            this.toolEllipse = new System.Windows.Forms.ToolStripButton();
            this.toolTriangle = new System.Windows.Forms.ToolStripButton();
            this.toolRightTriangle = new System.Windows.Forms.ToolStripButton();
            this.toolImage = new System.Windows.Forms.ToolStripButton();
            this.toolText3D = new System.Windows.Forms.ToolStripButton();
            this.toolTicker = new System.Windows.Forms.ToolStripButton();
            this.toolQRCode = new System.Windows.Forms.ToolStripButton();
            this.rMenu = new C1.Win.C1Ribbon.C1Ribbon();
            this.rAppMenu = new C1.Win.C1Ribbon.RibbonApplicationMenu();
            this.RibbonSeparatorLang = new C1.Win.C1Ribbon.RibbonSeparator();
            this.mnuLanguage = new C1.Win.C1Ribbon.RibbonMenu();
            this.cmdNew = new C1.Win.C1Ribbon.RibbonButton();
            this.cmdOpen = new C1.Win.C1Ribbon.RibbonButton();
            this.cmdSave = new C1.Win.C1Ribbon.RibbonButton();
            this.cmdSaveAs = new C1.Win.C1Ribbon.RibbonButton();
            this.cmdSavedCast = new C1.Win.C1Ribbon.RibbonButton();
            this.RibbonSeparator1 = new C1.Win.C1Ribbon.RibbonSeparator();
            this.cmdImportPSD = new C1.Win.C1Ribbon.RibbonButton();
            this.cmdExportPNG = new C1.Win.C1Ribbon.RibbonButton();
            this.cmdResize = new C1.Win.C1Ribbon.RibbonButton();
            this.lstRecent = new C1.Win.C1Ribbon.RibbonListItem();
            this.RibbonBottomToolBar1 = new C1.Win.C1Ribbon.RibbonBottomToolBar();
            this.RibbonConfigToolBar1 = new C1.Win.C1Ribbon.RibbonConfigToolBar();
            this.RibbonSeparator4 = new C1.Win.C1Ribbon.RibbonSeparator();
            this.cmdCutSmall = new C1.Win.C1Ribbon.RibbonButton();
            this.cmdCopySmall = new C1.Win.C1Ribbon.RibbonButton();
            this.cmdPasteSmall = new C1.Win.C1Ribbon.RibbonButton();
            this.RibbonSeparator3 = new C1.Win.C1Ribbon.RibbonSeparator();
            this.cmdUndoSmall = new C1.Win.C1Ribbon.RibbonSplitButton();
            this.cmdRedoSmall = new C1.Win.C1Ribbon.RibbonSplitButton();
            this.RibbonQat1 = new C1.Win.C1Ribbon.RibbonQat();
            this.rHome = new C1.Win.C1Ribbon.RibbonTab();
            this.gUndo = new C1.Win.C1Ribbon.RibbonGroup();
            this.cmdUndoBig = new C1.Win.C1Ribbon.RibbonSplitButton();
            this.cmdRedoBig = new C1.Win.C1Ribbon.RibbonSplitButton();
            this.gClipboard = new C1.Win.C1Ribbon.RibbonGroup();
            this.cmdCut = new C1.Win.C1Ribbon.RibbonButton();
            this.cmdCopy = new C1.Win.C1Ribbon.RibbonButton();
            this.cmdPaste = new C1.Win.C1Ribbon.RibbonButton();
            this.gFont = new C1.Win.C1Ribbon.RibbonGroup();
            this.rtFont = new C1.Win.C1Ribbon.RibbonToolBar();
            this.cboRFontName = new UIFontControlHost();
            this.cboRFontSize = new UIComboControlHost();
            this.rtFontStyle = new C1.Win.C1Ribbon.RibbonToolBar();
            this.cboFontWeight = new C1.Win.C1Ribbon.RibbonComboBox();
            this.cmdItalic = new C1.Win.C1Ribbon.RibbonToggleButton();
            this.cmdUnderline = new C1.Win.C1Ribbon.RibbonToggleButton();
            this.cmdStrikethrough = new C1.Win.C1Ribbon.RibbonToggleButton();
            this.cmdUppercase = new C1.Win.C1Ribbon.RibbonToggleButton();
            this.cmdRTL = new C1.Win.C1Ribbon.RibbonToggleButton();
            this.gText = new C1.Win.C1Ribbon.RibbonGroup();
            this.tblTextHAlign = new C1.Win.C1Ribbon.RibbonToolBar();
            this.cmdTextLeft = new C1.Win.C1Ribbon.RibbonToggleButton();
            this.cmdTextCenter = new C1.Win.C1Ribbon.RibbonToggleButton();
            this.cmdTextRight = new C1.Win.C1Ribbon.RibbonToggleButton();
            this.cmdTextJustify = new C1.Win.C1Ribbon.RibbonToggleButton();
            this.tblTextValign = new C1.Win.C1Ribbon.RibbonToolBar();
            this.cmdTextVAlignTop = new C1.Win.C1Ribbon.RibbonToggleButton();
            this.cmdTextVAlignMiddle = new C1.Win.C1Ribbon.RibbonToggleButton();
            this.cmdTextVAlignBottom = new C1.Win.C1Ribbon.RibbonToggleButton();
            this.cmdWordWrapping = new C1.Win.C1Ribbon.RibbonToggleButton();
            this.mnuTextAutoSize = new C1.Win.C1Ribbon.RibbonMenu();
            this.mnuTextLineHeight = new C1.Win.C1Ribbon.RibbonMenu();
            this.gFillBrush = new C1.Win.C1Ribbon.RibbonGroup();
            this.mnuFillBrush = new C1.Win.C1Ribbon.RibbonMenu();
            this.RibbonColorPickerItem1 = new C1.Win.C1Ribbon.RibbonColorPickerItem();
            this.RibbonMenu2 = new C1.Win.C1Ribbon.RibbonMenu();
            this.RibbonButton1 = new C1.Win.C1Ribbon.RibbonButton();
            this.RibbonGallery1 = new C1.Win.C1Ribbon.RibbonGallery();
            this.RibbonGalleryItem1 = new C1.Win.C1Ribbon.RibbonGalleryItem();
            this.gStrokeBrush = new C1.Win.C1Ribbon.RibbonGroup();
            this.cboStrokeThickness = new C1.Win.C1Ribbon.RibbonComboBox();
            this.cboStrokeStyle = new C1.Win.C1Ribbon.RibbonComboBox();
            this.cboStrokeCorners = new C1.Win.C1Ribbon.RibbonComboBox();
            this.mnuStrokeBrush = new C1.Win.C1Ribbon.RibbonMenu();
            this.RibbonColorPickerItem11 = new C1.Win.C1Ribbon.RibbonColorPickerItem();
            this.RibbonMenu21 = new C1.Win.C1Ribbon.RibbonMenu();
            this.RibbonButton11 = new C1.Win.C1Ribbon.RibbonButton();
            this.RibbonGallery11 = new C1.Win.C1Ribbon.RibbonGallery();
            this.RibbonGalleryItem11 = new C1.Win.C1Ribbon.RibbonGalleryItem();
            this.gImage = new C1.Win.C1Ribbon.RibbonGroup();
            this.tbImage = new C1.Win.C1Ribbon.RibbonToolBar();
            this.cmdImageBrowse = new C1.Win.C1Ribbon.RibbonButton();
            this.cboImageSize = new C1.Win.C1Ribbon.RibbonComboBox();
            this.gArrange = new C1.Win.C1Ribbon.RibbonGroup();
            this.cmdBringForward = new C1.Win.C1Ribbon.RibbonSplitButton();
            this.cmdSendBackward = new C1.Win.C1Ribbon.RibbonSplitButton();
            this.mnuAlign = new C1.Win.C1Ribbon.RibbonMenu();
            this.cmdAlignLeft = new C1.Win.C1Ribbon.RibbonButton();
            this.cmdAlignCenter = new C1.Win.C1Ribbon.RibbonButton();
            this.cmdAlignRight = new C1.Win.C1Ribbon.RibbonButton();
            this.sepAlign = new C1.Win.C1Ribbon.RibbonSeparator();
            this.cmdAlignTop = new C1.Win.C1Ribbon.RibbonButton();
            this.cmdAlignMiddle = new C1.Win.C1Ribbon.RibbonButton();
            this.cmdAlignBottom = new C1.Win.C1Ribbon.RibbonButton();
            this.RibbonToolBar1 = new C1.Win.C1Ribbon.RibbonToolBar();
            this.mnuDock = new C1.Win.C1Ribbon.RibbonMenu();
            this.cmdDockTop = new C1.Win.C1Ribbon.RibbonButton();
            this.cmdDockFill = new C1.Win.C1Ribbon.RibbonButton();
            this.cmdDockLeft = new C1.Win.C1Ribbon.RibbonButton();
            this.cmdDockRight = new C1.Win.C1Ribbon.RibbonButton();
            this.cmdDockBottom = new C1.Win.C1Ribbon.RibbonButton();
            this.cmdGroup = new C1.Win.C1Ribbon.RibbonButton();
            this.gTest = new C1.Win.C1Ribbon.RibbonGroup();
            this.cmdTest = new C1.Win.C1Ribbon.RibbonButton();
            this.cmdTest2 = new C1.Win.C1Ribbon.RibbonButton();
            this.tStyles = new C1.Win.C1Ribbon.RibbonTab();
            this.gStyleOptions = new C1.Win.C1Ribbon.RibbonGroup();
            this.mnuStyleSets = new C1.Win.C1Ribbon.RibbonMenu();
            this.gStyles = new C1.Win.C1Ribbon.RibbonGroup();
            this.galStyles = new C1.Win.C1Ribbon.RibbonGallery();
            this.rFormat = new C1.Win.C1Ribbon.RibbonTab();
            this.gLocation = new C1.Win.C1Ribbon.RibbonGroup();
            this.txtLocationX = new UIDragNumberBoxHost();
            this.txtLocationY = new UIDragNumberBoxHost();
            this.txtLocationZ = new UIDragNumberBoxHost();
            this.gRotate = new C1.Win.C1Ribbon.RibbonGroup();
            this.txtRotateX = new UIDragNumberBoxHost();
            this.txtRotateY = new UIDragNumberBoxHost();
            this.txtRotateZ = new UIDragNumberBoxHost();
            this.gDimensions = new C1.Win.C1Ribbon.RibbonGroup();
            this.txtDimensionsWidth = new UIDragNumberBoxHost();
            this.txtDimensionsHeight = new UIDragNumberBoxHost();
            this.txtDimensionsDepth = new UIDragNumberBoxHost();
            this.gRadius = new C1.Win.C1Ribbon.RibbonGroup();
            this.txtRadiusX = new UIDragNumberBoxHost();
            this.txtRadiusY = new UIDragNumberBoxHost();
            this.cmdRadiusReset = new C1.Win.C1Ribbon.RibbonButton();
            this.gGeometry = new C1.Win.C1Ribbon.RibbonGroup();
            this.galGeometry = new C1.Win.C1Ribbon.RibbonGallery();
            this.gTicker = new C1.Win.C1Ribbon.RibbonGroup();
            this.cboTickerType = new C1.Win.C1Ribbon.RibbonComboBox();
            this.cboTickerDirection = new C1.Win.C1Ribbon.RibbonComboBox();
            this.cboTickerSpeed = new C1.Win.C1Ribbon.RibbonComboBox();
            this.gBounding = new C1.Win.C1Ribbon.RibbonGroup();
            this.mnuBoundingSource = new C1.Win.C1Ribbon.RibbonMenu();
            this.RibbonSeparator6 = new C1.Win.C1Ribbon.RibbonSeparator();
            this.txtBoundingX0 = new UIDragNumberBoxHost();
            this.txtBoundingX1 = new UIDragNumberBoxHost();
            this.RibbonSeparator5 = new C1.Win.C1Ribbon.RibbonSeparator();
            this.txtBoundingY0 = new UIDragNumberBoxHost();
            this.txtBoundingY1 = new UIDragNumberBoxHost();
            this.gAdvanced = new C1.Win.C1Ribbon.RibbonGroup();
            this.cboCompositingMode = new C1.Win.C1Ribbon.RibbonComboBox();
            this.rEffects = new C1.Win.C1Ribbon.RibbonTab();
            this.gOpacity = new C1.Win.C1Ribbon.RibbonGroup();
            this.tbTransparencyHost = new UITrackBarControlHost();
            this.gShadow = new C1.Win.C1Ribbon.RibbonGroup();
            this.galShadow = new C1.Win.C1Ribbon.RibbonGallery();
            this.gReflections = new C1.Win.C1Ribbon.RibbonGroup();
            this.galReflection = new C1.Win.C1Ribbon.RibbonGallery();
            this.gSkew = new C1.Win.C1Ribbon.RibbonGroup();
            this.skewX = new UITrackBarControlHost();
            this.skewY = new UITrackBarControlHost();
            this.cmdSkewReset = new C1.Win.C1Ribbon.RibbonButton();
            this.gFlipEffect = new C1.Win.C1Ribbon.RibbonGroup();
            this.chkVertical = new C1.Win.C1Ribbon.RibbonCheckBox();
            this.chkHorizontal = new C1.Win.C1Ribbon.RibbonCheckBox();
            this.gMask = new C1.Win.C1Ribbon.RibbonGroup();
            this.mnuMask = new C1.Win.C1Ribbon.RibbonMenu();
            this.gCrop = new C1.Win.C1Ribbon.RibbonGroup();
            this.RibbonToolBar2 = new C1.Win.C1Ribbon.RibbonToolBar();
            this.tbCropX0 = new UITrackBarControlHost();
            this.tbCropX1 = new UITrackBarControlHost();
            this.RibbonToolBar3 = new C1.Win.C1Ribbon.RibbonToolBar();
            this.tbCropY0 = new UITrackBarControlHost();
            this.tbCropY1 = new UITrackBarControlHost();
            this.RibbonToolBar4 = new C1.Win.C1Ribbon.RibbonToolBar();
            this.tbCropFeather = new UITrackBarControlHost();
            this.cmdCropReset = new C1.Win.C1Ribbon.RibbonButton();
            this.rStoryboards = new C1.Win.C1Ribbon.RibbonTab();
            this.gClock = new C1.Win.C1Ribbon.RibbonGroup();
            this.tlbClock = new C1.Win.C1Ribbon.RibbonToolBar();
            this.cmdClockPause = new C1.Win.C1Ribbon.RibbonButton();
            this.cmdClockPlay = new C1.Win.C1Ribbon.RibbonButton();
            this.gPlayback = new C1.Win.C1Ribbon.RibbonGroup();
            this.cmdTransitionsPlayStop = new C1.Win.C1Ribbon.RibbonButton();
            this.cmdPlayInOut = new C1.Win.C1Ribbon.RibbonButton();
            this.gStoryboard = new C1.Win.C1Ribbon.RibbonGroup();
            this.tPlayback1 = new C1.Win.C1Ribbon.RibbonToolBar();
            this.cboTransition = new C1.Win.C1Ribbon.RibbonComboBox();
            this.RibbonToolBar5 = new C1.Win.C1Ribbon.RibbonToolBar();
            this.cmdPrevEvent = new C1.Win.C1Ribbon.RibbonButton();
            this.cmdNextEvent = new C1.Win.C1Ribbon.RibbonButton();
            this.mnuStoryboardTools = new C1.Win.C1Ribbon.RibbonMenu();
            this.mnuStoryboardCopyTo = new C1.Win.C1Ribbon.RibbonMenu();
            this.cmdAnimationReport = new C1.Win.C1Ribbon.RibbonButton();
            this.gTransitions = new C1.Win.C1Ribbon.RibbonGroup();
            this.tbTransition1 = new C1.Win.C1Ribbon.RibbonToggleButton();
            this.tbTransition2 = new C1.Win.C1Ribbon.RibbonToggleButton();
            this.tbTransition3 = new C1.Win.C1Ribbon.RibbonToggleButton();
            this.glTransitions = new C1.Win.C1Ribbon.RibbonGallery();
            this.gTransitionOptions = new C1.Win.C1Ribbon.RibbonGroup();
            this.cboTransitionDelay = new C1.Win.C1Ribbon.RibbonComboBox();
            this.cboTransitionDuration = new C1.Win.C1Ribbon.RibbonComboBox();
            this.cboAnimationStyle = new C1.Win.C1Ribbon.RibbonComboBox();
            this.chkReverse = new C1.Win.C1Ribbon.RibbonCheckBox();
            this.gTransitionOptionsContinuous = new C1.Win.C1Ribbon.RibbonGroup();
            this.cboTransitionSpeed = new C1.Win.C1Ribbon.RibbonComboBox();
            this.gDirection = new C1.Win.C1Ribbon.RibbonGroup();
            this.UiDirectionControlHost1 = new UIDirectionControlHost();
            this.gTransitionExtra = new C1.Win.C1Ribbon.RibbonGroup();
            this.cboAxis = new C1.Win.C1Ribbon.RibbonComboBox();
            this.tData = new C1.Win.C1Ribbon.RibbonTab();
            this.gData = new C1.Win.C1Ribbon.RibbonGroup();
            this.chkDataHidden = new C1.Win.C1Ribbon.RibbonCheckBox();
            this.chkDataNoEvents = new C1.Win.C1Ribbon.RibbonCheckBox();
            this.chkDataVisible = new C1.Win.C1Ribbon.RibbonCheckBox();
            this.RibbonTopToolBar1 = new C1.Win.C1Ribbon.RibbonTopToolBar();
            this.cStatusBar = new C1.Win.C1Ribbon.C1StatusBar();
            this.lblFormat = new C1.Win.C1Ribbon.RibbonLabel();
            this.lblFPS = new C1.Win.C1Ribbon.RibbonLabel();
            this.RibbonSeparator2 = new C1.Win.C1Ribbon.RibbonSeparator();
            this.lblPosition = new C1.Win.C1Ribbon.RibbonLabel();
            this.cmdSafeAreas = new C1.Win.C1Ribbon.RibbonToggleButton();
            this.cmdAlignLock = new C1.Win.C1Ribbon.RibbonToggleButton();
            this.tbZoom = new C1.Win.C1Ribbon.RibbonTrackBar();
            this.cmdFitWindow = new C1.Win.C1Ribbon.RibbonButton();
            this.ToolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.ctxRightClick = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.pContent.SuspendLayout();
            this.pLayers.SuspendLayout();
            this.pObjectsHolder.SuspendLayout();
            this.pLayersToolbar.SuspendLayout();
            this.pTools.SuspendLayout();
            this.tControls.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.rMenu)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cStatusBar)).BeginInit();
            this.SuspendLayout();
            // 
            // timTick
            // 
            this.timTick.Interval = 1000;
            // 
            // pContent
            // 
            this.pContent.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(64)))), ((int)(((byte)(64)))), ((int)(((byte)(64)))));
            this.pContent.Controls.Add(this.ContentHScroll);
            this.pContent.Controls.Add(this.ContentVScroll);
            this.pContent.Controls.Add(this.pctPreview);
            this.pContent.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pContent.Location = new System.Drawing.Point(38, 118);
            this.pContent.Name = "_pContent";
            this.pContent.Size = new System.Drawing.Size(1008, 493);
            this.pContent.TabIndex = 2;
            // 
            // ContentHScroll
            // 
            this.ContentHScroll.LargeChange = 500;
            this.ContentHScroll.Location = new System.Drawing.Point(269, 420);
            this.ContentHScroll.Maximum = 1500;
            this.ContentHScroll.Minimum = -1000;
            this.ContentHScroll.Name = "_ContentHScroll";
            this.ContentHScroll.Size = new System.Drawing.Size(463, 20);
            this.ContentHScroll.TabIndex = 4;
            this.ContentHScroll.Visible = false;
            // 
            // ContentVScroll
            // 
            this.ContentVScroll.LargeChange = 500;
            this.ContentVScroll.Location = new System.Drawing.Point(969, 48);
            this.ContentVScroll.Maximum = 1500;
            this.ContentVScroll.Minimum = -1000;
            this.ContentVScroll.Name = "_ContentVScroll";
            this.ContentVScroll.Size = new System.Drawing.Size(20, 305);
            this.ContentVScroll.TabIndex = 3;
            this.ContentVScroll.Visible = false;
            // 
            // pctPreview
            // 
            this.pctPreview.BackColor = System.Drawing.Color.Black;
            this.pctPreview.Location = new System.Drawing.Point(417, 71);
            this.pctPreview.Name = "_pctPreview";
            this.pctPreview.Size = new System.Drawing.Size(160, 90);
            this.pctPreview.TabIndex = 2;
            this.pctPreview.Text = "UiRenderTarget1";
            // 
            // pLayers
            // 
            this.pLayers.BackColor = System.Drawing.Color.Black;
            this.pLayers.Controls.Add(this.pObjectsHolder);
            this.pLayers.Controls.Add(this.pLayersToolbar);
            this.pLayers.Dock = System.Windows.Forms.DockStyle.Right;
            this.pLayers.Location = new System.Drawing.Point(1046, 118);
            this.pLayers.Name = "_pLayers";
            this.pLayers.Size = new System.Drawing.Size(231, 493);
            this.pLayers.TabIndex = 4;
            // 
            // pObjectsHolder
            // 
            this.pObjectsHolder.AutoScroll = true;
            this.pObjectsHolder.Controls.Add(this.oObjects);
            this.pObjectsHolder.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pObjectsHolder.Location = new System.Drawing.Point(0, 30);
            this.pObjectsHolder.Name = "_pObjectsHolder";
            this.pObjectsHolder.Size = new System.Drawing.Size(231, 463);
            this.pObjectsHolder.TabIndex = 2;
            // 
            // oObjects
            // 
            this.oObjects.AllowDrop = true;
            this.oObjects.Composition = null;
            this.oObjects.Dock = System.Windows.Forms.DockStyle.Top;
            this.oObjects.Location = new System.Drawing.Point(0, 0);
            this.oObjects.m_Text = null;
            this.oObjects.Name = "_oObjects";
            this.oObjects.Size = new System.Drawing.Size(231, 137);
            this.oObjects.TabIndex = 0;
            this.oObjects.Text = "UiLayers1";
            // 
            // pLayersToolbar
            // 
            this.pLayersToolbar.Controls.Add(this.cmdPlayInOutTransitions);
            this.pLayersToolbar.Controls.Add(this.cmdPlayTransitions);
            this.pLayersToolbar.Controls.Add(this.cmdDeleteObject);
            this.pLayersToolbar.Controls.Add(this.cmdAddObject);
            this.pLayersToolbar.Dock = System.Windows.Forms.DockStyle.Top;
            this.pLayersToolbar.Location = new System.Drawing.Point(0, 0);
            this.pLayersToolbar.Name = "_pLayersToolbar";
            this.pLayersToolbar.Size = new System.Drawing.Size(231, 30);
            this.pLayersToolbar.TabIndex = 1;
            // 
            // cmdPlayInOutTransitions
            // 
            this.cmdPlayInOutTransitions.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdPlayInOutTransitions.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(64)))), ((int)(((byte)(75)))), ((int)(((byte)(86)))));
            this.cmdPlayInOutTransitions.ExtraText = null;
            this.cmdPlayInOutTransitions.FlatAppearance.BorderColor = System.Drawing.Color.White;
            this.cmdPlayInOutTransitions.FlatAppearance.BorderSize = 0;
            this.cmdPlayInOutTransitions.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(213)))), ((int)(((byte)(225)))), ((int)(((byte)(242)))));
            this.cmdPlayInOutTransitions.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(213)))), ((int)(((byte)(225)))), ((int)(((byte)(242)))));
            this.cmdPlayInOutTransitions.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.cmdPlayInOutTransitions.ForeColor = System.Drawing.Color.White;
            this.cmdPlayInOutTransitions.Image = global::TitleEditor.My.Resources.Resources.InOut32;
            this.cmdPlayInOutTransitions.Location = new System.Drawing.Point(194, 3);
            this.cmdPlayInOutTransitions.Name = "_cmdPlayInOutTransitions";
            this.cmdPlayInOutTransitions.PaletteMode = GraphicsUI.UIButtonPaletteMode.InheritFlatStyle;
            this.cmdPlayInOutTransitions.Size = new System.Drawing.Size(33, 24);
            this.cmdPlayInOutTransitions.TabIndex = 3;
            this.ToolTip1.SetToolTip(this.cmdPlayInOutTransitions, global::TitleEditor.Lang.GetText("PlayTransitionInOut", ""));
            this.cmdPlayInOutTransitions.UseVisualStyleBackColor = true;
            // 
            // cmdPlayTransitions
            // 
            this.cmdPlayTransitions.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdPlayTransitions.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(64)))), ((int)(((byte)(75)))), ((int)(((byte)(86)))));
            this.cmdPlayTransitions.ExtraText = null;
            this.cmdPlayTransitions.FlatAppearance.BorderColor = System.Drawing.Color.White;
            this.cmdPlayTransitions.FlatAppearance.BorderSize = 0;
            this.cmdPlayTransitions.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(213)))), ((int)(((byte)(225)))), ((int)(((byte)(242)))));
            this.cmdPlayTransitions.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(213)))), ((int)(((byte)(225)))), ((int)(((byte)(242)))));
            this.cmdPlayTransitions.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.cmdPlayTransitions.ForeColor = System.Drawing.Color.White;
            this.cmdPlayTransitions.Image = global::TitleEditor.My.Resources.Resources.Play32;
            this.cmdPlayTransitions.Location = new System.Drawing.Point(155, 3);
            this.cmdPlayTransitions.Name = "_cmdPlayTransitions";
            this.cmdPlayTransitions.PaletteMode = GraphicsUI.UIButtonPaletteMode.InheritFlatStyle;
            this.cmdPlayTransitions.Size = new System.Drawing.Size(33, 24);
            this.cmdPlayTransitions.TabIndex = 2;
            this.ToolTip1.SetToolTip(this.cmdPlayTransitions, global::TitleEditor.Lang.GetText("PlayTransitionIn", ""));
            this.cmdPlayTransitions.UseVisualStyleBackColor = true;
            // 
            // cmdDeleteObject
            // 
            this.cmdDeleteObject.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(64)))), ((int)(((byte)(75)))), ((int)(((byte)(86)))));
            this.cmdDeleteObject.ExtraText = null;
            this.cmdDeleteObject.FlatAppearance.BorderColor = System.Drawing.Color.White;
            this.cmdDeleteObject.FlatAppearance.BorderSize = 0;
            this.cmdDeleteObject.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(213)))), ((int)(((byte)(225)))), ((int)(((byte)(242)))));
            this.cmdDeleteObject.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(213)))), ((int)(((byte)(225)))), ((int)(((byte)(242)))));
            this.cmdDeleteObject.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.cmdDeleteObject.ForeColor = System.Drawing.Color.White;
            this.cmdDeleteObject.Image = global::TitleEditor.My.Resources.Resources.minus;
            this.cmdDeleteObject.Location = new System.Drawing.Point(34, 3);
            this.cmdDeleteObject.Name = "_cmdDeleteObject";
            this.cmdDeleteObject.PaletteMode = GraphicsUI.UIButtonPaletteMode.InheritFlatStyle;
            this.cmdDeleteObject.Size = new System.Drawing.Size(24, 24);
            this.cmdDeleteObject.TabIndex = 1;
            this.ToolTip1.SetToolTip(this.cmdDeleteObject, global::TitleEditor.Lang.GetText("DeleteSelectedLayer", ""));
            this.cmdDeleteObject.UseVisualStyleBackColor = true;
            // 
            // cmdAddObject
            // 
            this.cmdAddObject.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(64)))), ((int)(((byte)(75)))), ((int)(((byte)(86)))));
            this.cmdAddObject.ExtraText = null;
            this.cmdAddObject.FlatAppearance.BorderColor = System.Drawing.Color.White;
            this.cmdAddObject.FlatAppearance.BorderSize = 0;
            this.cmdAddObject.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(213)))), ((int)(((byte)(225)))), ((int)(((byte)(242)))));
            this.cmdAddObject.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(213)))), ((int)(((byte)(225)))), ((int)(((byte)(242)))));
            this.cmdAddObject.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.cmdAddObject.ForeColor = System.Drawing.Color.White;
            this.cmdAddObject.Image = global::TitleEditor.My.Resources.Resources.plus;
            this.cmdAddObject.Location = new System.Drawing.Point(4, 3);
            this.cmdAddObject.Name = "_cmdAddObject";
            this.cmdAddObject.PaletteMode = GraphicsUI.UIButtonPaletteMode.InheritFlatStyle;
            this.cmdAddObject.Size = new System.Drawing.Size(24, 24);
            this.cmdAddObject.TabIndex = 0;
            this.ToolTip1.SetToolTip(this.cmdAddObject, global::TitleEditor.Lang.GetText("AddNewLayer", ""));
            this.cmdAddObject.UseVisualStyleBackColor = true;
            // 
            // pTools
            // 
            this.pTools.BackColor = System.Drawing.Color.Black;
            this.pTools.Controls.Add(this.tControls);
            this.pTools.Dock = System.Windows.Forms.DockStyle.Left;
            this.pTools.Location = new System.Drawing.Point(0, 118);
            this.pTools.Name = "_pTools";
            this.pTools.Size = new System.Drawing.Size(38, 493);
            this.pTools.TabIndex = 5;
            // 
            // tControls
            // 
            this.tControls.BackColor = System.Drawing.Color.Black;
            this.tControls.Dock = System.Windows.Forms.DockStyle.Left;
            this.tControls.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.tControls.ImageScalingSize = new System.Drawing.Size(32, 32);
            this.tControls.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolCursor,
            this.toolText,
            this.toolRectangle,
            this.toolEllipse,
            this.toolTriangle,
            this.toolRightTriangle,
            this.toolImage,
            this.toolText3D,
            this.toolTicker,
            this.toolQRCode});
            this.tControls.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow;
            this.tControls.Location = new System.Drawing.Point(0, 0);
            this.tControls.Name = "_tControls";
            this.tControls.Size = new System.Drawing.Size(37, 493);
            this.tControls.TabIndex = 0;
            this.tControls.Text = "ToolStrip1";
            // 
            // toolCursor
            // 
            this.toolCursor.Checked = true;
            this.toolCursor.CheckState = System.Windows.Forms.CheckState.Checked;
            this.toolCursor.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolCursor.Image = global::TitleEditor.My.Resources.Resources.toolarrow32;
            this.toolCursor.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolCursor.Name = "_toolCursor";
            this.toolCursor.Size = new System.Drawing.Size(34, 36);
            // 
            // toolText
            // 
            this.toolText.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolText.Image = global::TitleEditor.My.Resources.Resources.text32;
            this.toolText.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolText.Name = "_toolText";
            this.toolText.Size = new System.Drawing.Size(34, 36);
            this.toolText.Text = "TextBlock";
            this.toolText.ToolTipText = global::TitleEditor.Lang.GetText("TextBlock", "");
            // 
            // toolRectangle
            // 
            this.toolRectangle.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolRectangle.Image = global::TitleEditor.My.Resources.Resources.rectangle32;
            this.toolRectangle.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolRectangle.Name = "_toolRectangle";
            this.toolRectangle.Size = new System.Drawing.Size(34, 36);
            this.toolRectangle.Text = "Rectangle";
            this.toolRectangle.ToolTipText = global::TitleEditor.Lang.GetText("Rectangle", "");
            // 
            // toolEllipse
            // 
            this.toolEllipse.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolEllipse.Image = global::TitleEditor.My.Resources.Resources.ellipse32;
            this.toolEllipse.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolEllipse.Name = "_toolEllipse";
            this.toolEllipse.Size = new System.Drawing.Size(34, 36);
            this.toolEllipse.Text = "Ellipse";
            this.toolEllipse.ToolTipText = global::TitleEditor.Lang.GetText("Ellipse", "");
            // 
            // toolTriangle
            // 
            this.toolTriangle.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolTriangle.Image = global::TitleEditor.My.Resources.Resources.triangle32;
            this.toolTriangle.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolTriangle.Name = "_toolTriangle";
            this.toolTriangle.Size = new System.Drawing.Size(34, 36);
            this.toolTriangle.Text = "Triangle";
            this.toolTriangle.ToolTipText = global::TitleEditor.Lang.GetText("Triangle", "");
            // 
            // toolRightTriangle
            // 
            this.toolRightTriangle.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolRightTriangle.Image = global::TitleEditor.My.Resources.Resources.righttriangle32;
            this.toolRightTriangle.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolRightTriangle.Name = "_toolRightTriangle";
            this.toolRightTriangle.Size = new System.Drawing.Size(34, 36);
            this.toolRightTriangle.Text = "RightTriangle";
            this.toolRightTriangle.ToolTipText = global::TitleEditor.Lang.GetText("RightTriangle", "");
            // 
            // toolImage
            // 
            this.toolImage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolImage.Image = global::TitleEditor.My.Resources.Resources.image32;
            this.toolImage.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolImage.Name = "_toolImage";
            this.toolImage.Size = new System.Drawing.Size(34, 36);
            this.toolImage.Text = global::TitleEditor.Lang.GetText("Image", "");
            // 
            // toolText3D
            // 
            this.toolText3D.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolText3D.Image = global::TitleEditor.My.Resources.Resources.text3d32_new;
            this.toolText3D.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolText3D.Name = "_toolText3D";
            this.toolText3D.Size = new System.Drawing.Size(34, 36);
            this.toolText3D.Text = "Text3D";
            this.toolText3D.ToolTipText = global::TitleEditor.Lang.GetText("Text3D", "");
            // 
            // toolTicker
            // 
            this.toolTicker.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolTicker.Image = global::TitleEditor.My.Resources.Resources.ticker32;
            this.toolTicker.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolTicker.Name = "_toolTicker";
            this.toolTicker.Size = new System.Drawing.Size(34, 36);
            this.toolTicker.Text = "Ticker";
            this.toolTicker.ToolTipText = global::TitleEditor.Lang.GetText("Ticker", "");
            // 
            // toolQRCode
            // 
            this.toolQRCode.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolQRCode.Image = global::TitleEditor.My.Resources.Resources.qrcode32;
            this.toolQRCode.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolQRCode.Name = "_toolQRCode";
            this.toolQRCode.Size = new System.Drawing.Size(34, 36);
            this.toolQRCode.Text = "QRCode";
            this.toolQRCode.ToolTipText = global::TitleEditor.Lang.GetText("QRCode", "");
            // 
            // rMenu
            // 
            this.rMenu.ApplicationMenuHolder = this.rAppMenu;
            this.rMenu.AutoSizeElement = C1.Framework.AutoSizeElement.Width;
            this.rMenu.BottomToolBarHolder = this.RibbonBottomToolBar1;
            this.rMenu.ConfigToolBarHolder = this.RibbonConfigToolBar1;
            this.rMenu.Location = new System.Drawing.Point(0, 0);
            this.rMenu.Name = "_rMenu";
            this.rMenu.QatHolder = this.RibbonQat1;
            this.rMenu.Size = new System.Drawing.Size(1277, 118);
            this.rMenu.Tabs.Add(this.rHome);
            this.rMenu.Tabs.Add(this.tStyles);
            this.rMenu.Tabs.Add(this.rFormat);
            this.rMenu.Tabs.Add(this.rEffects);
            this.rMenu.Tabs.Add(this.rStoryboards);
            this.rMenu.Tabs.Add(this.tData);
            this.rMenu.TopToolBarHolder = this.RibbonTopToolBar1;
            this.rMenu.VisualStyle = C1.Win.C1Ribbon.VisualStyle.Office2010Blue;
            // 
            // rAppMenu
            // 
            this.rAppMenu.LeftPaneItems.Add(this.cmdNew);
            this.rAppMenu.LeftPaneItems.Add(this.cmdOpen);
            this.rAppMenu.LeftPaneItems.Add(this.cmdSave);
            this.rAppMenu.LeftPaneItems.Add(this.cmdSavedCast);
            this.rAppMenu.LeftPaneItems.Add(this.cmdSaveAs);
            this.rAppMenu.LeftPaneItems.Add(this.RibbonSeparator1);
            this.rAppMenu.LeftPaneItems.Add(this.cmdImportPSD);
            this.rAppMenu.LeftPaneItems.Add(this.cmdExportPNG);
            this.rAppMenu.LeftPaneItems.Add(this.cmdResize);
            this.rAppMenu.LeftPaneItems.Add(this.RibbonSeparatorLang);
            this.rAppMenu.LeftPaneItems.Add(this.mnuLanguage);
            this.rAppMenu.Name = "_rAppMenu";
            this.rAppMenu.RightPaneItems.Add(this.lstRecent);
            this.rAppMenu.Text = global::TitleEditor.Lang.GetText("File", "");
            // 
            // mnuLanguage
            // 
            this.mnuLanguage.LargeImage = ((System.Drawing.Image)(resources.GetObject("_cmdMenu.LargeImage")));
            this.mnuLanguage.Name = "_mnuLanguage";
            this.mnuLanguage.Text = global::TitleEditor.Lang.GetText("Language", "");
            // 
            // cmdNew
            // 
            this.cmdNew.LargeImage = ((System.Drawing.Image)(resources.GetObject("_cmdNew.LargeImage")));
            this.cmdNew.Name = "_cmdNew";
            this.cmdNew.Text = global::TitleEditor.Lang.GetText("New", "");
            // 
            // cmdOpen
            // 
            this.cmdOpen.LargeImage = ((System.Drawing.Image)(resources.GetObject("_cmdOpen.LargeImage")));
            this.cmdOpen.Name = "_cmdOpen";
            this.cmdOpen.Text = global::TitleEditor.Lang.GetText("Open", "");
            // 
            // cmdSave
            // 
            this.cmdSave.LargeImage = ((System.Drawing.Image)(resources.GetObject("_cmdSave.LargeImage")));
            this.cmdSave.Name = "_cmdSave";
            this.cmdSave.Text = global::TitleEditor.Lang.GetText("Save", "");
            // 
            // cmdSaveAs
            // 
            this.cmdSaveAs.LargeImage = ((System.Drawing.Image)(resources.GetObject("_cmdSaveAs.LargeImage")));
            this.cmdSaveAs.Name = "_cmdSaveAs";
            this.cmdSaveAs.Text = global::TitleEditor.Lang.GetText("SaveAs", "");
            // 
            // cmdSavedCast
            // 
            this.cmdSavedCast.LargeImage = ((System.Drawing.Image)(resources.GetObject("_cmdSaveAs.LargeImage")));
            this.cmdSavedCast.Name = "_cmdSavedCast";
            this.cmdSavedCast.Text = global::TitleEditor.Lang.GetText("SavedCast", "");
            // 
            // RibbonSeparator1
            // 
            this.RibbonSeparator1.Name = "_RibbonSeparator1";
            // 
            // cmdImportPSD
            // 
            this.cmdImportPSD.LargeImage = ((System.Drawing.Image)(resources.GetObject("_cmdImportPSD.LargeImage")));
            this.cmdImportPSD.Name = "_cmdImportPSD";
            this.cmdImportPSD.Text = global::TitleEditor.Lang.GetText("ImportPSD", "");
            // 
            // cmdExportPNG
            // 
            this.cmdExportPNG.LargeImage = ((System.Drawing.Image)(resources.GetObject("_cmdExportPNG.LargeImage")));
            this.cmdExportPNG.Name = "_cmdExportPNG";
            this.cmdExportPNG.Text = global::TitleEditor.Lang.GetText("ExportPNG", "");
            // 
            // cmdResize
            // 
            this.cmdResize.LargeImage = ((System.Drawing.Image)(resources.GetObject("_cmdResize.LargeImage")));
            this.cmdResize.Name = "_cmdResize";
            this.cmdResize.Text = global::TitleEditor.Lang.GetText("Resize", "");
            // 
            // lstRecent
            // 
            this.lstRecent.Name = "_lstRecent";
            // 
            // RibbonBottomToolBar1
            // 
            this.RibbonBottomToolBar1.Name = "_RibbonBottomToolBar1";
            this.RibbonBottomToolBar1.Visible = false;
            // 
            // RibbonConfigToolBar1
            // 
            this.RibbonConfigToolBar1.Items.Add(this.RibbonSeparator4);
            this.RibbonConfigToolBar1.Items.Add(this.cmdCutSmall);
            this.RibbonConfigToolBar1.Items.Add(this.cmdCopySmall);
            this.RibbonConfigToolBar1.Items.Add(this.cmdPasteSmall);
            this.RibbonConfigToolBar1.Items.Add(this.RibbonSeparator3);
            this.RibbonConfigToolBar1.Items.Add(this.cmdUndoSmall);
            this.RibbonConfigToolBar1.Items.Add(this.cmdRedoSmall);
            this.RibbonConfigToolBar1.Name = "_RibbonConfigToolBar1";
            // 
            // RibbonSeparator4
            // 
            this.RibbonSeparator4.Name = "_RibbonSeparator4";
            // 
            // cmdCutSmall
            // 
            this.cmdCutSmall.Name = "_cmdCutSmall";
            this.cmdCutSmall.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdCutSmall.SmallImage")));
            // 
            // cmdCopySmall
            // 
            this.cmdCopySmall.Name = "_cmdCopySmall";
            this.cmdCopySmall.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdCopySmall.SmallImage")));
            // 
            // cmdPasteSmall
            // 
            this.cmdPasteSmall.Name = "_cmdPasteSmall";
            this.cmdPasteSmall.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdPasteSmall.SmallImage")));
            // 
            // RibbonSeparator3
            // 
            this.RibbonSeparator3.Name = "_RibbonSeparator3";
            // 
            // cmdUndoSmall
            // 
            this.cmdUndoSmall.Name = "_cmdUndoSmall";
            this.cmdUndoSmall.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdUndoSmall.SmallImage")));
            this.cmdUndoSmall.ToolTip = global::TitleEditor.Lang.GetText("Undo", "");
            // 
            // cmdRedoSmall
            // 
            this.cmdRedoSmall.Name = "_cmdRedoSmall";
            this.cmdRedoSmall.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdRedoSmall.SmallImage")));
            this.cmdRedoSmall.ToolTip = global::TitleEditor.Lang.GetText("Redo", "");
            // 
            // RibbonQat1
            // 
            this.RibbonQat1.BelowRibbon = true;
            this.RibbonQat1.Name = "_RibbonQat1";
            this.RibbonQat1.Visible = false;
            // 
            // rHome
            // 
            this.rHome.Groups.Add(this.gUndo);
            this.rHome.Groups.Add(this.gClipboard);
            this.rHome.Groups.Add(this.gFont);
            this.rHome.Groups.Add(this.gText);
            this.rHome.Groups.Add(this.gFillBrush);
            this.rHome.Groups.Add(this.gStrokeBrush);
            this.rHome.Groups.Add(this.gImage);
            this.rHome.Groups.Add(this.gArrange);
            this.rHome.Groups.Add(this.gTest);
            this.rHome.Name = "_rHome";
            this.rHome.Text = global::TitleEditor.Lang.GetText("Home", "");
            // 
            // gUndo
            // 
            this.gUndo.Items.Add(this.cmdUndoBig);
            this.gUndo.Items.Add(this.cmdRedoBig);
            this.gUndo.Name = "_gUndo";
            this.gUndo.Text = global::TitleEditor.Lang.GetText("Undo", "");
            // 
            // cmdUndoBig
            // 
            this.cmdUndoBig.LargeImage = ((System.Drawing.Image)(resources.GetObject("_cmdUndoBig.LargeImage")));
            this.cmdUndoBig.Name = "_cmdUndoBig";
            this.cmdUndoBig.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdUndoBig.SmallImage")));
            this.cmdUndoBig.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.ImageAboveText;
            this.cmdUndoBig.ToolTip = global::TitleEditor.Lang.GetText("Undo", "");
            // 
            // cmdRedoBig
            // 
            this.cmdRedoBig.LargeImage = ((System.Drawing.Image)(resources.GetObject("_cmdRedoBig.LargeImage")));
            this.cmdRedoBig.Name = "_cmdRedoBig";
            this.cmdRedoBig.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdRedoBig.SmallImage")));
            this.cmdRedoBig.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.ImageAboveText;
            this.cmdRedoBig.ToolTip = global::TitleEditor.Lang.GetText("Redo", "");
            // 
            // gClipboard
            // 
            this.gClipboard.Items.Add(this.cmdCut);
            this.gClipboard.Items.Add(this.cmdCopy);
            this.gClipboard.Items.Add(this.cmdPaste);
            this.gClipboard.Name = "_gClipboard";
            this.gClipboard.Text = global::TitleEditor.Lang.GetText("Clipboard", "");
            // 
            // cmdCut
            // 
            this.cmdCut.LargeImage = ((System.Drawing.Image)(resources.GetObject("_cmdCut.LargeImage")));
            this.cmdCut.Name = "_cmdCut";
            this.cmdCut.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdCut.SmallImage")));
            this.cmdCut.Text = global::TitleEditor.Lang.GetText("Cut", "");
            this.cmdCut.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.ImageAboveText;
            // 
            // cmdCopy
            // 
            this.cmdCopy.LargeImage = ((System.Drawing.Image)(resources.GetObject("_cmdCopy.LargeImage")));
            this.cmdCopy.Name = "_cmdCopy";
            this.cmdCopy.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdCopy.SmallImage")));
            this.cmdCopy.Text = global::TitleEditor.Lang.GetText("Copy", "");
            this.cmdCopy.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.ImageAboveText;
            // 
            // cmdPaste
            // 
            this.cmdPaste.LargeImage = ((System.Drawing.Image)(resources.GetObject("_cmdPaste.LargeImage")));
            this.cmdPaste.Name = "_cmdPaste";
            this.cmdPaste.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdPaste.SmallImage")));
            this.cmdPaste.Text = global::TitleEditor.Lang.GetText("Paste", "");
            this.cmdPaste.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.ImageAboveText;
            // 
            // gFont
            // 
            this.gFont.Items.Add(this.rtFont);
            this.gFont.Items.Add(this.rtFontStyle);
            this.gFont.Name = "_gFont";
            this.gFont.Text = global::TitleEditor.Lang.GetText("Font", "");
            // 
            // rtFont
            // 
            this.rtFont.Items.Add(this.cboRFontName);
            this.rtFont.Items.Add(this.cboRFontSize);
            this.rtFont.Name = "_rtFont";
            // 
            // cboRFontName
            // 
            this.cboRFontName.BackColor = System.Drawing.SystemColors.Window;
            this.cboRFontName.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cboRFontName.ForeColor = System.Drawing.SystemColors.WindowText;
            this.cboRFontName.Name = "_cboRFontName";
            this.cboRFontName.Width = 150;
            // 
            // cboRFontSize
            // 
            this.cboRFontSize.BackColor = System.Drawing.SystemColors.Window;
            this.cboRFontSize.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cboRFontSize.ForeColor = System.Drawing.SystemColors.WindowText;
            this.cboRFontSize.Name = "_cboRFontSize";
            this.cboRFontSize.Width = 50;
            // 
            // rtFontStyle
            // 
            this.rtFontStyle.Items.Add(this.cboFontWeight);
            this.rtFontStyle.Items.Add(this.cmdItalic);
            this.rtFontStyle.Items.Add(this.cmdUnderline);
            this.rtFontStyle.Items.Add(this.cmdStrikethrough);
            this.rtFontStyle.Items.Add(this.cmdUppercase);
            this.rtFontStyle.Items.Add(this.cmdRTL);
            this.rtFontStyle.Name = "_rtFontStyle";
            // 
            // cboFontWeight
            // 
            this.cboFontWeight.DropDownStyle = C1.Win.C1Ribbon.RibbonComboBoxStyle.DropDownList;
            this.cboFontWeight.Name = "_cboFontWeight";
            this.cboFontWeight.TextAreaWidth = 60;
            // 
            // cmdItalic
            // 
            this.cmdItalic.Name = "_cmdItalic";
            this.cmdItalic.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdItalic.SmallImage")));
            // 
            // cmdUnderline
            // 
            this.cmdUnderline.Name = "_cmdUnderline";
            this.cmdUnderline.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdUnderline.SmallImage")));
            // 
            // cmdStrikethrough
            // 
            this.cmdStrikethrough.Name = "_cmdStrikethrough";
            this.cmdStrikethrough.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdStrikethrough.SmallImage")));
            // 
            // cmdUppercase
            // 
            this.cmdUppercase.Name = "_cmdUppercase";
            this.cmdUppercase.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdUppercase.SmallImage")));
            this.cmdUppercase.ToolTip = global::TitleEditor.Lang.GetText("FormatTextAsAllUppercase", "");
            // 
            // cmdRTL
            // 
            this.cmdRTL.Name = "_cmdRTL";
            this.cmdRTL.SmallImage = global::TitleEditor.My.Resources.Resources.rtl16;
            this.cmdRTL.ToolTip = global::TitleEditor.Lang.GetText("ToggleRightToLeftText", "");
            // 
            // gText
            // 
            this.gText.Items.Add(this.tblTextHAlign);
            this.gText.Items.Add(this.tblTextValign);
            this.gText.Name = "_gText";
            this.gText.Text = global::TitleEditor.Lang.GetText("Text", "");
            // 
            // tblTextHAlign
            // 
            this.tblTextHAlign.Items.Add(this.cmdTextLeft);
            this.tblTextHAlign.Items.Add(this.cmdTextCenter);
            this.tblTextHAlign.Items.Add(this.cmdTextRight);
            this.tblTextHAlign.Items.Add(this.cmdTextJustify);
            this.tblTextHAlign.Name = "_tblTextHAlign";
            // 
            // cmdTextLeft
            // 
            this.cmdTextLeft.Name = "_cmdTextLeft";
            this.cmdTextLeft.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdTextLeft.SmallImage")));
            // 
            // cmdTextCenter
            // 
            this.cmdTextCenter.Name = "_cmdTextCenter";
            this.cmdTextCenter.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdTextCenter.SmallImage")));
            // 
            // cmdTextRight
            // 
            this.cmdTextRight.Name = "_cmdTextRight";
            this.cmdTextRight.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdTextRight.SmallImage")));
            // 
            // cmdTextJustify
            // 
            this.cmdTextJustify.Name = "_cmdTextJustify";
            this.cmdTextJustify.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdTextJustify.SmallImage")));
            // 
            // tblTextValign
            // 
            this.tblTextValign.Items.Add(this.cmdTextVAlignTop);
            this.tblTextValign.Items.Add(this.cmdTextVAlignMiddle);
            this.tblTextValign.Items.Add(this.cmdTextVAlignBottom);
            this.tblTextValign.Items.Add(this.cmdWordWrapping);
            this.tblTextValign.Items.Add(this.mnuTextAutoSize);
            this.tblTextValign.Items.Add(this.mnuTextLineHeight);
            this.tblTextValign.Name = "_tblTextValign";
            // 
            // cmdTextVAlignTop
            // 
            this.cmdTextVAlignTop.Name = "_cmdTextVAlignTop";
            this.cmdTextVAlignTop.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdTextVAlignTop.SmallImage")));
            // 
            // cmdTextVAlignMiddle
            // 
            this.cmdTextVAlignMiddle.Name = "_cmdTextVAlignMiddle";
            this.cmdTextVAlignMiddle.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdTextVAlignMiddle.SmallImage")));
            // 
            // cmdTextVAlignBottom
            // 
            this.cmdTextVAlignBottom.Name = "_cmdTextVAlignBottom";
            this.cmdTextVAlignBottom.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdTextVAlignBottom.SmallImage")));
            // 
            // cmdWordWrapping
            // 
            this.cmdWordWrapping.Name = "_cmdWordWrapping";
            this.cmdWordWrapping.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdWordWrapping.SmallImage")));
            this.cmdWordWrapping.ToolTip = global::TitleEditor.Lang.GetText("EnableDisableWordWrapping", "");
            // 
            // mnuTextAutoSize
            // 
            this.mnuTextAutoSize.Name = "_mnuTextAutoSize";
            this.mnuTextAutoSize.SmallImage = ((System.Drawing.Image)(resources.GetObject("_mnuTextAutoSize.SmallImage")));
            this.mnuTextAutoSize.ToolTip = global::TitleEditor.Lang.GetText("ConfigureAutomaticTextBoxResizing", "");
            // 
            // mnuTextLineHeight
            // 
            this.mnuTextLineHeight.Name = "_mnuTextLineHeight";
            this.mnuTextLineHeight.SmallImage = ((System.Drawing.Image)(resources.GetObject("_mnuTextLineHeight.SmallImage")));
            // 
            // gFillBrush
            // 
            this.gFillBrush.Items.Add(this.mnuFillBrush);
            this.gFillBrush.Name = "_gFillBrush";
            this.gFillBrush.Text = global::TitleEditor.Lang.GetText("Fill", "");
            // 
            // mnuFillBrush
            // 
            this.mnuFillBrush.Items.Add(this.RibbonColorPickerItem1);
            this.mnuFillBrush.Items.Add(this.RibbonMenu2);
            this.mnuFillBrush.LargeImage = ((System.Drawing.Image)(resources.GetObject("_mnuFillBrush.LargeImage")));
            this.mnuFillBrush.Name = "_mnuFillBrush";
            this.mnuFillBrush.SmallImage = global::TitleEditor.My.Resources.Resources.color16b;
            this.mnuFillBrush.Text = global::TitleEditor.Lang.GetText("Color", "");
            this.mnuFillBrush.ToolTip = global::TitleEditor.Lang.GetText("EditFillBrush", "");
            this.mnuFillBrush.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.ImageAboveText;
            // 
            // RibbonColorPickerItem1
            // 
            this.RibbonColorPickerItem1.ColorsPerRow = 8;
            this.RibbonColorPickerItem1.ExpandColors = true;
            this.RibbonColorPickerItem1.LargeButtons = false;
            this.RibbonColorPickerItem1.Name = "_RibbonColorPickerItem1";
            this.RibbonColorPickerItem1.OfficeColorPalette = C1.Win.C1Ribbon.OfficeColorPalette.Office2007Olive;
            // 
            // RibbonMenu2
            // 
            this.RibbonMenu2.Items.Add(this.RibbonButton1);
            this.RibbonMenu2.Items.Add(this.RibbonGallery1);
            this.RibbonMenu2.Name = "_RibbonMenu2";
            this.RibbonMenu2.SmallImage = ((System.Drawing.Image)(resources.GetObject("_RibbonMenu2.SmallImage")));
            this.RibbonMenu2.Text = "Menu";
            // 
            // RibbonButton1
            // 
            this.RibbonButton1.Name = "_RibbonButton1";
            this.RibbonButton1.SmallImage = ((System.Drawing.Image)(resources.GetObject("_RibbonButton1.SmallImage")));
            this.RibbonButton1.Text = "Button";
            // 
            // RibbonGallery1
            // 
            this.RibbonGallery1.Items.Add(this.RibbonGalleryItem1);
            this.RibbonGallery1.Name = "_RibbonGallery1";
            this.RibbonGallery1.SmallImage = ((System.Drawing.Image)(resources.GetObject("_RibbonGallery1.SmallImage")));
            this.RibbonGallery1.Text = "Gallery";
            // 
            // RibbonGalleryItem1
            // 
            this.RibbonGalleryItem1.Name = "_RibbonGalleryItem1";
            this.RibbonGalleryItem1.Text = "Test";
            // 
            // gStrokeBrush
            // 
            this.gStrokeBrush.Items.Add(this.cboStrokeThickness);
            this.gStrokeBrush.Items.Add(this.cboStrokeStyle);
            this.gStrokeBrush.Items.Add(this.cboStrokeCorners);
            this.gStrokeBrush.Items.Add(this.mnuStrokeBrush);
            this.gStrokeBrush.Name = "_gStrokeBrush";
            this.gStrokeBrush.Text = global::TitleEditor.Lang.GetText("Stroke", "");
            // 
            // cboStrokeThickness
            // 
            this.cboStrokeThickness.Label = global::TitleEditor.Lang.GetText("Thickness", "");
            this.cboStrokeThickness.LabelWidth = 50;
            this.cboStrokeThickness.Name = "_cboStrokeThickness";
            // 
            // cboStrokeStyle
            // 
            this.cboStrokeStyle.DropDownStyle = C1.Win.C1Ribbon.RibbonComboBoxStyle.DropDownList;
            this.cboStrokeStyle.Label = global::TitleEditor.Lang.GetText("Style", "");
            this.cboStrokeStyle.LabelWidth = 50;
            this.cboStrokeStyle.Name = "_cboStrokeStyle";
            // 
            // cboStrokeCorners
            // 
            this.cboStrokeCorners.DropDownStyle = C1.Win.C1Ribbon.RibbonComboBoxStyle.DropDownList;
            this.cboStrokeCorners.Label = global::TitleEditor.Lang.GetText("Corners", "");
            this.cboStrokeCorners.LabelWidth = 50;
            this.cboStrokeCorners.Name = "_cboStrokeCorners";
            // 
            // mnuStrokeBrush
            // 
            this.mnuStrokeBrush.Items.Add(this.RibbonColorPickerItem11);
            this.mnuStrokeBrush.Items.Add(this.RibbonMenu21);
            this.mnuStrokeBrush.LargeImage = global::TitleEditor.My.Resources.Resources.Stroke32;
            this.mnuStrokeBrush.Name = "_mnuStrokeBrush";
            this.mnuStrokeBrush.SmallImage = ((System.Drawing.Image)(resources.GetObject("_mnuStrokeBrush.SmallImage")));
            this.mnuStrokeBrush.Text = global::TitleEditor.Lang.GetText("Color", "");
            this.mnuStrokeBrush.ToolTip = global::TitleEditor.Lang.GetText("EditStrokeBrush", "");
            this.mnuStrokeBrush.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.ImageAboveText;
            // 
            // RibbonColorPickerItem11
            // 
            this.RibbonColorPickerItem11.ColorsPerRow = 8;
            this.RibbonColorPickerItem11.ExpandColors = true;
            this.RibbonColorPickerItem11.LargeButtons = false;
            this.RibbonColorPickerItem11.Name = "_RibbonColorPickerItem11";
            this.RibbonColorPickerItem11.OfficeColorPalette = C1.Win.C1Ribbon.OfficeColorPalette.Office2007Olive;
            // 
            // RibbonMenu21
            // 
            this.RibbonMenu21.Items.Add(this.RibbonButton11);
            this.RibbonMenu21.Items.Add(this.RibbonGallery11);
            this.RibbonMenu21.Name = "_RibbonMenu21";
            this.RibbonMenu21.SmallImage = ((System.Drawing.Image)(resources.GetObject("_RibbonMenu21.SmallImage")));
            this.RibbonMenu21.Text = "Menu";
            // 
            // RibbonButton11
            // 
            this.RibbonButton11.Name = "_RibbonButton11";
            this.RibbonButton11.SmallImage = ((System.Drawing.Image)(resources.GetObject("_RibbonButton11.SmallImage")));
            this.RibbonButton11.Text = "Button";
            // 
            // RibbonGallery11
            // 
            this.RibbonGallery11.Items.Add(this.RibbonGalleryItem11);
            this.RibbonGallery11.Name = "_RibbonGallery11";
            this.RibbonGallery11.SmallImage = ((System.Drawing.Image)(resources.GetObject("_RibbonGallery11.SmallImage")));
            this.RibbonGallery11.Text = "Gallery";
            // 
            // RibbonGalleryItem11
            // 
            this.RibbonGalleryItem11.Name = "_RibbonGalleryItem11";
            this.RibbonGalleryItem11.Text = "Test";
            // 
            // gImage
            // 
            this.gImage.Items.Add(this.tbImage);
            this.gImage.Items.Add(this.cboImageSize);
            this.gImage.Name = "_gImage";
            this.gImage.Text = global::TitleEditor.Lang.GetText("Image", "");
            // 
            // tbImage
            // 
            this.tbImage.Items.Add(this.cmdImageBrowse);
            this.tbImage.Name = "_tbImage";
            // 
            // cmdImageBrowse
            // 
            this.cmdImageBrowse.Name = "_cmdImageBrowse";
            this.cmdImageBrowse.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdImageBrowse.SmallImage")));
            this.cmdImageBrowse.Text = global::TitleEditor.Lang.GetText("Browse", "");
            // 
            // cboImageSize
            // 
            this.cboImageSize.DropDownStyle = C1.Win.C1Ribbon.RibbonComboBoxStyle.DropDownList;
            this.cboImageSize.Label = global::TitleEditor.Lang.GetText("SizeMode", "");
            this.cboImageSize.Name = "_cboImageSize";
            // 
            // gArrange
            // 
            this.gArrange.Items.Add(this.cmdBringForward);
            this.gArrange.Items.Add(this.cmdSendBackward);
            this.gArrange.Items.Add(this.mnuAlign);
            this.gArrange.Items.Add(this.RibbonToolBar1);
            this.gArrange.Items.Add(this.mnuDock);
            this.gArrange.Items.Add(this.cmdGroup);
            this.gArrange.Name = "_gArrange";
            this.gArrange.Text = global::TitleEditor.Lang.GetText("Arrange", "");
            // 
            // cmdBringForward
            // 
            this.cmdBringForward.LargeImage = ((System.Drawing.Image)(resources.GetObject("_cmdBringForward.LargeImage")));
            this.cmdBringForward.Name = "_cmdBringForward";
            this.cmdBringForward.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdBringForward.SmallImage")));
            this.cmdBringForward.SupportedGroupSizing = C1.Win.C1Ribbon.SupportedGroupSizing.SupportedLargeSmall;
            this.cmdBringForward.Text = global::TitleEditor.Lang.GetText("BringForward", "");
            this.cmdBringForward.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.ImageAboveText;
            // 
            // cmdSendBackward
            // 
            this.cmdSendBackward.LargeImage = ((System.Drawing.Image)(resources.GetObject("_cmdSendBackward.LargeImage")));
            this.cmdSendBackward.Name = "_cmdSendBackward";
            this.cmdSendBackward.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdSendBackward.SmallImage")));
            this.cmdSendBackward.SupportedGroupSizing = C1.Win.C1Ribbon.SupportedGroupSizing.SupportedLargeSmall;
            this.cmdSendBackward.Text = global::TitleEditor.Lang.GetText("SendBackward", "");
            this.cmdSendBackward.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.ImageAboveText;
            // 
            // mnuAlign
            // 
            this.mnuAlign.Items.Add(this.cmdAlignLeft);
            this.mnuAlign.Items.Add(this.cmdAlignCenter);
            this.mnuAlign.Items.Add(this.cmdAlignRight);
            this.mnuAlign.Items.Add(this.sepAlign);
            this.mnuAlign.Items.Add(this.cmdAlignTop);
            this.mnuAlign.Items.Add(this.cmdAlignMiddle);
            this.mnuAlign.Items.Add(this.cmdAlignBottom);
            this.mnuAlign.LargeImage = ((System.Drawing.Image)(resources.GetObject("_mnuAlign.LargeImage")));
            this.mnuAlign.Name = "_mnuAlign";
            this.mnuAlign.SmallImage = ((System.Drawing.Image)(resources.GetObject("_mnuAlign.SmallImage")));
            this.mnuAlign.SupportedGroupSizing = C1.Win.C1Ribbon.SupportedGroupSizing.SupportedLargeSmall;
            this.mnuAlign.Text = global::TitleEditor.Lang.GetText("Align", "");
            this.mnuAlign.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.ImageAboveText;
            // 
            // cmdAlignLeft
            // 
            this.cmdAlignLeft.Name = "_cmdAlignLeft";
            this.cmdAlignLeft.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdAlignLeft.SmallImage")));
            this.cmdAlignLeft.Text = global::TitleEditor.Lang.GetText("AlignLeft", "");
            // 
            // cmdAlignCenter
            // 
            this.cmdAlignCenter.Name = "_cmdAlignCenter";
            this.cmdAlignCenter.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdAlignCenter.SmallImage")));
            this.cmdAlignCenter.Text = global::TitleEditor.Lang.GetText("AlignCenter", "");
            // 
            // cmdAlignRight
            // 
            this.cmdAlignRight.Name = "_cmdAlignRight";
            this.cmdAlignRight.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdAlignRight.SmallImage")));
            this.cmdAlignRight.Text = global::TitleEditor.Lang.GetText("AlignRight", "");
            // 
            // sepAlign
            // 
            this.sepAlign.Name = "_sepAlign";
            // 
            // cmdAlignTop
            // 
            this.cmdAlignTop.Name = "_cmdAlignTop";
            this.cmdAlignTop.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdAlignTop.SmallImage")));
            this.cmdAlignTop.Text = global::TitleEditor.Lang.GetText("AlignTop", "");
            // 
            // cmdAlignMiddle
            // 
            this.cmdAlignMiddle.Name = "_cmdAlignMiddle";
            this.cmdAlignMiddle.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdAlignMiddle.SmallImage")));
            this.cmdAlignMiddle.Text = global::TitleEditor.Lang.GetText("AlignMiddle", "");
            // 
            // cmdAlignBottom
            // 
            this.cmdAlignBottom.Name = "_cmdAlignBottom";
            this.cmdAlignBottom.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdAlignBottom.SmallImage")));
            this.cmdAlignBottom.Text = global::TitleEditor.Lang.GetText("AlignBottom", "");
            // 
            // RibbonToolBar1
            // 
            this.RibbonToolBar1.Name = "_RibbonToolBar1";
            // 
            // mnuDock
            // 
            this.mnuDock.Items.Add(this.cmdDockTop);
            this.mnuDock.Items.Add(this.cmdDockFill);
            this.mnuDock.Items.Add(this.cmdDockLeft);
            this.mnuDock.Items.Add(this.cmdDockRight);
            this.mnuDock.Items.Add(this.cmdDockBottom);
            this.mnuDock.LargeImage = ((System.Drawing.Image)(resources.GetObject("_mnuDock.LargeImage")));
            this.mnuDock.Name = "_mnuDock";
            this.mnuDock.SmallImage = ((System.Drawing.Image)(resources.GetObject("_mnuDock.SmallImage")));
            this.mnuDock.SupportedGroupSizing = C1.Win.C1Ribbon.SupportedGroupSizing.SupportedLargeSmall;
            this.mnuDock.Text = global::TitleEditor.Lang.GetText("Dock", "");
            this.mnuDock.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.ImageAboveText;
            // 
            // cmdDockTop
            // 
            this.cmdDockTop.Name = "_cmdDockTop";
            this.cmdDockTop.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdDockTop.SmallImage")));
            this.cmdDockTop.Text = global::TitleEditor.Lang.GetText("Top", "");
            // 
            // cmdDockFill
            // 
            this.cmdDockFill.Name = "_cmdDockFill";
            this.cmdDockFill.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdDockFill.SmallImage")));
            this.cmdDockFill.Text = global::TitleEditor.Lang.GetText("Fill", "");
            // 
            // cmdDockLeft
            // 
            this.cmdDockLeft.Name = "_cmdDockLeft";
            this.cmdDockLeft.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdDockLeft.SmallImage")));
            this.cmdDockLeft.Text = global::TitleEditor.Lang.GetText("Left", "");
            // 
            // cmdDockRight
            // 
            this.cmdDockRight.Name = "_cmdDockRight";
            this.cmdDockRight.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdDockRight.SmallImage")));
            this.cmdDockRight.Text = global::TitleEditor.Lang.GetText("Right", "");
            // 
            // cmdDockBottom
            // 
            this.cmdDockBottom.Name = "_cmdDockBottom";
            this.cmdDockBottom.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdDockBottom.SmallImage")));
            this.cmdDockBottom.Text = global::TitleEditor.Lang.GetText("Bottom", "");
            // 
            // cmdGroup
            // 
            this.cmdGroup.LargeImage = ((System.Drawing.Image)(resources.GetObject("_cmdGroup.LargeImage")));
            this.cmdGroup.Name = "_cmdGroup";
            this.cmdGroup.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdGroup.SmallImage")));
            this.cmdGroup.SupportedGroupSizing = C1.Win.C1Ribbon.SupportedGroupSizing.SupportedLargeSmall;
            this.cmdGroup.Text = global::TitleEditor.Lang.GetText("CreateGroupLayer", "");
            this.cmdGroup.ToolTip = global::TitleEditor.Lang.GetText("WrapsSelectedObjectsIntoNewLayer", "");
            this.cmdGroup.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.ImageAboveText;
            // 
            // gTest
            // 
            this.gTest.Items.Add(this.cmdTest);
            this.gTest.Items.Add(this.cmdTest2);
            this.gTest.Name = "_gTest";
            this.gTest.Text = global::TitleEditor.Lang.GetText("Group", "");
            this.gTest.Visible = false;
            // 
            // cmdTest
            // 
            this.cmdTest.Name = "_cmdTest";
            this.cmdTest.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdTest.SmallImage")));
            this.cmdTest.Text = "Test1";
            // 
            // cmdTest2
            // 
            this.cmdTest2.Name = "_cmdTest2";
            this.cmdTest2.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdTest2.SmallImage")));
            this.cmdTest2.Text = "Test2";
            // 
            // tStyles
            // 
            this.tStyles.Groups.Add(this.gStyleOptions);
            this.tStyles.Groups.Add(this.gStyles);
            this.tStyles.Name = "_tStyles";
            this.tStyles.Text = global::TitleEditor.Lang.GetText("Style", "");
            // 
            // gStyleOptions
            // 
            this.gStyleOptions.Items.Add(this.mnuStyleSets);
            this.gStyleOptions.Name = "_gStyleOptions";
            // 
            // mnuStyleSets
            // 
            this.mnuStyleSets.LargeImage = ((System.Drawing.Image)(resources.GetObject("_mnuStyleSets.LargeImage")));
            this.mnuStyleSets.Name = "_mnuStyleSets";
            this.mnuStyleSets.SmallImage = ((System.Drawing.Image)(resources.GetObject("_mnuStyleSets.SmallImage")));
            this.mnuStyleSets.Text = global::TitleEditor.Lang.GetText("Basic", "");
            this.mnuStyleSets.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.ImageAboveText;
            // 
            // gStyles
            // 
            this.gStyles.Items.Add(this.galStyles);
            this.gStyles.Name = "_gStyles";
            // 
            // galStyles
            // 
            this.galStyles.Name = "_galStyles";
            this.galStyles.SmallImage = ((System.Drawing.Image)(resources.GetObject("_galStyles.SmallImage")));
            this.galStyles.Text = global::TitleEditor.Lang.GetText("Gallery", "");
            this.galStyles.VisibleItems = 16;
            // 
            // rFormat
            // 
            this.rFormat.Groups.Add(this.gLocation);
            this.rFormat.Groups.Add(this.gRotate);
            this.rFormat.Groups.Add(this.gDimensions);
            this.rFormat.Groups.Add(this.gRadius);
            this.rFormat.Groups.Add(this.gGeometry);
            this.rFormat.Groups.Add(this.gTicker);
            this.rFormat.Groups.Add(this.gBounding);
            this.rFormat.Groups.Add(this.gAdvanced);
            this.rFormat.Name = "_rFormat";
            this.rFormat.Text = global::TitleEditor.Lang.GetText("Format", "");
            // 
            // gLocation
            // 
            this.gLocation.Items.Add(this.txtLocationX);
            this.gLocation.Items.Add(this.txtLocationY);
            this.gLocation.Items.Add(this.txtLocationZ);
            this.gLocation.Name = "_gLocation";
            this.gLocation.Text = global::TitleEditor.Lang.GetText("Location", "");
            // 
            // txtLocationX
            // 
            this.txtLocationX.BackColor = System.Drawing.Color.Transparent;
            this.txtLocationX.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtLocationX.Name = "_txtLocationX";
            this.txtLocationX.Text = "X";
            this.txtLocationX.Width = 80;
            // 
            // txtLocationY
            // 
            this.txtLocationY.BackColor = System.Drawing.Color.Transparent;
            this.txtLocationY.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtLocationY.Name = "_txtLocationY";
            this.txtLocationY.Text = "Y";
            this.txtLocationY.Width = 80;
            // 
            // txtLocationZ
            // 
            this.txtLocationZ.BackColor = System.Drawing.Color.Transparent;
            this.txtLocationZ.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtLocationZ.Name = "_txtLocationZ";
            this.txtLocationZ.Text = "Z";
            this.txtLocationZ.Width = 80;
            // 
            // gRotate
            // 
            this.gRotate.Items.Add(this.txtRotateX);
            this.gRotate.Items.Add(this.txtRotateY);
            this.gRotate.Items.Add(this.txtRotateZ);
            this.gRotate.Name = "_gRotate";
            this.gRotate.Text = global::TitleEditor.Lang.GetText("Rotate", "");
            // 
            // txtRotateX
            // 
            this.txtRotateX.BackColor = System.Drawing.Color.Transparent;
            this.txtRotateX.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtRotateX.Name = "_txtRotateX";
            this.txtRotateX.Text = "X";
            this.txtRotateX.Width = 80;
            // 
            // txtRotateY
            // 
            this.txtRotateY.BackColor = System.Drawing.Color.Transparent;
            this.txtRotateY.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtRotateY.Name = "_txtRotateY";
            this.txtRotateY.Text = "Y";
            this.txtRotateY.Width = 80;
            // 
            // txtRotateZ
            // 
            this.txtRotateZ.BackColor = System.Drawing.Color.Transparent;
            this.txtRotateZ.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtRotateZ.Name = "_txtRotateZ";
            this.txtRotateZ.Text = "Z";
            this.txtRotateZ.Width = 80;
            // 
            // gDimensions
            // 
            this.gDimensions.Items.Add(this.txtDimensionsWidth);
            this.gDimensions.Items.Add(this.txtDimensionsHeight);
            this.gDimensions.Items.Add(this.txtDimensionsDepth);
            this.gDimensions.Name = "_gDimensions";
            this.gDimensions.Text = global::TitleEditor.Lang.GetText("Dimensions", "");
            // 
            // txtDimensionsWidth
            // 
            this.txtDimensionsWidth.BackColor = System.Drawing.Color.Transparent;
            this.txtDimensionsWidth.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtDimensionsWidth.Name = "_txtDimensionsWidth";
            this.txtDimensionsWidth.Text = global::TitleEditor.Lang.GetText("Width", "");
            this.txtDimensionsWidth.Width = 100;
            // 
            // txtDimensionsHeight
            // 
            this.txtDimensionsHeight.BackColor = System.Drawing.Color.Transparent;
            this.txtDimensionsHeight.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtDimensionsHeight.Name = "_txtDimensionsHeight";
            this.txtDimensionsHeight.Text = global::TitleEditor.Lang.GetText("Height", "");
            this.txtDimensionsHeight.Width = 100;
            // 
            // txtDimensionsDepth
            // 
            this.txtDimensionsDepth.BackColor = System.Drawing.Color.Transparent;
            this.txtDimensionsDepth.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtDimensionsDepth.Name = "_txtDimensionsDepth";
            this.txtDimensionsDepth.Text = global::TitleEditor.Lang.GetText("Depth", "");
            this.txtDimensionsDepth.Width = 100;
            // 
            // gRadius
            // 
            this.gRadius.Items.Add(this.txtRadiusX);
            this.gRadius.Items.Add(this.txtRadiusY);
            this.gRadius.Items.Add(this.cmdRadiusReset);
            this.gRadius.Name = "_gRadius";
            this.gRadius.Text = global::TitleEditor.Lang.GetText("Radius", "");
            // 
            // txtRadiusX
            // 
            this.txtRadiusX.BackColor = System.Drawing.Color.Transparent;
            this.txtRadiusX.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtRadiusX.Name = "_txtRadiusX";
            this.txtRadiusX.Text = "X";
            this.txtRadiusX.Width = 80;
            // 
            // txtRadiusY
            // 
            this.txtRadiusY.BackColor = System.Drawing.Color.Transparent;
            this.txtRadiusY.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtRadiusY.Name = "_txtRadiusY";
            this.txtRadiusY.Text = "Y";
            this.txtRadiusY.Width = 80;
            // 
            // cmdRadiusReset
            // 
            this.cmdRadiusReset.Name = "_cmdRadiusReset";
            this.cmdRadiusReset.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdRadiusReset.SmallImage")));
            // 
            // gGeometry
            // 
            this.gGeometry.Items.Add(this.galGeometry);
            this.gGeometry.Name = "_gGeometry";
            this.gGeometry.Text = global::TitleEditor.Lang.GetText("Geometry", "");
            // 
            // galGeometry
            // 
            this.galGeometry.Expanded = true;
            this.galGeometry.LargeImage = ((System.Drawing.Image)(resources.GetObject("_galGeometry.LargeImage")));
            this.galGeometry.Name = "_galGeometry";
            this.galGeometry.SmallImage = ((System.Drawing.Image)(resources.GetObject("_galGeometry.SmallImage")));
            this.galGeometry.Text = global::TitleEditor.Lang.GetText("Plane", "");
            this.galGeometry.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.ImageAboveText;
            this.galGeometry.VisibleItems = 2;
            // 
            // gTicker
            // 
            this.gTicker.Items.Add(this.cboTickerType);
            this.gTicker.Items.Add(this.cboTickerDirection);
            this.gTicker.Items.Add(this.cboTickerSpeed);
            this.gTicker.Name = "_gTicker";
            this.gTicker.Text = "Ticker";
            // 
            // cboTickerType
            // 
            this.cboTickerType.DropDownStyle = C1.Win.C1Ribbon.RibbonComboBoxStyle.DropDownList;
            this.cboTickerType.Label = "Type";
            this.cboTickerType.LabelWidth = 50;
            this.cboTickerType.Name = "_cboTickerType";
            // 
            // cboTickerDirection
            // 
            this.cboTickerDirection.DropDownStyle = C1.Win.C1Ribbon.RibbonComboBoxStyle.DropDownList;
            this.cboTickerDirection.Label = global::TitleEditor.Lang.GetText("Direction", "");
            this.cboTickerDirection.LabelWidth = 50;
            this.cboTickerDirection.Name = "_cboTickerDirection";
            // 
            // cboTickerSpeed
            // 
            this.cboTickerSpeed.Label = global::TitleEditor.Lang.GetText("Speed", "");
            this.cboTickerSpeed.LabelWidth = 50;
            this.cboTickerSpeed.Name = "_cboTickerSpeed";
            // 
            // gBounding
            // 
            this.gBounding.Items.Add(this.mnuBoundingSource);
            this.gBounding.Items.Add(this.RibbonSeparator6);
            this.gBounding.Items.Add(this.txtBoundingX0);
            this.gBounding.Items.Add(this.txtBoundingX1);
            this.gBounding.Items.Add(this.RibbonSeparator5);
            this.gBounding.Items.Add(this.txtBoundingY0);
            this.gBounding.Items.Add(this.txtBoundingY1);
            this.gBounding.Name = "_gBounding";
            this.gBounding.Text = global::TitleEditor.Lang.GetText("Bounding", "");
            // 
            // mnuBoundingSource
            // 
            this.mnuBoundingSource.LargeImage = ((System.Drawing.Image)(resources.GetObject("_mnuBoundingSource.LargeImage")));
            this.mnuBoundingSource.Name = "_mnuBoundingSource";
            this.mnuBoundingSource.SmallImage = ((System.Drawing.Image)(resources.GetObject("_mnuBoundingSource.SmallImage")));
            this.mnuBoundingSource.SupportedGroupSizing = C1.Win.C1Ribbon.SupportedGroupSizing.SupportedLargeSmall;
            this.mnuBoundingSource.Text = global::TitleEditor.Lang.GetText("None", "");
            this.mnuBoundingSource.ToolTip = global::TitleEditor.Lang.GetText("CropsMasksAllPixels", "");
            // 
            // RibbonSeparator6
            // 
            this.RibbonSeparator6.Name = "_RibbonSeparator6";
            // 
            // txtBoundingX0
            // 
            this.txtBoundingX0.BackColor = System.Drawing.Color.Transparent;
            this.txtBoundingX0.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtBoundingX0.Name = "_txtBoundingX0";
            this.txtBoundingX0.Text = global::TitleEditor.Lang.GetText("Left", "");
            // 
            // txtBoundingX1
            // 
            this.txtBoundingX1.BackColor = System.Drawing.Color.Transparent;
            this.txtBoundingX1.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtBoundingX1.Name = "_txtBoundingX1";
            this.txtBoundingX1.Text = global::TitleEditor.Lang.GetText("Right", "");
            // 
            // RibbonSeparator5
            // 
            this.RibbonSeparator5.Name = "_RibbonSeparator5";
            // 
            // txtBoundingY0
            // 
            this.txtBoundingY0.BackColor = System.Drawing.Color.Transparent;
            this.txtBoundingY0.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtBoundingY0.Name = "_txtBoundingY0";
            this.txtBoundingY0.Text = global::TitleEditor.Lang.GetText("Top", "");
            // 
            // txtBoundingY1
            // 
            this.txtBoundingY1.BackColor = System.Drawing.Color.Transparent;
            this.txtBoundingY1.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtBoundingY1.Name = "_txtBoundingY1";
            this.txtBoundingY1.Text = global::TitleEditor.Lang.GetText("Bottom", "");
            // 
            // gAdvanced
            // 
            this.gAdvanced.Items.Add(this.cboCompositingMode);
            this.gAdvanced.Name = "_gAdvanced";
            this.gAdvanced.Text = global::TitleEditor.Lang.GetText("Advanced", "");
            // 
            // cboCompositingMode
            // 
            this.cboCompositingMode.DropDownStyle = C1.Win.C1Ribbon.RibbonComboBoxStyle.DropDownList;
            this.cboCompositingMode.Label = global::TitleEditor.Lang.GetText("CompositingMode", "");
            this.cboCompositingMode.Name = "_cboCompositingMode";
            // 
            // rEffects
            // 
            this.rEffects.Groups.Add(this.gOpacity);
            this.rEffects.Groups.Add(this.gShadow);
            this.rEffects.Groups.Add(this.gReflections);
            this.rEffects.Groups.Add(this.gSkew);
            this.rEffects.Groups.Add(this.gFlipEffect);
            this.rEffects.Groups.Add(this.gMask);
            this.rEffects.Groups.Add(this.gCrop);
            this.rEffects.Name = "_rEffects";
            this.rEffects.Text = global::TitleEditor.Lang.GetText("Effects", "");
            // 
            // gOpacity
            // 
            this.gOpacity.Items.Add(this.tbTransparencyHost);
            this.gOpacity.Name = "_gOpacity";
            this.gOpacity.Text = global::TitleEditor.Lang.GetText("Opacity", "");
            // 
            // tbTransparencyHost
            // 
            this.tbTransparencyHost.BackColor = System.Drawing.Color.Transparent;
            this.tbTransparencyHost.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbTransparencyHost.Name = "_tbTransparencyHost";
            // 
            // gShadow
            // 
            this.gShadow.Items.Add(this.galShadow);
            this.gShadow.Name = "_gShadow";
            this.gShadow.Text = global::TitleEditor.Lang.GetText("Shadow", "");
            // 
            // galShadow
            // 
            this.galShadow.Expanded = false;
            this.galShadow.LargeImage = ((System.Drawing.Image)(resources.GetObject("_galShadow.LargeImage")));
            this.galShadow.Name = "_galShadow";
            this.galShadow.SmallImage = ((System.Drawing.Image)(resources.GetObject("_galShadow.SmallImage")));
            this.galShadow.SupportedGroupSizing = C1.Win.C1Ribbon.SupportedGroupSizing.SupportedLargeSmall;
            this.galShadow.Text = global::TitleEditor.Lang.GetText("None", "");
            this.galShadow.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.ImageAboveText;
            // 
            // gReflections
            // 
            this.gReflections.Items.Add(this.galReflection);
            this.gReflections.Name = "_gReflections";
            this.gReflections.Text = global::TitleEditor.Lang.GetText("Reflection", "");
            // 
            // galReflection
            // 
            this.galReflection.Expanded = false;
            this.galReflection.LargeImage = global::TitleEditor.My.Resources.Resources.reflection32;
            this.galReflection.Name = "_galReflection";
            this.galReflection.SmallImage = ((System.Drawing.Image)(resources.GetObject("_galReflection.SmallImage")));
            this.galReflection.SupportedGroupSizing = C1.Win.C1Ribbon.SupportedGroupSizing.SupportedLargeSmall;
            this.galReflection.Text = global::TitleEditor.Lang.GetText("None", "");
            this.galReflection.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.ImageAboveText;
            // 
            // gSkew
            // 
            this.gSkew.Items.Add(this.skewX);
            this.gSkew.Items.Add(this.skewY);
            this.gSkew.Items.Add(this.cmdSkewReset);
            this.gSkew.Name = "_gSkew";
            this.gSkew.Text = global::TitleEditor.Lang.GetText("Skew", "");
            // 
            // skewX
            // 
            this.skewX.BackColor = System.Drawing.Color.Transparent;
            this.skewX.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.skewX.Name = "_skewX";
            // 
            // skewY
            // 
            this.skewY.BackColor = System.Drawing.Color.Transparent;
            this.skewY.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.skewY.Name = "_skewY";
            // 
            // cmdSkewReset
            // 
            this.cmdSkewReset.Name = "_cmdSkewReset";
            this.cmdSkewReset.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdSkewReset.SmallImage")));
            // 
            // gFlipEffect
            // 
            this.gFlipEffect.Items.Add(this.chkVertical);
            this.gFlipEffect.Items.Add(this.chkHorizontal);
            this.gFlipEffect.Name = "_gFlipEffect";
            this.gFlipEffect.Text = global::TitleEditor.Lang.GetText("TextureFlip", "");
            // 
            // chkVertical
            // 
            this.chkVertical.Name = "_chkVertical";
            this.chkVertical.Text = global::TitleEditor.Lang.GetText("Vertical", "");
            // 
            // chkHorizontal
            // 
            this.chkHorizontal.Name = "_chkHorizontal";
            this.chkHorizontal.Text = global::TitleEditor.Lang.GetText("Horizontal", "");
            // 
            // gMask
            // 
            this.gMask.Items.Add(this.mnuMask);
            this.gMask.Name = "_gMask";
            this.gMask.Text = global::TitleEditor.Lang.GetText("Mask", "");
            // 
            // mnuMask
            // 
            this.mnuMask.LargeImage = ((System.Drawing.Image)(resources.GetObject("_mnuMask.LargeImage")));
            this.mnuMask.Name = "_mnuMask";
            this.mnuMask.SmallImage = ((System.Drawing.Image)(resources.GetObject("_mnuMask.SmallImage")));
            this.mnuMask.SupportedGroupSizing = C1.Win.C1Ribbon.SupportedGroupSizing.SupportedLargeSmall;
            this.mnuMask.Text = global::TitleEditor.Lang.GetText("None", "");
            this.mnuMask.ToolTip = global::TitleEditor.Lang.GetText("CropsMasksAllPixels2", "");
            this.mnuMask.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.ImageAboveText;
            // 
            // gCrop
            // 
            this.gCrop.Image = ((System.Drawing.Image)(resources.GetObject("_gCrop.Image")));
            this.gCrop.Items.Add(this.RibbonToolBar2);
            this.gCrop.Items.Add(this.RibbonToolBar3);
            this.gCrop.Items.Add(this.RibbonToolBar4);
            this.gCrop.Items.Add(this.cmdCropReset);
            this.gCrop.Name = "_gCrop";
            this.gCrop.Text = global::TitleEditor.Lang.GetText("Crop", "");
            // 
            // RibbonToolBar2
            // 
            this.RibbonToolBar2.Items.Add(this.tbCropX0);
            this.RibbonToolBar2.Items.Add(this.tbCropX1);
            this.RibbonToolBar2.Name = "_RibbonToolBar2";
            // 
            // tbCropX0
            // 
            this.tbCropX0.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbCropX0.Name = "_tbCropX0";
            // 
            // tbCropX1
            // 
            this.tbCropX1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbCropX1.Name = "_tbCropX1";
            // 
            // RibbonToolBar3
            // 
            this.RibbonToolBar3.Items.Add(this.tbCropY0);
            this.RibbonToolBar3.Items.Add(this.tbCropY1);
            this.RibbonToolBar3.Name = "_RibbonToolBar3";
            // 
            // tbCropY0
            // 
            this.tbCropY0.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbCropY0.Name = "_tbCropY0";
            // 
            // tbCropY1
            // 
            this.tbCropY1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbCropY1.Name = "_tbCropY1";
            // 
            // RibbonToolBar4
            // 
            this.RibbonToolBar4.Items.Add(this.tbCropFeather);
            this.RibbonToolBar4.Name = "_RibbonToolBar4";
            // 
            // tbCropFeather
            // 
            this.tbCropFeather.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbCropFeather.Name = "_tbCropFeather";
            // 
            // cmdCropReset
            // 
            this.cmdCropReset.Name = "_cmdCropReset";
            this.cmdCropReset.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdCropReset.SmallImage")));
            // 
            // rStoryboards
            // 
            this.rStoryboards.Groups.Add(this.gClock);
            this.rStoryboards.Groups.Add(this.gPlayback);
            this.rStoryboards.Groups.Add(this.gStoryboard);
            this.rStoryboards.Groups.Add(this.gTransitions);
            this.rStoryboards.Groups.Add(this.gTransitionOptions);
            this.rStoryboards.Groups.Add(this.gTransitionOptionsContinuous);
            this.rStoryboards.Groups.Add(this.gDirection);
            this.rStoryboards.Groups.Add(this.gTransitionExtra);
            this.rStoryboards.Name = "_rStoryboards";
            this.rStoryboards.Text = global::TitleEditor.Lang.GetText("Animations", "");
            // 
            // gClock
            // 
            this.gClock.Items.Add(this.tlbClock);
            this.gClock.Items.Add(this.cmdClockPause);
            this.gClock.Items.Add(this.cmdClockPlay);
            this.gClock.Name = "_gClock";
            this.gClock.Text = global::TitleEditor.Lang.GetText("Clock", "");
            // 
            // tlbClock
            // 
            this.tlbClock.Name = "_tlbClock";
            // 
            // cmdClockPause
            // 
            this.cmdClockPause.LargeImage = ((System.Drawing.Image)(resources.GetObject("_cmdClockPause.LargeImage")));
            this.cmdClockPause.Name = "_cmdClockPause";
            this.cmdClockPause.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdClockPause.SmallImage")));
            this.cmdClockPause.SupportedGroupSizing = C1.Win.C1Ribbon.SupportedGroupSizing.SupportedLargeSmall;
            this.cmdClockPause.Text = global::TitleEditor.Lang.GetText("Pause", "");
            this.cmdClockPause.ToolTip = global::TitleEditor.Lang.GetText("PlayPauseAllAnimations", "");
            this.cmdClockPause.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.ImageAboveText;
            // 
            // cmdClockPlay
            // 
            this.cmdClockPlay.LargeImage = ((System.Drawing.Image)(resources.GetObject("_cmdClockPlay.LargeImage")));
            this.cmdClockPlay.Name = "_cmdClockPlay";
            this.cmdClockPlay.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdClockPlay.SmallImage")));
            this.cmdClockPlay.SupportedGroupSizing = C1.Win.C1Ribbon.SupportedGroupSizing.SupportedLargeSmall;
            this.cmdClockPlay.Text = global::TitleEditor.Lang.GetText("Play", "");
            this.cmdClockPlay.Visible = false;
            this.cmdClockPlay.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.ImageAboveText;
            // 
            // gPlayback
            // 
            this.gPlayback.Items.Add(this.cmdTransitionsPlayStop);
            this.gPlayback.Items.Add(this.cmdPlayInOut);
            this.gPlayback.Name = "_gPlayback";
            this.gPlayback.Text = global::TitleEditor.Lang.GetText("StoryboardPlayback", "");
            // 
            // cmdTransitionsPlayStop
            // 
            this.cmdTransitionsPlayStop.LargeImage = global::TitleEditor.My.Resources.Resources.Play32;
            this.cmdTransitionsPlayStop.Name = "_cmdTransitionsPlayStop";
            this.cmdTransitionsPlayStop.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdTransitionsPlayStop.SmallImage")));
            this.cmdTransitionsPlayStop.SupportedGroupSizing = C1.Win.C1Ribbon.SupportedGroupSizing.SupportedLargeSmall;
            this.cmdTransitionsPlayStop.Text = global::TitleEditor.Lang.GetText("Play", "");
            this.cmdTransitionsPlayStop.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.ImageAboveText;
            // 
            // cmdPlayInOut
            // 
            this.cmdPlayInOut.LargeImage = global::TitleEditor.My.Resources.Resources.InOut32;
            this.cmdPlayInOut.Name = "_cmdPlayInOut";
            this.cmdPlayInOut.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdPlayInOut.SmallImage")));
            this.cmdPlayInOut.SupportedGroupSizing = C1.Win.C1Ribbon.SupportedGroupSizing.SupportedLargeSmall;
            this.cmdPlayInOut.Text = global::TitleEditor.Lang.GetText("InOut", "");
            this.cmdPlayInOut.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.ImageAboveText;
            // 
            // gStoryboard
            // 
            this.gStoryboard.Items.Add(this.tPlayback1);
            this.gStoryboard.Items.Add(this.RibbonToolBar5);
            this.gStoryboard.Name = "_gStoryboard";
            this.gStoryboard.Text = global::TitleEditor.Lang.GetText("Storyboard", "");
            // 
            // tPlayback1
            // 
            this.tPlayback1.Items.Add(this.cboTransition);
            this.tPlayback1.Name = "_tPlayback1";
            // 
            // cboTransition
            // 
            this.cboTransition.DropDownStyle = C1.Win.C1Ribbon.RibbonComboBoxStyle.DropDownList;
            this.cboTransition.Name = "_cboTransition";
            this.cboTransition.TextAreaWidth = 90;
            // 
            // RibbonToolBar5
            // 
            this.RibbonToolBar5.Items.Add(this.cmdPrevEvent);
            this.RibbonToolBar5.Items.Add(this.cmdNextEvent);
            this.RibbonToolBar5.Items.Add(this.mnuStoryboardTools);
            this.RibbonToolBar5.Items.Add(this.cmdAnimationReport);
            this.RibbonToolBar5.Name = "_RibbonToolBar5";
            // 
            // cmdPrevEvent
            // 
            this.cmdPrevEvent.LargeImage = ((System.Drawing.Image)(resources.GetObject("_cmdPrevEvent.LargeImage")));
            this.cmdPrevEvent.Name = "_cmdPrevEvent";
            this.cmdPrevEvent.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdPrevEvent.SmallImage")));
            this.cmdPrevEvent.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.ImageAboveText;
            // 
            // cmdNextEvent
            // 
            this.cmdNextEvent.LargeImage = ((System.Drawing.Image)(resources.GetObject("_cmdNextEvent.LargeImage")));
            this.cmdNextEvent.Name = "_cmdNextEvent";
            this.cmdNextEvent.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdNextEvent.SmallImage")));
            this.cmdNextEvent.TextImageRelation = C1.Win.C1Ribbon.TextImageRelation.ImageAboveText;
            // 
            // mnuStoryboardTools
            // 
            this.mnuStoryboardTools.Items.Add(this.mnuStoryboardCopyTo);
            this.mnuStoryboardTools.Name = "_mnuStoryboardTools";
            this.mnuStoryboardTools.SmallImage = ((System.Drawing.Image)(resources.GetObject("_mnuStoryboardTools.SmallImage")));
            // 
            // mnuStoryboardCopyTo
            // 
            this.mnuStoryboardCopyTo.Name = "_mnuStoryboardCopyTo";
            this.mnuStoryboardCopyTo.SmallImage = ((System.Drawing.Image)(resources.GetObject("_mnuStoryboardCopyTo.SmallImage")));
            this.mnuStoryboardCopyTo.Text = global::TitleEditor.Lang.GetText("CopyTo", "");
            // 
            // cmdAnimationReport
            // 
            this.cmdAnimationReport.Name = "_cmdAnimationReport";
            this.cmdAnimationReport.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdAnimationReport.SmallImage")));
            this.cmdAnimationReport.ToolTip = global::TitleEditor.Lang.GetText("ViewListOfAllAnimationsInThisDocument", "");
            // 
            // gTransitions
            // 
            this.gTransitions.Items.Add(this.tbTransition1);
            this.gTransitions.Items.Add(this.tbTransition2);
            this.gTransitions.Items.Add(this.tbTransition3);
            this.gTransitions.Items.Add(this.glTransitions);
            this.gTransitions.Name = "_gTransitions";
            this.gTransitions.Text = global::TitleEditor.Lang.GetText("Transitions", "");
            // 
            // tbTransition1
            // 
            this.tbTransition1.Name = "_tbTransition1";
            this.tbTransition1.Pressed = true;
            this.tbTransition1.SmallImage = global::TitleEditor.My.Resources.Resources._1black16;
            this.tbTransition1.ToggleGroupName = "Transition";
            // 
            // tbTransition2
            // 
            this.tbTransition2.Name = "_tbTransition2";
            this.tbTransition2.SmallImage = global::TitleEditor.My.Resources.Resources._2black16;
            this.tbTransition2.ToggleGroupName = "Transition";
            // 
            // tbTransition3
            // 
            this.tbTransition3.Name = "_tbTransition3";
            this.tbTransition3.SmallImage = global::TitleEditor.My.Resources.Resources._3black16;
            this.tbTransition3.ToggleGroupName = "Transition";
            // 
            // glTransitions
            // 
            this.glTransitions.ItemSize = new System.Drawing.Size(40, 16);
            this.glTransitions.Name = "_glTransitions";
            this.glTransitions.SmallImage = ((System.Drawing.Image)(resources.GetObject("_glTransitions.SmallImage")));
            this.glTransitions.SupportedGroupSizing = C1.Win.C1Ribbon.SupportedGroupSizing.SupportedLargeSmall;
            this.glTransitions.Text = "Transitions";
            // 
            // gTransitionOptions
            // 
            this.gTransitionOptions.Items.Add(this.cboTransitionDelay);
            this.gTransitionOptions.Items.Add(this.cboTransitionDuration);
            this.gTransitionOptions.Items.Add(this.cboAnimationStyle);
            this.gTransitionOptions.Items.Add(this.chkReverse);
            this.gTransitionOptions.Name = "_gTransitionOptions";
            this.gTransitionOptions.Text = global::TitleEditor.Lang.GetText("Timing", "");
            // 
            // cboTransitionDelay
            // 
            this.cboTransitionDelay.Label = global::TitleEditor.Lang.GetText("Delay", "");
            this.cboTransitionDelay.LabelWidth = 50;
            this.cboTransitionDelay.Name = "_cboTransitionDelay";
            this.cboTransitionDelay.TextAreaWidth = 70;
            // 
            // cboTransitionDuration
            // 
            this.cboTransitionDuration.Label = global::TitleEditor.Lang.GetText("Duration", "");
            this.cboTransitionDuration.LabelWidth = 50;
            this.cboTransitionDuration.Name = "_cboTransitionDuration";
            this.cboTransitionDuration.TextAreaWidth = 70;
            // 
            // cboAnimationStyle
            // 
            this.cboAnimationStyle.DropDownStyle = C1.Win.C1Ribbon.RibbonComboBoxStyle.DropDownList;
            this.cboAnimationStyle.Label = global::TitleEditor.Lang.GetText("Style", "");
            this.cboAnimationStyle.LabelWidth = 50;
            this.cboAnimationStyle.Name = "_cboAnimationStyle";
            this.cboAnimationStyle.TextAreaWidth = 70;
            // 
            // chkReverse
            // 
            this.chkReverse.Name = "_chkReverse";
            this.chkReverse.Text = global::TitleEditor.Lang.GetText("Reverse", "");
            // 
            // gTransitionOptionsContinuous
            // 
            this.gTransitionOptionsContinuous.Items.Add(this.cboTransitionSpeed);
            this.gTransitionOptionsContinuous.Name = "_gTransitionOptionsContinuous";
            this.gTransitionOptionsContinuous.Text = global::TitleEditor.Lang.GetText("Timing", "");
            // 
            // cboTransitionSpeed
            // 
            this.cboTransitionSpeed.Label = global::TitleEditor.Lang.GetText("Speed", "");
            this.cboTransitionSpeed.LabelWidth = 50;
            this.cboTransitionSpeed.Name = "_cboTransitionSpeed";
            this.cboTransitionSpeed.TextAreaWidth = 60;
            // 
            // gDirection
            // 
            this.gDirection.Items.Add(this.UiDirectionControlHost1);
            this.gDirection.Name = "_gDirection";
            this.gDirection.Text = global::TitleEditor.Lang.GetText("Direction", "");
            // 
            // UiDirectionControlHost1
            // 
            this.UiDirectionControlHost1.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.UiDirectionControlHost1.Name = "_UiDirectionControlHost1";
            // 
            // gTransitionExtra
            // 
            this.gTransitionExtra.Items.Add(this.cboAxis);
            this.gTransitionExtra.Name = "_gTransitionExtra";
            this.gTransitionExtra.Text = global::TitleEditor.Lang.GetText("Options", "");
            // 
            // cboAxis
            // 
            this.cboAxis.DropDownStyle = C1.Win.C1Ribbon.RibbonComboBoxStyle.DropDownList;
            this.cboAxis.Label = "Axis";
            this.cboAxis.Name = "_cboAxis";
            this.cboAxis.TextAreaWidth = 40;
            // 
            // tData
            // 
            this.tData.Groups.Add(this.gData);
            this.tData.Name = "_tData";
            this.tData.Text = global::TitleEditor.Lang.GetText("Data", "");
            // 
            // gData
            // 
            this.gData.Items.Add(this.chkDataHidden);
            this.gData.Items.Add(this.chkDataNoEvents);
            this.gData.Items.Add(this.chkDataVisible);
            this.gData.Name = "_gData";
            this.gData.Text = global::TitleEditor.Lang.GetText("Options", "");
            // 
            // chkDataHidden
            // 
            this.chkDataHidden.Name = "_chkDataHidden";
            this.chkDataHidden.Text = global::TitleEditor.Lang.GetText("Hidden", "");
            // 
            // chkDataNoEvents
            // 
            this.chkDataNoEvents.Name = "_chkDataNoEvents";
            this.chkDataNoEvents.Text = global::TitleEditor.Lang.GetText("DisableEvents", "");
            // 
            // chkDataVisible
            // 
            this.chkDataVisible.Name = "_chkDataVisible";
            this.chkDataVisible.Text = global::TitleEditor.Lang.GetText("ShowVisibleToggle", "");
            // 
            // RibbonTopToolBar1
            // 
            this.RibbonTopToolBar1.Name = "_RibbonTopToolBar1";
            this.RibbonTopToolBar1.Visible = false;
            // 
            // cStatusBar
            // 
            this.cStatusBar.AutoSizeElement = C1.Framework.AutoSizeElement.Width;
            this.cStatusBar.LeftPaneItems.Add(this.lblFormat);
            this.cStatusBar.LeftPaneItems.Add(this.lblFPS);
            this.cStatusBar.LeftPaneItems.Add(this.RibbonSeparator2);
            this.cStatusBar.LeftPaneItems.Add(this.lblPosition);
            this.cStatusBar.Location = new System.Drawing.Point(0, 611);
            this.cStatusBar.Name = "_cStatusBar";
            this.cStatusBar.RightPaneItems.Add(this.cmdSafeAreas);
            this.cStatusBar.RightPaneItems.Add(this.cmdAlignLock);
            this.cStatusBar.RightPaneItems.Add(this.tbZoom);
            this.cStatusBar.RightPaneItems.Add(this.cmdFitWindow);
            this.cStatusBar.Size = new System.Drawing.Size(1277, 22);
            this.cStatusBar.VisualStyle = C1.Win.C1Ribbon.VisualStyle.Office2010Blue;
            // 
            // lblFormat
            // 
            this.lblFormat.Name = "_lblFormat";
            this.lblFormat.Text = "Format";
            // 
            // lblFPS
            // 
            this.lblFPS.Name = "_lblFPS";
            this.lblFPS.Text = "0 FPS";
            // 
            // RibbonSeparator2
            // 
            this.RibbonSeparator2.Name = "_RibbonSeparator2";
            // 
            // lblPosition
            // 
            this.lblPosition.Name = "_lblPosition";
            this.lblPosition.SmallImage = ((System.Drawing.Image)(resources.GetObject("_lblPosition.SmallImage")));
            this.lblPosition.Text = "0,0";
            // 
            // cmdSafeAreas
            // 
            this.cmdSafeAreas.Name = "_cmdSafeAreas";
            this.cmdSafeAreas.Pressed = true;
            this.cmdSafeAreas.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdSafeAreas.SmallImage")));
            this.cmdSafeAreas.Text = global::TitleEditor.Lang.GetText("SafeAreas", "");
            // 
            // cmdAlignLock
            // 
            this.cmdAlignLock.Name = "_cmdAlignLock";
            this.cmdAlignLock.Pressed = true;
            this.cmdAlignLock.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdAlignLock.SmallImage")));
            this.cmdAlignLock.Text = global::TitleEditor.Lang.GetText("AlignLock", "");
            // 
            // tbZoom
            // 
            this.tbZoom.Maximum = 400;
            this.tbZoom.Minimum = 1;
            this.tbZoom.Name = "_tbZoom";
            this.tbZoom.StepFrequency = 1;
            this.tbZoom.TickFrequency = 0;
            this.tbZoom.Value = 100;
            // 
            // cmdFitWindow
            // 
            this.cmdFitWindow.Name = "_cmdFitWindow";
            this.cmdFitWindow.SmallImage = ((System.Drawing.Image)(resources.GetObject("_cmdFitWindow.SmallImage")));
            this.cmdFitWindow.Text = global::TitleEditor.Lang.GetText("FitToWindow", "");
            // 
            // ctxRightClick
            // 
            this.ctxRightClick.Name = "ctxRightClick";
            this.ctxRightClick.Size = new System.Drawing.Size(61, 4);
            // 
            // frmmain
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.ClientSize = new System.Drawing.Size(1277, 633);
            this.Controls.Add(this.pContent);
            this.Controls.Add(this.pTools);
            this.Controls.Add(this.pLayers);
            this.Controls.Add(this.rMenu);
            this.Controls.Add(this.cStatusBar);
            this.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.Name = "frmmain";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "GT Designer";
            this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
            this.pContent.ResumeLayout(false);
            this.pLayers.ResumeLayout(false);
            this.pObjectsHolder.ResumeLayout(false);
            this.pLayersToolbar.ResumeLayout(false);
            this.pTools.ResumeLayout(false);
            this.pTools.PerformLayout();
            this.tControls.ResumeLayout(false);
            this.tControls.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.rMenu)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cStatusBar)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
