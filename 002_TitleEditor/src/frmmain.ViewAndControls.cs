/*
 * Handles navigation of the title preview and a few ribbon commands, and holds the form's control
 * properties. The scrollbar handlers turn scroll positions into pan offsets on m_PanZoom and then
 * call ResizePreview. The mouse wheel either changes tbZoom when Ctrl is held or moves the
 * vertical scrollbar. Resize serializes the current composition, resizes it on a temporary
 * composition and swaps in a new instance built from the result. The control properties that carry
 * events detach their handler from the old control and attach it to the new one on each
 * assignment, so assigning through these properties is what subscribes the listed handlers.
 */
using System;
using System.Drawing.Printing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using C1.Win.C1Ribbon;
using GraphicsEngine;
using GraphicsUI;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;


namespace TitleEditor
{
	public partial class frmmain : Form
	{
		/// <summary>
		/// Only the Home key is handled: it replays the in and out animation through m_Transitions.
		/// It does nothing while m_Transitions is null, and every other key is ignored.
		/// </summary>
		private void m_Objects_FunctionKeyPress(object sender, KeyEventArgs e)
		{
			if (e.KeyData == Keys.Home)
			{
				if (m_Transitions != null)
				{
					m_Transitions.PlayInOut();
				}
			}
		}

		/// <summary>
		/// Converts the horizontal bar position into the X pan offset and relays out the preview.
		/// </summary>
		private void ContentHScroll_Scroll(object sender, EventArgs e)
		{
			// Returns early while IsUpdating() reports true, so bar movements in that state
			// neither overwrite m_PanZoom nor trigger a relayout.
			if (IsUpdating())
				return;
			// The second argument is false for the horizontal bar and true for the vertical one,
			// so one conversion serves both axes.
			float value = PanFromScroll(ContentHScroll.Value, false);
			m_PanZoom.X = value;
			// ResizePreview runs after the offset is stored so the preview is laid out with the
			// new pan.
			ResizePreview();
		}

		/// <summary>
		/// Vertical counterpart of ContentHScroll_Scroll, using the same steps but writing the Y
		/// pan offset and passing true to PanFromScroll.
		/// </summary>
		private void ContentVScroll_ValueChanged(object sender, EventArgs e)
		{
			if (IsUpdating())
				return;
			float value = PanFromScroll(ContentVScroll.Value, true);
			m_PanZoom.Y = value;
			ResizePreview();
		}

		private void cmdFitWindow_Click(object sender, EventArgs e)
		{
			FitToWindow();
		}

		/// <summary>
		/// Resets zoom to 100, the value the mouse-wheel handler also uses as its floor, then
		/// relays out the preview.
		/// </summary>
		private void FitToWindow()
		{
			tbZoom.Value = 100;
			// Calling ResizePreview directly refreshes the preview whether or not
			// tbZoom_ValueChanged runs for this assignment, for example when tbZoom was already at
			// 100.
			ResizePreview();
		}

		private void pctPreview_MouseWheel(object sender, MouseEventArgs e)
		{
			// One standard wheel notch reports a Delta of 120, giving a step of 12. Math.Round
			// uses banker's rounding by default, so a Delta of 5 gives 0 and a Delta of 15 gives
			// 2.
			int change = (int)Math.Round(e.Delta / 10d);
			// With Ctrl held the wheel zooms. Otherwise it scrolls, but only while ContentVScroll
			// is visible; with the bar hidden and no Ctrl the wheel has no effect.
			if (UIHelper.IsCtrlKey())
			{
				// Example: zoom 150 and one notch back (Delta -120) gives 150 - 12 = 138, which is
				// then kept within tbZoom's Minimum and Maximum.
				change += tbZoom.Value;
				if (change > tbZoom.Maximum)
					change = tbZoom.Maximum;
				if (change < tbZoom.Minimum)
					change = tbZoom.Minimum;
				// Applied after the range clamp, so it wins even if tbZoom.Minimum is lower; for
				// example 105 with one notch back would be 93 and becomes 100.
				if (change < 100)
					change = 100;
				// fits to window if value goes less then this.
				// this stops the randon variance in the zoom hopping
				// about at 99 or 101
				tbZoom.Value = change;
			}
			else if (ContentVScroll.Visible)
			{
				// Negated so that wheeling forward (positive Delta) lowers the scroll value toward
				// Minimum; for example a value of 50 and a Delta of 120 gives 50 - 12 = 38.
				change = -change;
				change += ContentVScroll.Value;
				if (change > ContentVScroll.Maximum)
					change = ContentVScroll.Maximum;
				if (change < ContentVScroll.Minimum)
					change = ContentVScroll.Minimum;
				// Only this assignment moves the view; the pan itself comes from whatever handles
				// the bar's value change.
				ContentVScroll.Value = change;
			}
		}

		private void pObjectsHolder_Paint(object sender, PaintEventArgs e)
		{

		}

		private void pObjectsHolder_Resize(object sender, EventArgs e)
		{

		}

		private void cmdAlignLock_PressedChanged(object sender, EventArgs e)
		{
			// The pressed state is copied on every change, so AlignLock always matches the toggle
			// button.
			GraphicsEditor.AlignLock = cmdAlignLock.Pressed;
		}

		/// <summary>
		/// Fill runs before ShowDialog so the report already holds the current composition when the
		/// modal dialog opens. The using block disposes the dialog once it closes.
		/// </summary>
		private void cmdAnimationReport_Click(object sender, EventArgs e)
		{
			using (frmAnimationView f = new frmAnimationView())
			{
				f.Fill(m_Instance.Composition);
				f.ShowDialog();
			}
		}

		/// <summary>
		/// Rebuilds the open title at a newly chosen format size and replaces the current instance
		/// with the result. Any exception is shown in an error box titled Resize. A failure before
		/// m_Filename is cleared leaves both the instance and the file name as they were.
		/// </summary>
		private void cmdResize_Click(object sender, EventArgs e)
		{
			try
			{
				// A false result from PromptSave stops the command before any dialog is shown.
				if (!PromptSave())
					return;

				// The new-document dialog is reused with its caption set to the localized Resize
				// text. Only its format selection is read back, and only after the user confirms
				// with OK.
				using (var f = new frmNewDocument())
				{
					f.Text = Lang.GetText("Resize", "");
					if (f.ShowDialog() != DialogResult.OK)
						return;
					var format = default(GraphicsFormat);
					// The combo selection is read as a GraphicsFormat, with the default value
					// passed alongside, and then mapped to a GraphicsSize by GraphicsHelper.
					format = (GraphicsFormat)UIHelper.GetEnumFromCombo2(f.cboFormat, format);
					GraphicsSize size = GraphicsHelper.GetSizeFromFormat(format);
					// The live composition is serialized, and the resize runs on a separate
					// composition built from that document on a DummyFactory device, not on
					// m_Instance.Composition itself.
					var doc = m_Instance.Composition.ToDocument();
					using (DummyFactory DF = new DummyFactory())
					using (GraphicsComposition comp = new GraphicsComposition(DF.Device, doc))
					{
						// Resizing and the second serialization both happen inside the using
						// block, before the device and the temporary composition are disposed.
						comp.Resize(size);
						doc = comp.ToDocument();
					}
					// m_Filename is cleared before UpdateTitle runs, so the resized title is no
					// longer bound to the file name it had.
					m_Filename = null;
					// The new instance comes from GTMain.Factory, not from the temporary
					// DummyFactory that was just disposed.
					UpdateInstance(GTMain.Factory.CreateInstance(doc));
					UpdateTitle();
				}
			}
			catch (Exception ex)
			{
				UIHelper.ShowError(ex, "Resize");
			}
		}

		/// <summary>
		/// Assigning the timer moves the Tick subscription: timTick_Tick is removed from the
		/// previous timer and added to the new one, and assigning null leaves it attached to none.
		/// Removal works with a freshly created delegate because delegates compare equal when they
		/// target the same method on the same object.
		/// </summary>
		internal virtual Timer timTick
		{
			get
			{
				return _timTick;
			}

			// Synchronized locks on the form instance, so no two setters marked this way run at
			// the same time for one form.
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler tickHandler = new EventHandler(timTick_Tick);
				Timer timer = _timTick;
				if (timer is object)
				{
					timer.Tick -= tickHandler;
				}

				_timTick = value;
				timer = _timTick;
				if (timer is object)
				{
					timer.Tick += tickHandler;
				}
			}
		}

		/// <summary>
		/// Uses the same swap pattern for ClientSizeChanged, so pContent_ClientSizeChanged follows
		/// whichever panel is currently assigned.
		/// </summary>
		internal virtual Panel pContent
		{
			get
			{
				return _pContent;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler clientSizeChangedHandler = new EventHandler(pContent_ClientSizeChanged);
				Panel panel = _pContent;
				if (panel is object)
				{
					panel.ClientSizeChanged -= clientSizeChangedHandler;
				}

				_pContent = value;
				panel = _pContent;
				if (panel is object)
				{
					panel.ClientSizeChanged += clientSizeChangedHandler;
				}
			}
		}

		/// <summary>
		/// Plain storage without event wiring, unlike the synchronized setters, so replacing this
		/// panel carries no subscriptions over.
		/// </summary>
		internal virtual Panel pLayers
{
			get
{
				return _pLayers;
			}

			set
{
				_pLayers = value;
			}
		}

		internal virtual UIObjectList oObjects
		{
			get
			{
				return _oObjects;
			}

			set
			{
				_oObjects = value;
			}
		}

		internal virtual Panel pLayersToolbar
		{
			get
			{
				return _pLayersToolbar;
			}

			set
			{
				_pLayersToolbar = value;
			}
		}

		internal virtual GraphicsUI.UIButton cmdAddObject
		{
			get
			{
				return _cmdAddObject;
			}

			set
			{
				_cmdAddObject = value;
			}
		}

		internal virtual GraphicsUI.UIButton cmdDeleteObject
		{
			get
			{
				return _cmdDeleteObject;
			}

			set
			{
				_cmdDeleteObject = value;
			}
		}

		/// <summary>
		/// Paint and Resize are detached together and attached together, so both handlers always
		/// follow the same panel.
		/// </summary>
		internal virtual UIObjectPanel pObjectsHolder
		{
			get
			{
				return _pObjectsHolder;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				PaintEventHandler paintHandler = new PaintEventHandler(pObjectsHolder_Paint);
				EventHandler resizeHandler = new EventHandler(pObjectsHolder_Resize);
				UIObjectPanel objectPanel = _pObjectsHolder;
				if (objectPanel is object)
				{
					objectPanel.Paint -= paintHandler;
					objectPanel.Resize -= resizeHandler;
				}

				_pObjectsHolder = value;
				objectPanel = _pObjectsHolder;
				if (objectPanel is object)
				{
					objectPanel.Paint += paintHandler;
					objectPanel.Resize += resizeHandler;
				}
			}
		}

		internal virtual Panel pTools
		{
			get
			{
				return _pTools;
			}

			set
			{
				_pTools = value;
			}
		}

		internal virtual ToolStrip tControls
		{
			get
			{
				return _tControls;
			}

			set
			{
				_tControls = value;
			}
		}

		/// <summary>
		/// All five tool buttons (toolCursor, toolText, toolRectangle, toolEllipse and toolImage)
		/// send Click to toolRectangle_Click, which receives the clicked button as its sender.
		/// </summary>
		internal virtual ToolStripButton toolCursor
		{
			get
			{
				return _toolCursor;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler clickHandler = new EventHandler(toolRectangle_Click);
				ToolStripButton toolStripButton = _toolCursor;
				if (toolStripButton is object)
				{
					toolStripButton.Click -= clickHandler;
				}

				_toolCursor = value;
				toolStripButton = _toolCursor;
				if (toolStripButton is object)
				{
					toolStripButton.Click += clickHandler;
				}
			}
		}

		internal virtual ToolStripButton toolText
		{
			get
			{
				return _toolText;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler clickHandler = new EventHandler(toolRectangle_Click);
				ToolStripButton toolStripButton = _toolText;
				if (toolStripButton is object)
				{
					toolStripButton.Click -= clickHandler;
				}

				_toolText = value;
				toolStripButton = _toolText;
				if (toolStripButton is object)
				{
					toolStripButton.Click += clickHandler;
				}
			}
		}

		internal virtual ToolStripButton toolRectangle
		{
			get
			{
				return _toolRectangle;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler clickHandler = new EventHandler(toolRectangle_Click);
				ToolStripButton toolStripButton = _toolRectangle;
				if (toolStripButton is object)
				{
					toolStripButton.Click -= clickHandler;
				}

				_toolRectangle = value;
				toolStripButton = _toolRectangle;
				if (toolStripButton is object)
				{
					toolStripButton.Click += clickHandler;
				}
			}
		}

		internal virtual ToolStripButton toolEllipse
		{
			get
			{
				return _toolEllipse;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler clickHandler = new EventHandler(toolRectangle_Click);
				ToolStripButton toolStripButton = _toolEllipse;
				if (toolStripButton is object)
				{
					toolStripButton.Click -= clickHandler;
				}

				_toolEllipse = value;
				toolStripButton = _toolEllipse;
				if (toolStripButton is object)
				{
					toolStripButton.Click += clickHandler;
				}
			}
		}

		/// <summary>
		/// The last of the five tool buttons that share toolRectangle_Click, wired with the same
		/// detach-then-attach setter.
		/// </summary>
		internal virtual ToolStripButton toolImage
		{
			get
			{
				return _toolImage;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler clickHandler = new EventHandler(toolRectangle_Click);
				ToolStripButton toolStripButton = _toolImage;
				if (toolStripButton is object)
				{
					toolStripButton.Click -= clickHandler;
				}

				_toolImage = value;
				toolStripButton = _toolImage;
				if (toolStripButton is object)
				{
					toolStripButton.Click += clickHandler;
				}
			}
		}

		internal virtual UIRenderTarget pctPreview
		{
			get
			{
				return _pctPreview;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				// Rendered is handled through a lambda that casts its EventArgs to PaintEventArgs
				// before calling pctPreview_Paint. An event raised with any other argument type
				// would throw InvalidCastException inside the handler.
				UIRenderTarget.RenderedEventHandler renderedHandler = new UIRenderTarget.RenderedEventHandler((object a0, EventArgs a1) => pctPreview_Paint(a0, (PaintEventArgs)a1));
				MouseEventHandler mouseUpHandler = new MouseEventHandler(pctPreview_MouseUp);
				// This subscription is what makes Ctrl+wheel zoom and plain-wheel scrolling work
				// over the preview.
				MouseEventHandler mouseWheelHandler = new MouseEventHandler(pctPreview_MouseWheel);
				UIRenderTarget renderTarget = _pctPreview;
				if (renderTarget is object)
				{
					renderTarget.Rendered -= renderedHandler;
					renderTarget.MouseUp -= mouseUpHandler;
					renderTarget.MouseWheel -= mouseWheelHandler;
				}

				_pctPreview = value;
				renderTarget = _pctPreview;
				if (renderTarget is object)
				{
					renderTarget.Rendered += renderedHandler;
					renderTarget.MouseUp += mouseUpHandler;
					renderTarget.MouseWheel += mouseWheelHandler;
				}
			}
		}

		/// <summary>
		/// The ribbon references from here on only store the control; their setters attach no
		/// handlers unless they are shown doing so.
		/// </summary>
		internal virtual C1Ribbon rMenu
		{
			get
			{
				return _rMenu;
			}

			set
			{
				_rMenu = value;
			}
		}

		internal virtual RibbonApplicationMenu rAppMenu
		{
			get
			{
				return _rAppMenu;
			}

			set
			{
				_rAppMenu = value;
			}
		}

		internal virtual RibbonBottomToolBar RibbonBottomToolBar1
		{
			get
			{
				return _RibbonBottomToolBar1;
			}

			set
			{
				_RibbonBottomToolBar1 = value;
			}
		}

		internal virtual RibbonConfigToolBar RibbonConfigToolBar1
		{
			get
			{
				return _RibbonConfigToolBar1;
			}

			set
			{
				_RibbonConfigToolBar1 = value;
			}
		}

		internal virtual RibbonQat RibbonQat1
		{
			get
			{
				return _RibbonQat1;
			}

			set
			{
				_RibbonQat1 = value;
			}
		}

		internal virtual RibbonTab rHome
		{
			get
			{
				return _rHome;
			}

			set
			{
				_rHome = value;
			}
		}

		internal virtual RibbonTopToolBar RibbonTopToolBar1
		{
			get
			{
				return _RibbonTopToolBar1;
			}

			set
			{
				_RibbonTopToolBar1 = value;
			}
		}

		internal virtual RibbonTab rFormat
		{
			get
			{
				return _rFormat;
			}

			set
			{
				_rFormat = value;
			}
		}

		internal virtual RibbonGroup gLocation
		{
			get
			{
				return _gLocation;
			}

			set
			{
				_gLocation = value;
			}
		}

		internal virtual RibbonGroup gDimensions
		{
			get
			{
				return _gDimensions;
			}

			set
			{
				_gDimensions = value;
			}
		}

		internal virtual RibbonGroup gFont
		{
			get
			{
				return _gFont;
			}

			set
			{
				_gFont = value;
			}
		}

		internal virtual RibbonToolBar rtFont
		{
			get
			{
				return _rtFont;
			}

			set
			{
				_rtFont = value;
			}
		}

		internal virtual UIFontControlHost cboRFontName
		{
			get
			{
				return _cboRFontName;
			}

			set
			{
				_cboRFontName = value;
			}
		}

		internal virtual UIComboControlHost cboRFontSize
		{
			get
			{
				return _cboRFontSize;
			}

			set
			{
				_cboRFontSize = value;
			}
		}

		internal virtual RibbonToolBar rtFontStyle
		{
			get
			{
				return _rtFontStyle;
			}

			set
			{
				_rtFontStyle = value;
			}
		}

		internal virtual RibbonToggleButton cmdItalic
		{
			get
			{
				return _cmdItalic;
			}

			set
			{
				_cmdItalic = value;
			}
		}

		internal virtual RibbonToggleButton cmdStrikethrough
		{
			get
			{
				return _cmdStrikethrough;
			}

			set
			{
				_cmdStrikethrough = value;
			}
		}

		internal virtual RibbonTab rStoryboards
		{
			get
			{
				return _rStoryboards;
			}

			set
			{
				_rStoryboards = value;
			}
		}

		internal virtual RibbonGroup gStoryboard
		{
			get
			{
				return _gStoryboard;
			}

			set
			{
				_gStoryboard = value;
			}
		}

		internal virtual RibbonButton cmdTransitionsPlayStop
		{
			get
			{
				return _cmdTransitionsPlayStop;
			}

			set
			{
				_cmdTransitionsPlayStop = value;
			}
		}

		internal virtual RibbonSeparator RibbonSeparatorLang
		{
			get
			{
				return _RibbonSeparatorLang;
			}

			set
			{
				_RibbonSeparatorLang = value;
			}
		}

		internal virtual RibbonMenu mnuLanguage
		{
			get
			{
				return _mnuLanguage;
			}

			set
			{
				_mnuLanguage = value;
			}
		}

		/// <summary>
		/// New, Open, Save, Save As and cmdSavedCast each wire their own Click handler with the
		/// same detach-then-attach setter, so each handler follows the button assigned to its
		/// property.
		/// </summary>
		internal virtual RibbonButton cmdNew
		{
			get
			{
				return _cmdNew;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler clickHandler = new EventHandler(cmdNew_Click);
				RibbonButton ribbonButton = _cmdNew;
				if (ribbonButton is object)
				{
					ribbonButton.Click -= clickHandler;
				}

				_cmdNew = value;
				ribbonButton = _cmdNew;
				if (ribbonButton is object)
				{
					ribbonButton.Click += clickHandler;
				}
			}
		}

		internal virtual RibbonButton cmdOpen
		{
			get
			{
				return _cmdOpen;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler clickHandler = new EventHandler(cmdOpen_Click);
				RibbonButton ribbonButton = _cmdOpen;
				if (ribbonButton is object)
				{
					ribbonButton.Click -= clickHandler;
				}

				_cmdOpen = value;
				ribbonButton = _cmdOpen;
				if (ribbonButton is object)
				{
					ribbonButton.Click += clickHandler;
				}
			}
		}

		internal virtual RibbonButton cmdSave
		{
			get
			{
				return _cmdSave;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler clickHandler = new EventHandler(cmdSave_Click);
				RibbonButton ribbonButton = _cmdSave;
				if (ribbonButton is object)
				{
					ribbonButton.Click -= clickHandler;
				}

				_cmdSave = value;
				ribbonButton = _cmdSave;
				if (ribbonButton is object)
				{
					ribbonButton.Click += clickHandler;
				}
			}
		}

		internal virtual RibbonButton cmdSaveAs
		{
			get
			{
				return _cmdSaveAs;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler clickHandler = new EventHandler(cmdSaveAs_Click);
				RibbonButton ribbonButton = _cmdSaveAs;
				if (ribbonButton is object)
				{
					ribbonButton.Click -= clickHandler;
				}

				_cmdSaveAs = value;
				ribbonButton = _cmdSaveAs;
				if (ribbonButton is object)
				{
					ribbonButton.Click += clickHandler;
				}
			}
		}

		internal virtual RibbonButton cmdSavedCast
		{
			get
			{
				return _cmdSavedCast;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler clickHandler = new EventHandler(cmdSavedCast_Click);
				RibbonButton ribbonButton = _cmdSavedCast;
				if (ribbonButton is object)
				{
					ribbonButton.Click -= clickHandler;
				}

				_cmdSavedCast = value;
				ribbonButton = _cmdSavedCast;
				if (ribbonButton is object)
				{
					ribbonButton.Click += clickHandler;
				}
			}
		}

		internal virtual RibbonGroup gRadius
		{
			get
			{
				return _gRadius;
			}

			set
			{
				_gRadius = value;
			}
		}

		internal virtual RibbonGroup gText
		{
			get
			{
				return _gText;
			}

			set
			{
				_gText = value;
			}
		}

		internal virtual RibbonToolBar tblTextHAlign
		{
			get
			{
				return _tblTextHAlign;
			}

			set
			{
				_tblTextHAlign = value;
			}
		}

		internal virtual RibbonToggleButton cmdTextLeft
		{
			get
			{
				return _cmdTextLeft;
			}

			set
			{
				_cmdTextLeft = value;
			}
		}

		internal virtual RibbonToggleButton cmdTextCenter
		{
			get
			{
				return _cmdTextCenter;
			}

			set
			{
				_cmdTextCenter = value;
			}
		}

		internal virtual RibbonToggleButton cmdTextRight
		{
			get
			{
				return _cmdTextRight;
			}

			set
			{
				_cmdTextRight = value;
			}
		}

		internal virtual RibbonToggleButton cmdTextJustify
		{
			get
			{
				return _cmdTextJustify;
			}

			set
			{
				_cmdTextJustify = value;
			}
		}

		internal virtual RibbonToggleButton cmdUnderline
		{
			get
			{
				return _cmdUnderline;
			}

			set
			{
				_cmdUnderline = value;
			}
		}

		internal virtual RibbonToolBar tblTextValign
		{
			get
			{
				return _tblTextValign;
			}

			set
			{
				_tblTextValign = value;
			}
		}

		internal virtual RibbonToggleButton cmdTextVAlignTop
		{
			get
			{
				return _cmdTextVAlignTop;
			}

			set
			{
				_cmdTextVAlignTop = value;
			}
		}

		internal virtual RibbonToggleButton cmdTextVAlignMiddle
		{
			get
			{
				return _cmdTextVAlignMiddle;
			}

			set
			{
				_cmdTextVAlignMiddle = value;
			}
		}

		internal virtual RibbonToggleButton cmdTextVAlignBottom
		{
			get
			{
				return _cmdTextVAlignBottom;
			}

			set
			{
				_cmdTextVAlignBottom = value;
			}
		}

		internal virtual RibbonGroup gTransitions
		{
			get
			{
				return _gTransitions;
			}

			set
			{
				_gTransitions = value;
			}
		}

		internal virtual RibbonGallery glTransitions
		{
			get
			{
				return _glTransitions;
			}

			set
			{
				_glTransitions = value;
			}
		}

		/// <summary>
		/// Stored without any handler; nothing here reacts to status bar events.
		/// </summary>
		internal virtual C1StatusBar cStatusBar
		{
			get
			{
				return _cStatusBar;
			}

			set
			{
				_cStatusBar = value;
			}
		}

		/// <summary>
		/// ValueChanged is wired to tbZoom_ValueChanged here. This is how FitToWindow and the
		/// Ctrl+wheel path, which both assign tbZoom.Value, reach the zoom handler.
		/// </summary>
		internal virtual RibbonTrackBar tbZoom
		{
			get
			{
				return _tbZoom;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler valueChangedHandler = new EventHandler(tbZoom_ValueChanged);
				RibbonTrackBar ribbonTrackBar = _tbZoom;
				if (ribbonTrackBar is object)
				{
					ribbonTrackBar.ValueChanged -= valueChangedHandler;
				}

				_tbZoom = value;
				ribbonTrackBar = _tbZoom;
				if (ribbonTrackBar is object)
				{
					ribbonTrackBar.ValueChanged += valueChangedHandler;
				}
			}
		}

		internal virtual RibbonGroup gFillBrush
		{
			get
			{
				return _gFillBrush;
			}

			set
			{
				_gFillBrush = value;
			}
		}

		internal virtual RibbonMenu mnuFillBrush
		{
			get
			{
				return _mnuFillBrush;
			}

			set
			{
				_mnuFillBrush = value;
			}
		}

		internal virtual RibbonColorPickerItem RibbonColorPickerItem1
		{
			get
			{
				return _RibbonColorPickerItem1;
			}

			set
			{
				_RibbonColorPickerItem1 = value;
			}
		}

		internal virtual RibbonMenu RibbonMenu2
		{
			get
			{
				return _RibbonMenu2;
			}

			set
			{
				_RibbonMenu2 = value;
			}
		}

		internal virtual RibbonButton RibbonButton1
		{
			get
			{
				return _RibbonButton1;
			}

			set
			{
				_RibbonButton1 = value;
			}
		}

		internal virtual RibbonGallery RibbonGallery1
		{
			get
			{
				return _RibbonGallery1;
			}

			set
			{
				_RibbonGallery1 = value;
			}
		}

		internal virtual RibbonGalleryItem RibbonGalleryItem1
		{
			get
			{
				return _RibbonGalleryItem1;
			}

			set
			{
				_RibbonGalleryItem1 = value;
			}
		}

		internal virtual RibbonGroup gStrokeBrush
		{
			get
			{
				return _gStrokeBrush;
			}

			set
			{
				_gStrokeBrush = value;
			}
		}

		internal virtual RibbonMenu mnuStrokeBrush
		{
			get
			{
				return _mnuStrokeBrush;
			}

			set
			{
				_mnuStrokeBrush = value;
			}
		}

		internal virtual RibbonColorPickerItem RibbonColorPickerItem11
		{
			get
			{
				return _RibbonColorPickerItem11;
			}

			set
			{
				_RibbonColorPickerItem11 = value;
			}
		}

		internal virtual RibbonMenu RibbonMenu21
		{
			get
			{
				return _RibbonMenu21;
			}

			set
			{
				_RibbonMenu21 = value;
			}
		}

		internal virtual RibbonButton RibbonButton11
		{
			get
			{
				return _RibbonButton11;
			}

			set
			{
				_RibbonButton11 = value;
			}
		}

		internal virtual RibbonGallery RibbonGallery11
		{
			get
			{
				return _RibbonGallery11;
			}

			set
			{
				_RibbonGallery11 = value;
			}
		}

		internal virtual RibbonGalleryItem RibbonGalleryItem11
		{
			get
			{
				return _RibbonGalleryItem11;
			}

			set
			{
				_RibbonGalleryItem11 = value;
			}
		}

		/// <summary>
		/// The stroke thickness and style combos are stored without handlers, so none of their
		/// selection changes are observed by a setter here.
		/// </summary>
		internal virtual RibbonComboBox cboStrokeThickness
		{
			get
			{
				return _cboStrokeThickness;
			}

			set
			{
				_cboStrokeThickness = value;
			}
		}

		internal virtual RibbonComboBox cboStrokeStyle
		{
			get
			{
				return _cboStrokeStyle;
			}

			set
			{
				_cboStrokeStyle = value;
			}
		}

		internal virtual RibbonGroup gArrange
		{
			get
			{
				return _gArrange;
			}

			set
			{
				_gArrange = value;
			}
		}

		internal virtual RibbonToolBar RibbonToolBar1
		{
			get
			{
				return _RibbonToolBar1;
			}

			set
			{
				_RibbonToolBar1 = value;
			}
		}

		internal virtual RibbonMenu mnuAlign
		{
			get
			{
				return _mnuAlign;
			}

			set
			{
				_mnuAlign = value;
			}
		}

		internal virtual RibbonSplitButton cmdBringForward
		{
			get
			{
				return _cmdBringForward;
			}

			set
			{
				_cmdBringForward = value;
			}
		}

		internal virtual RibbonSplitButton cmdSendBackward
		{
			get
			{
				return _cmdSendBackward;
			}

			set
			{
				_cmdSendBackward = value;
			}
		}

		internal virtual RibbonButton cmdAlignLeft
		{
			get
			{
				return _cmdAlignLeft;
			}

			set
			{
				_cmdAlignLeft = value;
			}
		}

		internal virtual RibbonButton cmdAlignCenter
		{
			get
			{
				return _cmdAlignCenter;
			}

			set
			{
				_cmdAlignCenter = value;
			}
		}

		internal virtual RibbonButton cmdAlignRight
		{
			get
			{
				return _cmdAlignRight;
			}

			set
			{
				_cmdAlignRight = value;
			}
		}

		internal virtual RibbonSeparator sepAlign
		{
			get
			{
				return _sepAlign;
			}

			set
			{
				_sepAlign = value;
			}
		}

		internal virtual RibbonButton cmdAlignTop
		{
			get
			{
				return _cmdAlignTop;
			}

			set
			{
				_cmdAlignTop = value;
			}
		}

		internal virtual RibbonButton cmdAlignMiddle
		{
			get
			{
				return _cmdAlignMiddle;
			}

			set
			{
				_cmdAlignMiddle = value;
			}
		}

		internal virtual RibbonButton cmdAlignBottom
		{
			get
			{
				return _cmdAlignBottom;
			}

			set
			{
				_cmdAlignBottom = value;
			}
		}

		internal virtual RibbonTab rEffects
		{
			get
			{
				return _rEffects;
			}

			set
			{
				_rEffects = value;
			}
		}

		internal virtual RibbonGroup gShadow
		{
			get
			{
				return _gShadow;
			}

			set
			{
				_gShadow = value;
			}
		}

		internal virtual RibbonGroup gSkew
		{
			get
			{
				return _gSkew;
			}

			set
			{
				_gSkew = value;
			}
		}

		/// <summary>
		/// skewX and skewY are stored without handlers; no setter here subscribes to their value
		/// changes.
		/// </summary>
		internal virtual UITrackBarControlHost skewX
{
			get
{
				return _skewX;
			}

			set
{
				_skewX = value;
			}
		}

		internal virtual UITrackBarControlHost skewY
		{
			get
			{
				return _skewY;
			}

			set
			{
				_skewY = value;
			}
		}

		internal virtual RibbonGroup gReflections
		{
			get
			{
				return _gReflections;
			}

			set
			{
				_gReflections = value;
			}
		}

		internal virtual RibbonGallery galReflection
		{
			get
			{
				return _galReflection;
			}

			set
			{
				_galReflection = value;
			}
		}

		internal virtual RibbonGallery galShadow
		{
			get
			{
				return _galShadow;
			}

			set
			{
				_galShadow = value;
			}
		}

		/// <summary>
		/// The last plain ribbon reference; like the other groups, galleries and menus, it only
		/// stores the control and attaches nothing.
		/// </summary>
		internal virtual RibbonGroup gFlipEffect
		{
			get
			{
				return _gFlipEffect;
			}

			set
			{
				_gFlipEffect = value;
			}
		}
	}
}
