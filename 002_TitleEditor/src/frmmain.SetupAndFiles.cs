/*
 * Runs the main editor window's document life cycle: creating, opening, importing, saving and
 * exporting title documents, plus the preview that shows the current one. Each new or loaded
 * document reaches the screen through UpdateInstance, which binds the graphics instance to the
 * preview window and to the object, transition and other ribbon managers, then disposes the
 * instance it replaces. The tab managers are built first and get their selection from m_Objects'
 * change event. PromptSave guards every path that would drop unsaved edits, and ResizePreview fits
 * the preview to its panel while keeping the document's aspect ratio.
 */
using System;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using C1.Win.C1Ribbon;
using D2DEngine;
using GraphicsEngine;
using GraphicsUI;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace TitleEditor
{
    public partial class frmmain : System.Windows.Forms.Form
    {

        /// <summary>
        /// Attaches the form's handlers to the manager's selection-changed, selection-edited and
        /// function-key events. Assigning a new manager first detaches them from the old one, so a
        /// replaced manager no longer calls into the form. The setter is synchronized so two
        /// threads cannot swap the handlers at the same time.
        /// </summary>
        public virtual UIObjectsManager m_Objects
        {
            get
            {
                return _m_Objects;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                UIObjectsManager.SelectedObjectsChangedEventHandler v = m_Objects_SelectedObjectsChanged;
                if (_m_Objects != null)
                {
                    _m_Objects.SelectedObjectsChanged -= v;
                    _m_Objects.SelectedObjectsEdited -= m_Objects_SelectedObjectsEdited;
                    _m_Objects.FunctionKeyPress -= m_Objects_FunctionKeyPress;
                }

                _m_Objects = value;
                if (_m_Objects != null)
                {
                    _m_Objects.SelectedObjectsChanged += v;
                    _m_Objects.SelectedObjectsEdited += m_Objects_SelectedObjectsEdited;
                    _m_Objects.FunctionKeyPress += m_Objects_FunctionKeyPress;
                }
            }
        }

        /// <summary>
        /// Another process can send a file path with WM_COPYDATA. The path is read as UTF-16, so
        /// cbData, a byte count, is halved to get characters: 40 bytes give 20 characters. The file
        /// opens only if PromptSave lets the current document go. All other messages go to the
        /// default handling.
        /// </summary>
        protected override void DefWndProc(ref System.Windows.Forms.Message m)
        {
            if (m.Msg == WM_COPYDATA)
            {
                COPYDATASTRUCT data;
                System.Type t;
                string szText;
                data = new COPYDATASTRUCT();
                t = data.GetType();
                data = (COPYDATASTRUCT)m.GetLParam(t);
                szText = System.Runtime.InteropServices.Marshal.PtrToStringUni(data.lpData, data.cbData / 2);
                if (PromptSave() == true)
                    OpenDocument(szText);
            }
            else
            {
                base.DefWndProc(ref m);
            }
        }

        /// <summary>
        /// Keys are matched by exact equality, so Ctrl+O, Ctrl+S and Ctrl+N match but Ctrl+Shift+S
        /// does not and falls through to the base class. Returning true marks the key as handled.
        /// </summary>
        protected override bool ProcessDialogKey(System.Windows.Forms.Keys keyData)
        {
            Keys key_combo_open;
            Keys key_combo_save;
            Keys key_combo_new;
            key_combo_open = Keys.O | Keys.Control;
            key_combo_save = Keys.S | Keys.Control;
            key_combo_new = Keys.N | Keys.Control;
            if (keyData == key_combo_open)
            {
                 cmdOpen_Click(null, null);
                return true;
            }
            else if (keyData == key_combo_save)
            {
                 cmdSave_Click(null, null);
                return true;
            }
            else if (keyData == key_combo_new)
            {
                 cmdNew_Click(null, null);
                return true;
            }

            return base.ProcessDialogKey(keyData);
        }

        /// <summary>
        /// A nesting counter rather than a flag: each BeginUpdate must be paired with one
        /// EndUpdate, and IsUpdating stays true until every nested call has ended.
        /// </summary>
        public void BeginUpdate()
        {
            m_Updating += 1;
        }

        public void EndUpdate()
        {
            m_Updating -= 1;
        }

        public bool IsUpdating()
        {
            return m_Updating > 0;
        }

        /// <summary>
        /// All the transition ribbon controls are given to one UIAnimationsManager. UpdateInstance
        /// and the timer use this manager later, so it must exist before the first document loads.
        /// </summary>
        private void SetupTransitionsTab()
        {
            m_Transitions = new UIAnimationsManager(true, rStoryboards, gTransitions, glTransitions, cmdTransitionsPlayStop, cmdPlayInOut, cboTransition, cboTransitionDelay, cboTransitionDuration, chkReverse, cboAnimationStyle, cmdClockPlay, cmdClockPause, gDirection, cboTransitionSpeed, gTransitionOptions, gTransitionOptionsContinuous, new C1.Win.C1Ribbon.RibbonToggleButton[] { tbTransition1, tbTransition2, tbTransition3 }, cmdPrevEvent, cmdNextEvent, mnuStoryboardCopyTo, cmdPlayTransitions, cmdPlayInOutTransitions, gTransitionExtra, cboAxis);
        }

        /// <summary>
        /// The preview is re-fitted each time the window is activated.
        /// </summary>
        private void frmmain_Activated(object sender, System.EventArgs e)
        {
            ResizePreview();
        }

        /// <summary>
        /// Releases the document instance, the managers that hold native resources and the preview
        /// window, then shuts down the graphics engine. Each is null-checked because a failed load
        /// can leave some of them unset.
        /// </summary>
        private void frmmain_FormClosed(object sender, System.Windows.Forms.FormClosedEventArgs e)
        {
            if (m_Instance != null)
                m_Instance.Dispose();
            if (m_Objects != null)
                m_Objects.Dispose();
            if (m_Text != null)
                m_Text.Dispose();
            if (m_Window != null)
                m_Window.Dispose();
            GTMain.Shutdown();
            // My.Settings are saved on exit, keeping the colours picked straight from a palette.
            My.MySettingsProperty.Settings.Save();
        }

        /// <summary>
        /// Clearing m_Filename makes the next Save show a dialog instead of overwriting a file. The
        /// canvas size comes from the chosen format, and the blank document is shown through
        /// UpdateInstance.
        /// </summary>
        private void CreateNew(GraphicsFormat fmt)
        {
            GraphicsDocument document;
            GraphicsSize size;
            m_Filename = null;
            size = GraphicsHelper.GetSizeFromFormat(fmt);
            document = new GraphicsDocument(size.Width, size.Height);
            UpdateInstance(GTMain.Factory.CreateInstance(document));
        }

        /// <summary>
        /// The new instance is stored and fully wired before the old one is disposed, so the
        /// managers never point at a disposed instance. The reference check stops a re-passed
        /// instance from being disposed while it is in use. This method uses m_Window, m_Objects
        /// and m_Transitions, so all three must already exist.
        /// </summary>
        private void UpdateInstance(GraphicsInstance i)
        {
            GraphicsInstance oldInstance = m_Instance;
            m_Instance = i;
            m_Instance.SetWindowDestination(m_Window);
            m_Instance.GridVisible = true;
            m_Instance.SafeAreasVisible = cmdSafeAreas.Pressed;
            // Managers are given the new instance and composition before the first Invalidate, so
            // the first redraw reflects the loaded document.
            m_Objects.SetInstance(m_Instance);
            m_Transitions.SetComposition(m_Instance.Composition);
            m_Transitions.UpdateAnimations();
            m_Instance.Invalidate();
            if (oldInstance != null & !ReferenceEquals(m_Instance, oldInstance))
            {
                oldInstance.Dispose();
            }

            FitToWindow();
        }

        /// <summary>
        /// SetupTabs must run first: the styles, arrange, fill, stroke and format managers it
        /// creates are wired here to the new object manager and to the shared right-click menu.
        /// </summary>
        public void Startup()
        {
            SetupTabs();
            m_Objects = new UIObjectsManager(GTMain.Factory, pctPreview, oObjects, cmdAddObject, cmdDeleteObject, rMenu, lblPosition, cmdUndoSmall, cmdRedoSmall, cmdCutSmall, cmdCopySmall, cmdPasteSmall, cmdUndoBig, cmdRedoBig, cmdCut, cmdCopy, cmdPaste);
            m_Styles.SetObjectManager(m_Objects);
            m_Arrange.SetObjectManager(m_Objects);
            m_Objects.SetupContextMenu(ctxRightClick);
            m_FillBrush.SetupContextMenu(ctxRightClick);
            m_StrokeBrush.SetupContextMenu(ctxRightClick);
            m_Arrange.SetupContextMenu(ctxRightClick);
            m_Format.SetupContextMenu(ctxRightClick);
        }

        /// <summary>
        /// Setup order matters: reading pctPreview.Handle gives a native window for HwndWindow, and
        /// m_Window must exist before CreateNew calls UpdateInstance. Any failure shows an error
        /// and ends the application.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
        private void frmmain_Load(object sender, System.EventArgs e)
        {
            System.IntPtr ptr;
            try
            {
                ThemeManager.SetupForm(this);
                UIHelper.Title = "Title Editor";
                cmdImportPSD.Enabled = true;
                ptr = pctPreview.Handle;
                m_Window = new HwndWindow(ptr);
                CreateNew(GraphicsFormat.LANDSCAPE_HD1080);
                UpdateTitle();
                timTick.Enabled = true;
                RefreshRecent();
                // Element 0 is the program path, so a length of 2 means exactly one argument,
                // which is treated as a file to open. Any other count starts with the blank 1080
                // document.
                string[] commandLineArgs = Environment.GetCommandLineArgs();
                if (commandLineArgs.Length == 2)
                {
                    string szCmdLineArgs = commandLineArgs[1];
                    OpenDocument(szCmdLineArgs);
                }
            }
            catch (System.Exception ex)
            {
                UIHelper.ShowError(ex, "Load");
                Microsoft.VisualBasic.CompilerServices.ProjectData.EndApp();
            }
        }

        /// <summary>
        /// When the selection array is empty but there is a first selected object, that object
        /// stands in as a one-item selection. Every tab manager then gets the same array, so all
        /// tabs show the same objects.
        /// </summary>
        private void m_Objects_SelectedObjectsChanged(object sender, System.EventArgs e)
        {
            GraphicsObject[] selected;
            GraphicsObject first;
            selected = m_Objects.GetSelectedObjects();
            first = m_Objects.GetFirstSelectedObject();
            if (selected.Length == 0 & first != null)
            {
                selected = new GraphicsObject[] { first };
            }

            m_Transitions.SetObjects(selected);
            m_Effects.SetObjects(selected);
            m_Format.SetObjects(selected);
            m_Arrange.SetObjects(selected);
            m_FillBrush.SetObjects(selected);
            m_StrokeBrush.SetObjects(selected);
            m_Text.SetObjects(selected);
            m_Styles.SetObjects(selected);
            m_Data.SetObjects(selected);
        }

        private void pContent_ClientSizeChanged(object sender, System.EventArgs e)
        {
            ResizePreview();
        }

        /// <summary>
        /// Letterboxes the preview inside pContent. It takes the document's aspect ratio and places
        /// pctPreview at the largest centered size that fits. The scroll bars are shown only when
        /// zoomed in. Errors are logged, not shown to the user.
        /// </summary>
        private void ResizePreview()
        {
            try
            {
                GraphicsSize fmtSize = default(GraphicsSize);
                if (m_Instance != null)
                    fmtSize = m_Instance.Size;
                // A missing instance or a degenerate document size shrinks the preview to 1x1
                // instead of dividing by zero below.
                if (fmtSize.Width <= 0 | fmtSize.Height <= 0)
                {
                    pctPreview.SetBounds(0, 0, 1, 1);
                    return;
                }

                var size = pContent.Size;
                if (size.Width <= 0 | size.Height <= 0)
                    return;
                // At zoom 1 or less the whole document fits, so any pan left from an earlier zoom
                // is reset to keep the view centered.
                if (m_PanZoom.Z <= 1f)
                {
                    m_PanZoom.X = 0f;
                    m_PanZoom.Y = 0f;
                }

                // Scroll bar positions and values are set between BeginUpdate and EndUpdate, so
                // IsUpdating reports true while they change.
                BeginUpdate();
                ContentVScroll.Left = size.Width - ContentVScroll.Width;
                ContentVScroll.Top = 0;
                ContentVScroll.Height = size.Height - ContentHScroll.Height;
                ContentVScroll.Value = ScrollFromPan(m_PanZoom.Y, true);
                ContentHScroll.Left = 0;
                ContentHScroll.Top = size.Height - ContentHScroll.Height;
                ContentHScroll.Width = size.Width - ContentVScroll.Width;
                ContentHScroll.Value = ScrollFromPan(m_PanZoom.X, false);
                // When zoomed in, the fit area shrinks to the region left free by the scroll bars,
                // so the preview does not sit under them.
                if (m_PanZoom.Z > 1f)
                {
                    ContentVScroll.Visible = true;
                    ContentHScroll.Visible = true;
                    size.Width = ContentHScroll.Width;
                    size.Height = ContentVScroll.Height;
                }
                else
                {
                    ContentVScroll.Visible = false;
                    ContentHScroll.Visible = false;
                }

                EndUpdate();
                float x = 0f, y = 0f;
                float width = size.Width, height = size.Height;
                float fr = (float)fmtSize.Width / (float)fmtSize.Height;
                float cr = width / (float)height;
                // Example: a 1920x1080 document (fr 1.78) in a 1000x800 panel (cr 1.25) takes the
                // else branch. Height becomes 1000/1.78 = 562.5 and y = (800-562.5)/2 = 118.75, so
                // the bounds are (0, 118, 1000, 562). A narrower document fits the height instead
                // and centers on x.
                if (fr < cr)
                {
                    width = height * fmtSize.Width / fmtSize.Height;
                    x = (size.Width - width) / 2f;
                }
                else
                {
                    height = width / fr;
                    y = (size.Height - height) / 2f;
                }

                // The checked casts throw on overflow. The catch below then logs the error and
                // leaves the preview bounds unchanged.
                checked { pctPreview.SetBounds((int)x, (int)y, (int)width, (int)height); }
                var wnd = (HwndWindow)m_Window;
                if (wnd != null)
                    wnd.UpdateClientSize();
                if (m_Instance != null)
                {
                    m_Instance.SetPanZoom(m_PanZoom);
                }
            }
            catch (System.Exception ex)
            {
                GraphicsLogging.WriteError(ex, "ResizePreview");
            }
        }

        /// <summary>
        /// Converts a pan offset to a scroll value by dividing by half the document's width or
        /// height, scaling by 1000 and clamping to -1000..1000. Example: pan X 480 on a 1920-wide
        /// document gives 480/960 = 0.5, so 500. Without an instance the result is 0.
        /// </summary>
        public int ScrollFromPan(float z, bool y)
        {
            if (m_Instance == null)
            {
                return 0;
            }

            if (y)
            {
                z = (float)(z / (m_Instance.Size.Height / 2d));
            }
            else
            {
                z = (float)(z / (m_Instance.Size.Width / 2d));
            }

            z *= 1000f;
            if (z > 1000f)
            {
                return 1000;
            }
            else if (z < -1000f)
            {
                return -1000;
            }
            else
            {
                return checked((int)Math.Round(z));
            }
        }

        /// <summary>
        /// Inverse of ScrollFromPan: scroll 500 on a 1920-wide document gives 0.5 * 960 = 480. The
        /// y flag selects height instead of width.
        /// </summary>
        public float PanFromScroll(int i, bool y)
        {
            if (m_Instance == null)
            {
                return 0f;
            }

            float e = i;
            e /= 1000f;
            if (y)
            {
                return (float)(e * (m_Instance.Size.Height / 2d));
            }
            else
            {
                return (float)(e * (m_Instance.Size.Width / 2d));
            }
        }

        /// <summary>
        /// Starts the shared stopwatch on the first call only. Later calls leave it running.
        /// </summary>
        private void Benchmark(string d)
        {

            if (m_StopWatch == null)
            {
                m_StopWatch = Stopwatch.StartNew();
            }
        }

        /// <summary>
        /// The tab managers are built here. Startup wires several of them to the object manager
        /// right after this returns.
        /// </summary>
        private void SetupTabs()
        {
            SetupHomeTab();
            SetupFormatTab();
            SetupTransitionsTab();
            SetupEffectsTab();
            SetupStylesTab();
            SetupDataTab();
        }

        private void SetupDataTab()
        {
            m_Data = new UIDataManager(tData, chkDataHidden, chkDataNoEvents, chkDataVisible);
        }

        private void SetupFormatTab()
        {
            // The ribbon hosts the number boxes, so each control is cast to UIDragNumberBox. A
            // host holding another control type makes the cast throw.
            m_Format = new UIFormatManager(rFormat, (UIDragNumberBox)txtLocationX.Control, (UIDragNumberBox)txtLocationY.Control, (UIDragNumberBox)txtLocationZ.Control, (UIDragNumberBox)txtDimensionsWidth.Control, (UIDragNumberBox)txtDimensionsHeight.Control, (UIDragNumberBox)txtDimensionsDepth.Control, galGeometry, gRadius, (UIDragNumberBox)txtRadiusX.Control, (UIDragNumberBox)txtRadiusY.Control, cmdRadiusReset, gRotate, (UIDragNumberBox)txtRotateX.Control, (UIDragNumberBox)txtRotateY.Control, (UIDragNumberBox)txtRotateZ.Control, gTicker, cboTickerType, cboTickerSpeed, cboTickerDirection, gImage, cmdImageBrowse, cboImageSize, cboCompositingMode, gGeometry, gAdvanced, gBounding, mnuBoundingSource, (UIDragNumberBox)txtBoundingX0.Control, (UIDragNumberBox)txtBoundingX1.Control, (UIDragNumberBox)txtBoundingY0.Control, (UIDragNumberBox)txtBoundingY1.Control);
        }

        private void SetupHomeTab()
        {
            // Creates the text, arrange and two brush managers. The fill brush gets null for the
            // style, thickness and corner combos, which only the stroke brush has.
            m_Text = new UITextManager(GTMain.UIDevice, (UIFontComboBox)cboRFontName.Control, (System.Windows.Forms.ComboBox)cboRFontSize.Control, cmdItalic, cmdUnderline, cmdStrikethrough, cmdTextLeft, cmdTextCenter, cmdTextRight, cmdTextJustify, cmdTextVAlignTop, cmdTextVAlignMiddle, cmdTextVAlignBottom, cmdWordWrapping, cmdUppercase, new C1.Win.C1Ribbon.RibbonGroup[] { gFont, gText }, mnuTextAutoSize, cmdRTL, cboFontWeight, mnuTextLineHeight);
            m_Arrange = new UIArrangeManager(pctPreview, cmdBringForward, cmdSendBackward, cmdAlignLeft, cmdAlignCenter, cmdAlignRight, cmdAlignTop, cmdAlignMiddle, cmdAlignBottom, cmdDockTop, cmdDockFill, cmdDockLeft, cmdDockRight, cmdDockBottom, new C1.Win.C1Ribbon.RibbonGroup[] { gArrange }, cmdGroup, mnuAlign, mnuDock);
            m_FillBrush = new UIBrushManager(mnuFillBrush, null, null, new C1.Win.C1Ribbon.RibbonGroup[] { gFillBrush }, null);
            m_StrokeBrush = new UIBrushManager(mnuStrokeBrush, cboStrokeStyle, cboStrokeThickness, new C1.Win.C1Ribbon.RibbonGroup[] { gStrokeBrush }, cboStrokeCorners);
        }

        private void SetupEffectsTab()
        {
            m_Effects = new UIEffectsManager(GTMain.Preview, rEffects, skewX, skewY, galReflection, galShadow, chkVertical, chkHorizontal, mnuMask, tbTransparencyHost, new UITrackTextBar[] { (UITrackTextBar)tbCropX0.Control, (UITrackTextBar)tbCropX1.Control, (UITrackTextBar)tbCropY0.Control, (UITrackTextBar)tbCropY1.Control }, (UITrackTextBar)tbCropFeather.Control, cmdCropReset, cmdSkewReset);
        }

        private void SetupStylesTab()
        {
            m_Styles = new UIStylesManager(GTMain.Factory, tStyles, mnuStyleSets, galStyles);
        }

        /// <summary>
        /// One handler serves the toolbar's shape buttons, and the Image button has its own branch.
        /// Image browses for a bitmap at once. Every other button arms its creation mode by its
        /// button text, and the object is created later by the editor. Without a selected layer
        /// nothing happens.
        /// </summary>
        private void toolRectangle_Click(object sender, EventArgs e)
        {
            ToolStripButton btn;
            GraphicsCompositionLayer composition;
            LayerObject layer;
            try
            {
                layer = oObjects.GetFirstSelectedLayer();
                if (layer != null)
                {
                    if (ReferenceEquals(sender, toolImage))
                    {
                        var img = new ImageObject(layer.Composition);
                        composition = layer.Composition;
                        GraphicsBitmap rBitmap = img.Bitmap;
                        // BrowseBitmap may replace the bitmap through the ref argument, so it is
                        // written back to the image whatever the result. A cancelled browse
                        // disposes the unused image. The pending object is cleared in both cases.
                        bool ok = UIGraphicsHelper.BrowseBitmap(composition, ref rBitmap);
                        img.Bitmap = rBitmap;
                        if (ok)
                        {
                            layer.Composition.Editor.AddImageObject(img);
                            m_Objects.UpdateSelectedObjects();
                        }
                        else
                            img.Dispose();
                        layer.Composition.Editor.ClearPendingObject();
                    }
                    else
                    {
                        // Only the clicked button stays checked, so just one creation tool is
                        // armed at a time.
                        btn = (ToolStripButton)sender;
                        UncheckAllTools();
                        layer = oObjects.GetFirstSelectedLayer();
                        layer.Composition.Editor.CreateObject = btn.Text;
                        btn.Checked = true;
                    }
                }
            }
            catch (System.Exception ex)
            {
                UIHelper.ShowError(ex, "NewObject");
            }
        }

        private void UncheckAllTools()
        {
            foreach (ToolStripButton c in tControls.Items)
                c.Checked = false;
        }

        /// <summary>
        /// m_Title keeps the short name that PromptSave shows in its question. This method reads
        /// m_Instance.Document, so a document must already be loaded.
        /// </summary>
        private void UpdateTitle()
        {
            string szFilename = Lang.GetText("Untitled");
            if (!string.IsNullOrEmpty(m_Filename))
            {
                szFilename = System.IO.Path.GetFileName(m_Filename);
            }

            Text = UIHelper.Title + " - " + szFilename;
            lblFormat.Text = Lang.GetText(m_Instance.Document.Format.ToString());
            m_Title = szFilename;
        }

        /// <summary>
        /// A cancelled dialog saves nothing. An accepted one saves under the chosen name and makes
        /// it the current file.
        /// </summary>
        private void SaveDocument()
        {
            using (var dlg = new System.Windows.Forms.SaveFileDialog())
            {
                dlg.DefaultExt = ".gtzip";
                dlg.Filter = GT_FILTER;
                if (dlg.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                {
                    SaveDocument(dlg.FileName, true);
                }
            }
        }

        /// <summary>
        /// The extension test ignores case. A .gtzip file is saved as a zip with a 640x360
        /// thumbnail, and any other extension as a plain document. With bAddRecent false, the
        /// current file name, title and recent list stay as they were.
        /// </summary>
        private void SaveDocument(string szFilename, bool bAddRecent)
        {
            GraphicsDocumentXML doc;
            if ((System.IO.Path.GetExtension(szFilename).ToLower() ?? "") == ".gtzip" == true)
            {
                doc = m_Instance.Composition.ToZip(true);
                ((GraphicsDocumentZip)doc).Thumbnail = m_Instance.CreateThumbnail(new GraphicsSize(640, 360), true);
            }
            else
            {
                doc = m_Instance.Composition.ToDocument();
            }

            doc.Save(szFilename);
            // The saved document is handed back to the instance after saving.
            m_Instance.UpdateDocument((GraphicsDocument)doc);
            if (bAddRecent)
            {
                m_Filename = szFilename;
                UpdateTitle();
                AddRecent(szFilename);
            }
        }

        /// <summary>
        /// Saves a copy into a "My" folder inside each fixed subfolder of the common
        /// application-data area whose Titles directory already exists. The current file name is
        /// left as it is. With no current file the user is asked for a name, and an empty or
        /// cancelled answer saves nothing.
        /// </summary>
        private void SaveAlriLor()
        {
            string szFilePath, szName;
            string[] arCast; string szCast;
            if (string.IsNullOrEmpty(m_Filename))
            {
                szName = Interaction.InputBox(Lang.GetText("InputFilename"));
            }
            else
            {
                szName = System.IO.Path.GetFileNameWithoutExtension(m_Filename);
            }

            if (!string.IsNullOrEmpty(szName))
            {
                szCast = ".gtzip";
                arCast = new[] { "dCast", "xMix" };
                foreach (string szDir in arCast)
                {
                    szFilePath = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), @"EvlaRo\" + szDir + @"\Titles");
                    if (System.IO.Directory.Exists(szFilePath))
                    {
                        szFilePath += @"\My\";
                        if (!System.IO.Directory.Exists(szFilePath))
                        {
                            System.IO.Directory.CreateDirectory(szFilePath);
                        }

                        szFilePath += szName + szCast;
                        // An existing file is overwritten only after the user answers Yes. A No
                        // skips that folder and moves on to the next.
                        if (!System.IO.File.Exists(szFilePath) || UIHelper.MessageBox(Lang.GetText("Overwrite") + "\r\n\r\n" + szFilePath, MsgBoxStyle.YesNo | MsgBoxStyle.Question) == MsgBoxResult.Yes)
                        {
                            SaveDocument(szFilePath, false);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Each timer tick drives transition playback and refreshes the frame-rate label, which is
        /// skipped while there is no factory.
        /// </summary>
        private void timTick_Tick(object sender, System.EventArgs e)
        {
            var factory = GTMain.Factory;
            m_Transitions.Tick();
            if (factory != null)
                lblFPS.Text = Conversions.ToString(factory.Renderer.FPS) + " FPS";
        }

        /// <summary>
        /// After PromptSave allows it, builds a blank document in the chosen format, with Screen
        /// passed as the default. The object list is cleared so it does not show the old document's
        /// objects.
        /// </summary>
        private void cmdNew_Click(object sender, System.EventArgs e)
        {

            try
            {
                if (PromptSave() == false)
                    return;
                using (var frm = new frmNewDocument())
                {
                    if (frm.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                    {
                        var fmt = GraphicsFormat.Screen;
                        fmt = (GraphicsFormat)UIHelper.GetEnumFromCombo2(frm.cboFormat, fmt);
                        CreateNew(fmt);
                        oObjects.Clear();
                        UpdateTitle();
                    }
                }
            }
            catch (System.Exception ex)
            {
                UIHelper.ShowError(ex, "New");
            }
        }

        private void cmdOpen_Click(object sender, System.EventArgs e)
        {
            try
            {
                if (PromptSave() == false)
                    return;
                using (var dlg = new System.Windows.Forms.OpenFileDialog())
                {
                    dlg.CheckFileExists = true;
                    dlg.DefaultExt = ".gtzip";
                    dlg.Filter = GT_FILTER;
                    if (dlg.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                    {
                        OpenDocument(dlg.FileName);
                    }
                }
            }
            catch (System.Exception ex)
            {
                UIHelper.ShowError(ex, "Open");
            }
        }

        /// <summary>
        /// UpdateInstance runs first, so if the file cannot be opened the exception leaves the
        /// previous file name, title and recent list unchanged. Callers catch it, except
        /// DefWndProc.
        /// </summary>
        private void OpenDocument(string szFilename)
        {
            UpdateInstance(GTMain.Factory.OpenInstance(szFilename));
            m_Filename = szFilename;
            oObjects.Clear();
            UpdateTitle();
            AddRecent(szFilename);
        }

        /// <summary>
        /// Each call makes a new Settings, saves the new entry and rebuilds the ribbon's recent
        /// list from storage.
        /// </summary>
        private void AddRecent(string szFilename)
        {
            var s = new Settings();
            s.AddRecent(szFilename);
            s.Save();
            RefreshRecent();
        }

        /// <summary>
        /// The right-pane items are cleared and disposed before rebuilding. The loop breaks after
        /// adding the item at i = 9, so at most 10 recent files are listed. Each item carries its
        /// full path in Tag for RecentClick.
        /// </summary>
        private void RefreshRecent()
        {
            string[] recent = new Settings().GetRecent();
            rAppMenu.RightPaneItems.ClearAndDisposeItems();
            for (int i = 0, last = recent.Length - 1; i <= last; i++)
            {
                string s = recent[i];
                var item = new RibbonListItem();
                var lbl = new RibbonLabel();
                lbl.Text = System.IO.Path.GetFileName(s);
                lbl.SmallImage = null;
                lbl.Description = s;
                lbl.ToolTip = s;
                item.Tag = s;
                item.Items.Add(lbl);
                item.Click += RecentClick;
                rAppMenu.RightPaneItems.Add(item);
                if (i > 8)
                    break;
            }
        }

        /// <summary>
        /// The chosen language id is saved, then the form's message loop ends and the executable is
        /// started again, so the whole interface rebuilds in the new language.
        /// </summary>
        private void LanguageClick(object sender, EventArgs e)
        {
            var button = (RibbonButton)sender;
            if (button != null)
            {
                string id = button.Tag.ToString();
                Lang.LoadLanguageById(id);
                var settings = new Settings();
                settings.SetString("Language", id);
                settings.Save();
                System.Windows.Forms.Application.ExitThread();
                var pi = new System.Diagnostics.Process();
                pi.StartInfo.FileName = System.Windows.Forms.Application.ExecutablePath;
                pi.Start();
            }
        }

        private void RecentClick(object sender, EventArgs e)
        {
            try
            {
                var item = (RibbonListItem)sender;
                if (item != null && PromptSave() == true)
                {
                    OpenDocument(Conversions.ToString(item.Tag));
                }
            }
            catch (System.Exception ex)
            {
                UIHelper.ShowError(ex, "Recent");
            }
        }

        /// <summary>
        /// The PSD is turned into a temporary document that is then opened. m_Filename is set
        /// empty, so the next Save asks for a location instead of writing over the temporary path,
        /// and the import is not added to the recent list.
        /// </summary>
        private void cmdImportPSD_Click(object sender, System.EventArgs e)
        {
            try
            {
                if (PromptSave() == false)
                    return;
                using (var dlg = new System.Windows.Forms.OpenFileDialog())
                {
                    dlg.CheckFileExists = true;
                    dlg.DefaultExt = ".psd";
                    dlg.Filter = "Photoshop Document *.psd|*.psd";
                    if (dlg.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                    {
                        string tmppath = PSDImport.Import(dlg.FileName);
                        UpdateInstance(GTMain.Factory.OpenInstance(tmppath));
                        m_Filename = "";
                        oObjects.Clear();
                        UpdateTitle();
                    }
                }
            }
            catch (System.Exception ex)
            {
                UIHelper.ShowError(ex, "ImportPSD");
            }
        }

        /// <summary>
        /// With a known file name the document is saved in place and the file stays in the recent
        /// list. With no name, the Save As dialog is shown instead.
        /// </summary>
        private void cmdSave_Click(object sender, System.EventArgs e)
        {
            try
            {
                if (!string.IsNullOrEmpty(m_Filename))
                {
                    SaveDocument(m_Filename, true);
                }
                else
                {
                    SaveDocument();
                }
            }
            catch (System.Exception ex)
            {
                UIHelper.ShowError(ex, "Save");
            }
        }

        private void cmdSaveAs_Click(object sender, System.EventArgs e)
        {
            try
            {
                SaveDocument();
            }
            catch (System.Exception ex)
            {
                UIHelper.ShowError(ex, "SaveAs");
            }
        }

        /// <summary>
        /// Errors from the multi-folder copy save are reported under their own label.
        /// </summary>
        private void cmdSavedCast_Click(object sender, System.EventArgs e)
        {
            try
            {
                SaveAlriLor();
            }
            catch (System.Exception ex)
            {
                UIHelper.ShowError(ex, "SaveAlriLor");
            }
        }

        /// <summary>
        /// The slider value is a percentage: 250 gives a zoom of 2.5, which turns on the scroll
        /// bars in ResizePreview.
        /// </summary>
        private void tbZoom_ValueChanged(object sender, System.EventArgs e)
        {
            float scale;
            scale = (float)(tbZoom.Value * 1.0 / 100);
            m_PanZoom.Z = scale;
            ResizePreview();
        }

        /// <summary>
        /// The engine draws the preview itself, so a paint request only marks the instance for
        /// redraw.
        /// </summary>
        private void pctPreview_Paint(object sender, System.Windows.Forms.PaintEventArgs e)
        {
            if (m_Instance != null)
            {
                m_Instance.Invalidate();
            }
        }

        private void cmdExportPNG_Click(object sender, System.EventArgs e)
        {
            try
            {
                using (var dlg = new System.Windows.Forms.SaveFileDialog())
                {
                    dlg.Filter = "PNG Files (*.png)|*.png";
                    if (dlg.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                    {
                        m_Instance.SaveSnapshot(dlg.FileName);
                    }
                }
            }
            catch (System.Exception ex)
            {
                UIHelper.ShowError(ex, "ExportPNG");
            }
        }

        /// <summary>
        /// LanguageLocalNames and LanguageId are parallel arrays read by the same index. The button
        /// whose id equals the saved "Language" setting gets the selected image. With no languages
        /// the menu stays empty.
        /// </summary>
        private void BuildLanguageMenuItems()
        {
            Settings settings;
            string lang;
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(frmmain));
            if (Lang.LanguageLocalNames.Length == 0)
                return;
            settings = new Settings();
            lang = settings.GetString("Language", "");
            for (int i = 0, last = Lang.LanguageLocalNames.Length - 1; i <= last; i++)
            {
                string localName = Lang.LanguageLocalNames[i];
                var button = new RibbonButton();
                button.Name = localName;
                button.Text = localName;
                button.Tag = Lang.LanguageId[i];
                button.Click += LanguageClick;
                mnuLanguage.Items.Add(button);
                if ((lang ?? "") == (Lang.LanguageId[i] ?? ""))
                {
                    button.LargeImage = (System.Drawing.Image)resources.GetObject("_mnuSelected");
                }
            }
        }

        /// <summary>
        /// Handlers are attached before InitializeComponent. The pan starts at the origin with zoom
        /// 1, meaning no zoom.
        /// </summary>
        public frmmain()
        {
            Activated += frmmain_Activated;
            FormClosed += frmmain_FormClosed;
            Load += frmmain_Load;
            FormClosing += frmmain_FormClosing;
            KeyPress += frmmain_KeyPress;
            m_PanZoom = new GraphicsVector(0f, 0f, 1f);
            m_StopWatch = null;
            m_Updating = 0;
            InitializeComponent();
            tControls.Renderer = new UITSRenderer();
            BuildLanguageMenuItems();
        }

        private void toggleActualSize_PressedChanged(object sender, EventArgs e)
        {
            ResizePreview();
        }

        /// <summary>
        /// Only a close started by the user asks to save, and declining keeps the window open.
        /// Other close reasons close without asking.
        /// </summary>
        private void frmmain_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (e.CloseReason == CloseReason.UserClosing)
            {
                if (!PromptSave())
                    e.Cancel = true;
            }
        }

        /// <summary>
        /// Returns false only on Cancel, meaning the caller must stop. A result of Yes saves first,
        /// and any other answer continues without saving. With no undo checkpoints the method
        /// returns true without asking.
        /// </summary>
        public bool PromptSave()
        {
            if (m_Instance != null && m_Instance.Composition.Undo.CheckpointCount > 0)
            {
                MsgBoxResult result;
                result = UIHelper.MessageBox(Lang.GetText("WantToSave") + m_Title + "?", MsgBoxStyle.OkCancel | MsgBoxStyle.AbortRetryIgnore | MsgBoxStyle.Question);
                if (result == MsgBoxResult.Cancel)
                {
                    return false;
                }
                else if (result == MsgBoxResult.Yes)
                {
                    if (!string.IsNullOrEmpty(m_Filename))
                    {
                        // Saving here passes false, so the recent list and current name stay as
                        // they are.
                        SaveDocument(m_Filename, false);
                    }
                    else
                    {
                        SaveDocument();
                    }
                }
            }

            return true;
        }

        /// <summary>
        /// A creation tool works for one mouse release, after which the pointer tool is selected
        /// again.
        /// </summary>
        private void pctPreview_MouseUp(object sender, MouseEventArgs e)
        {
            UncheckAllTools();
            toolCursor.Checked = true;
        }

        private void frmmain_KeyPress(object sender, KeyPressEventArgs e)
        {
        }

        /// <summary>
        /// The toggle changes the current instance only. UpdateInstance reapplies the setting to
        /// each new document.
        /// </summary>
        private void cmdSafeAreas_PressedChanged(object sender, EventArgs e)
        {
            if (m_Instance != null)
            {
                m_Instance.SafeAreasVisible = cmdSafeAreas.Pressed;
                m_Instance.Invalidate();
            }
        }

        /// <summary>
        /// Edits made to the selected objects refresh the format tab so its fields show the changed
        /// values.
        /// </summary>
        private void m_Objects_SelectedObjectsEdited(object sender, EventArgs e)
        {
            if (m_Format != null)
                m_Format.OnObjectsEdited();
        }
    }
}
