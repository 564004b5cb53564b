using System.Runtime.CompilerServices;
using GraphicsUI;

namespace TitleEditor
{
    public partial class frmmain : System.Windows.Forms.Form
    {
        internal virtual C1.Win.C1Ribbon.RibbonCheckBox chkVertical { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonCheckBox chkHorizontal { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonSeparator RibbonSeparator1 { get; set; }

        private C1.Win.C1Ribbon.RibbonButton _cmdImportPSD;

        internal virtual C1.Win.C1Ribbon.RibbonButton cmdImportPSD
        {
            get
            {
                return _cmdImportPSD;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler value_Click = cmdImportPSD_Click;
                C1.Win.C1Ribbon.RibbonButton withEventsField__cmdImportPSD = _cmdImportPSD;
                if (withEventsField__cmdImportPSD is not null)
                    withEventsField__cmdImportPSD.Click -= value_Click;
                _cmdImportPSD = value;
                withEventsField__cmdImportPSD = _cmdImportPSD;
                if (withEventsField__cmdImportPSD is not null)
                    withEventsField__cmdImportPSD.Click += value_Click;
            }
        }

        internal virtual C1.Win.C1Ribbon.RibbonLabel lblFPS { get; set; }

        private C1.Win.C1Ribbon.RibbonButton _cmdExportPNG;

        internal virtual C1.Win.C1Ribbon.RibbonButton cmdExportPNG
        {
            get
            {
                return _cmdExportPNG;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler value_Click = cmdExportPNG_Click;
                C1.Win.C1Ribbon.RibbonButton withEventsField__cmdExportPNG = _cmdExportPNG;
                if (withEventsField__cmdExportPNG is not null)
                    withEventsField__cmdExportPNG.Click -= value_Click;
                _cmdExportPNG = value;
                withEventsField__cmdExportPNG = _cmdExportPNG;
                if (withEventsField__cmdExportPNG is not null)
                    withEventsField__cmdExportPNG.Click += value_Click;
            }
        }

        internal virtual C1.Win.C1Ribbon.RibbonSeparator RibbonSeparator2 { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonLabel lblPosition { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonMenu mnuDock { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonButton cmdDockTop { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonButton cmdDockFill { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonButton cmdDockLeft { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonButton cmdDockRight { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonButton cmdDockBottom { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonGroup gTransitionOptions { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonComboBox cboTransitionDelay { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonComboBox cboTransitionDuration { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonCheckBox chkReverse { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonButton cmdPlayInOut { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonComboBox cboAnimationStyle { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonGroup gTest { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonButton cmdTest { get; set; }

        private System.Windows.Forms.ToolStripButton _toolText3D;

        internal virtual System.Windows.Forms.ToolStripButton toolText3D
        {
            get
            {
                return _toolText3D;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler value_Click = toolRectangle_Click;
                System.Windows.Forms.ToolStripButton withEventsField__toolText3D = _toolText3D;
                if (withEventsField__toolText3D is not null)
                    withEventsField__toolText3D.Click -= value_Click;
                _toolText3D = value;
                withEventsField__toolText3D = _toolText3D;
                if (withEventsField__toolText3D is not null)
                    withEventsField__toolText3D.Click += value_Click;
            }
        }

        internal virtual C1.Win.C1Ribbon.RibbonGroup gMask { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonMenu mnuMask { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonToggleButton cmdWordWrapping { get; set; }

        private System.Windows.Forms.ToolStripButton _toolTicker;

        internal virtual System.Windows.Forms.ToolStripButton toolTicker
        {
            get
            {
                return _toolTicker;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler value_Click = toolRectangle_Click;
                System.Windows.Forms.ToolStripButton withEventsField__toolTicker = _toolTicker;
                if (withEventsField__toolTicker is not null)
                    withEventsField__toolTicker.Click -= value_Click;
                _toolTicker = value;
                withEventsField__toolTicker = _toolTicker;
                if (withEventsField__toolTicker is not null)
                    withEventsField__toolTicker.Click += value_Click;
            }
        }

        internal virtual C1.Win.C1Ribbon.RibbonGroup gGeometry { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonGallery galGeometry { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonGroup gClock { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonToolBar tlbClock { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonButton cmdClockPlay { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonButton cmdClockPause { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonGroup gDirection { get; set; }

        internal virtual UIDirectionControlHost UiDirectionControlHost1 { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonToggleButton cmdUppercase { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonGroup gTransitionOptionsContinuous { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonComboBox cboTransitionSpeed { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonGroup gRotate { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonGroup gOpacity { get; set; }

        internal virtual UITrackBarControlHost tbTransparencyHost { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonToggleButton tbTransition1 { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonToggleButton tbTransition2 { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonToggleButton tbTransition3 { get; set; }

        internal virtual UIDragNumberBoxHost txtLocationX { get; set; }

        internal virtual UIDragNumberBoxHost txtLocationY { get; set; }

        internal virtual UIDragNumberBoxHost txtLocationZ { get; set; }

        internal virtual UIDragNumberBoxHost txtRotateX { get; set; }

        internal virtual UIDragNumberBoxHost txtRotateY { get; set; }

        internal virtual UIDragNumberBoxHost txtRotateZ { get; set; }

        internal virtual UIDragNumberBoxHost txtDimensionsWidth { get; set; }

        internal virtual UIDragNumberBoxHost txtDimensionsHeight { get; set; }

        internal virtual UIDragNumberBoxHost txtDimensionsDepth { get; set; }

        internal virtual UIDragNumberBoxHost txtRadiusX { get; set; }

        internal virtual UIDragNumberBoxHost txtRadiusY { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonTab tStyles { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonGroup gStyleOptions { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonGroup gStyles { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonGallery galStyles { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonMenu mnuStyleSets { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonSplitButton cmdUndoSmall { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonSplitButton cmdRedoSmall { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonMenu mnuTextAutoSize { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonGroup gTicker { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonComboBox cboTickerType { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonComboBox cboTickerSpeed { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonComboBox cboTickerDirection { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonTab tData { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonGroup gData { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonCheckBox chkDataHidden { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonCheckBox chkDataNoEvents { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonGroup gCrop { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonToolBar RibbonToolBar2 { get; set; }

        internal virtual UITrackBarControlHost tbCropX0 { get; set; }

        internal virtual UITrackBarControlHost tbCropX1 { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonToolBar RibbonToolBar3 { get; set; }

        internal virtual UITrackBarControlHost tbCropY0 { get; set; }

        internal virtual UITrackBarControlHost tbCropY1 { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonToolBar RibbonToolBar4 { get; set; }

        internal virtual UITrackBarControlHost tbCropFeather { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonButton cmdPrevEvent { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonButton cmdNextEvent { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonGroup gImage { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonToolBar tbImage { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonButton cmdImageBrowse { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonComboBox cboImageSize { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonButton cmdGroup { get; set; }

        internal virtual System.Windows.Forms.ToolTip ToolTip1 { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonButton cmdCutSmall { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonButton cmdCopySmall { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonButton cmdPasteSmall { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonSeparator RibbonSeparator3 { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonMenu mnuStoryboardTools { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonMenu mnuStoryboardCopyTo { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonLabel lblFormat { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonSeparator RibbonSeparator4 { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonListItem lstRecent { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonGroup gAdvanced { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonComboBox cboCompositingMode { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonButton cmdTest2 { get; set; }

        private System.Windows.Forms.ToolStripButton _toolTriangle;

        internal virtual System.Windows.Forms.ToolStripButton toolTriangle
        {
            get
            {
                return _toolTriangle;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler value_Click = toolRectangle_Click;
                System.Windows.Forms.ToolStripButton withEventsField__toolTriangle = _toolTriangle;
                if (withEventsField__toolTriangle is not null)
                    withEventsField__toolTriangle.Click -= value_Click;
                _toolTriangle = value;
                withEventsField__toolTriangle = _toolTriangle;
                if (withEventsField__toolTriangle is not null)
                    withEventsField__toolTriangle.Click += value_Click;
            }
        }

        private System.Windows.Forms.ToolStripButton _toolRightTriangle;

        internal virtual System.Windows.Forms.ToolStripButton toolRightTriangle
        {
            get
            {
                return _toolRightTriangle;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler value_Click = toolRectangle_Click;
                System.Windows.Forms.ToolStripButton withEventsField__toolRightTriangle = _toolRightTriangle;
                if (withEventsField__toolRightTriangle is not null)
                    withEventsField__toolRightTriangle.Click -= value_Click;
                _toolRightTriangle = value;
                withEventsField__toolRightTriangle = _toolRightTriangle;
                if (withEventsField__toolRightTriangle is not null)
                    withEventsField__toolRightTriangle.Click += value_Click;
            }
        }

        internal virtual C1.Win.C1Ribbon.RibbonGroup gPlayback { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonToolBar tPlayback1 { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonComboBox cboTransition { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonGroup gUndo { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonGroup gClipboard { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonButton cmdCut { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonButton cmdCopy { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonButton cmdPaste { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonSplitButton cmdUndoBig { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonSplitButton cmdRedoBig { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonButton cmdSkewReset { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonButton cmdCropReset { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonButton cmdRadiusReset { get; set; }

        private C1.Win.C1Ribbon.RibbonToggleButton _cmdSafeAreas;

        internal virtual C1.Win.C1Ribbon.RibbonToggleButton cmdSafeAreas
        {
            get
            {
                return _cmdSafeAreas;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler value_PressedChanged = cmdSafeAreas_PressedChanged;
                C1.Win.C1Ribbon.RibbonToggleButton withEventsField__cmdSafeAreas = _cmdSafeAreas;
                if (withEventsField__cmdSafeAreas is not null)
                    withEventsField__cmdSafeAreas.PressedChanged -= value_PressedChanged;
                _cmdSafeAreas = value;
                withEventsField__cmdSafeAreas = _cmdSafeAreas;
                if (withEventsField__cmdSafeAreas is not null)
                    withEventsField__cmdSafeAreas.PressedChanged += value_PressedChanged;
            }
        }

        internal virtual System.Windows.Forms.ContextMenuStrip ctxRightClick { get; set; }

        internal virtual UIButton cmdPlayTransitions { get; set; }

        internal virtual UIButton cmdPlayInOutTransitions { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonToolBar RibbonToolBar5 { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonGroup gTransitionExtra { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonComboBox cboAxis { get; set; }

        private System.Windows.Forms.HScrollBar _ContentHScroll;

        internal virtual System.Windows.Forms.HScrollBar ContentHScroll
        {
            get
            {
                return _ContentHScroll;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                System.Windows.Forms.ScrollEventHandler value_Scroll = ContentHScroll_Scroll;
                System.EventHandler value_ValueChanged = ContentHScroll_Scroll;
                System.Windows.Forms.HScrollBar withEventsField__ContentHScroll = _ContentHScroll;
                if (withEventsField__ContentHScroll is not null)
                {
                    withEventsField__ContentHScroll.Scroll -= value_Scroll;
                    withEventsField__ContentHScroll.ValueChanged -= value_ValueChanged;
                }

                _ContentHScroll = value;
                withEventsField__ContentHScroll = _ContentHScroll;
                if (withEventsField__ContentHScroll is not null)
                {
                    withEventsField__ContentHScroll.Scroll += value_Scroll;
                    withEventsField__ContentHScroll.ValueChanged += value_ValueChanged;
                }
            }
        }

        private System.Windows.Forms.VScrollBar _ContentVScroll;

        internal virtual System.Windows.Forms.VScrollBar ContentVScroll
        {
            get
            {
                return _ContentVScroll;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler value_ValueChanged = ContentVScroll_ValueChanged;
                System.Windows.Forms.ScrollEventHandler value_Scroll = ContentVScroll_ValueChanged;
                System.Windows.Forms.VScrollBar withEventsField__ContentVScroll = _ContentVScroll;
                if (withEventsField__ContentVScroll is not null)
                {
                    withEventsField__ContentVScroll.ValueChanged -= value_ValueChanged;
                    withEventsField__ContentVScroll.Scroll -= value_Scroll;
                }

                _ContentVScroll = value;
                withEventsField__ContentVScroll = _ContentVScroll;
                if (withEventsField__ContentVScroll is not null)
                {
                    withEventsField__ContentVScroll.ValueChanged += value_ValueChanged;
                    withEventsField__ContentVScroll.Scroll += value_Scroll;
                }
            }
        }

        private C1.Win.C1Ribbon.RibbonButton _cmdFitWindow;

        internal virtual C1.Win.C1Ribbon.RibbonButton cmdFitWindow
        {
            get
            {
                return _cmdFitWindow;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler value_Click = cmdFitWindow_Click;
                C1.Win.C1Ribbon.RibbonButton withEventsField__cmdFitWindow = _cmdFitWindow;
                if (withEventsField__cmdFitWindow is not null)
                    withEventsField__cmdFitWindow.Click -= value_Click;
                _cmdFitWindow = value;
                withEventsField__cmdFitWindow = _cmdFitWindow;
                if (withEventsField__cmdFitWindow is not null)
                    withEventsField__cmdFitWindow.Click += value_Click;
            }
        }

        internal virtual C1.Win.C1Ribbon.RibbonToggleButton cmdRTL { get; set; }

        internal virtual C1.Win.C1Ribbon.RibbonComboBox cboFontWeight { get; set; }

        private C1.Win.C1Ribbon.RibbonToggleButton _cmdAlignLock;

        internal virtual C1.Win.C1Ribbon.RibbonToggleButton cmdAlignLock
        {
            get
            {
                return _cmdAlignLock;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler value_PressedChanged = cmdAlignLock_PressedChanged;
                C1.Win.C1Ribbon.RibbonToggleButton withEventsField__cmdAlignLock = _cmdAlignLock;
                if (withEventsField__cmdAlignLock is not null)
                    withEventsField__cmdAlignLock.PressedChanged -= value_PressedChanged;
                _cmdAlignLock = value;
                withEventsField__cmdAlignLock = _cmdAlignLock;
                if (withEventsField__cmdAlignLock is not null)
                    withEventsField__cmdAlignLock.PressedChanged += value_PressedChanged;
            }
        }
    }
}
