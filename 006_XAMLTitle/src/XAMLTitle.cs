/*
 * Hosts a XAML title in a WPF window and streams its rendered pixels to shared memory while a host
 * drives it through calls. A title is loaded from a file or a Base64 XAML string, and its root
 * UserControl is placed in Grid1 with a bitmap target and byte buffer of matching size. On each
 * rendering frame the handler redraws Grid1, copies the pixels and writes them to the region named
 * in Init, opening it lazily. Storyboards start by resource key and post state changes through
 * Notify. GetProps and SetProps move named text and image values as JSON.
 */
using System;
using System.IO;
using System.Text;
using System.Xml;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Documents;
using System.Windows.Markup;
using System.Windows.Media;
using System.Runtime.InteropServices;
using System.Windows.Media.Imaging;
using System.Windows.Media.Animation;
using System.Windows.Interop;
using System.Collections.Generic;
using MyLibrary;
using System.Linq;
using Newtonsoft.Json;

namespace XAMLTitle
{
    /// <summary>
    /// Exported Class. Use BF9E1AFD-3406-452C-8A36-2BD56ACA8678
    /// </summary>
    [Guid("BF9E1AFD-3406-452C-8A36-2BD56ACA8678"), ComVisible(true)]
    public partial class XAMLTitle : Window, IXAMLTitle
    {
        /// <summary>
        /// The numeric value itself is what PostMessage receives, so Playing reaches the notify
        /// window as 51 and Stoped as 52.
        /// </summary>
        public enum StoryBoardState
        {
            Free = 50,
            Playing = 51,
            Stoped = 52
        };

        //send back to parent
        private string m_shareMemoryName;
        /// <summary>
        /// Holds the window handle and message id set by SetNotify; every storyboard state change
        /// goes through its PostMessage.
        /// </summary>
        private Notify m_notify = new Notify();
        /// <summary>
        /// Handle to the shared memory region; it stays zero until the render handler opens it
        /// under m_shareMemoryName, and DeInit closes it.
        /// </summary>
        private IntPtr m_hSM = IntPtr.Zero;
        /// <summary>
        /// Title size in pixels as set by Load; the shared memory is opened with these, and GetSize
        /// reports them. OpenRenderFile and OpenRenderString report their size through ref
        /// parameters and leave these fields unchanged.
        /// </summary>
        private int m_width;
        private int m_height;
        /// <summary>
        /// When true, the next rendering frame pushes a picture even while m_nState is 0. It is
        /// cleared only after a successful write to shared memory, so a frame spent opening the
        /// region does not consume it.
        /// </summary>
        private bool m_bForceRender = true;
        private Int32Rect m_rcSource = new Int32Rect(0, 0, 0, 0);

        // define the storyboard
        private const string StoryBoard1 = "Storyboard1";  // In
        /// <summary>
        /// Resource keys looked up with FindResource: Storyboard1 is run by TransitionIn,
        /// Storyboard2 by TransitionOut, and tickerStoryboard by TransitionTick and Play.
        /// </summary>
        private const string StoryBoard2 = "Storyboard2";  // Out
        private const string StoryBoard3 = "tickerStoryboard";  // Tick

        /// <summary>
        /// Rendering fires once per composed frame on the UI thread, so the handler runs for the
        /// whole life of the window whether or not a title is loaded; it does nothing until m_rtb
        /// and m_buf exist.
        /// </summary>
        public XAMLTitle()
        {
            InitializeComponent();

            // DO NOT REMOVE, this keeps the xaml control actively redrawing to the backbuffer
            CompositionTarget.Rendering += new EventHandler(CompositionTarget_Rendering);
        }

        /// <summary>
        /// Copies the array into memory from AllocHGlobal and returns its address; the caller owns
        /// that block and must release it with Marshal.FreeHGlobal. If the copy throws, the block
        /// is freed first and the exception rethrown.
        /// </summary>
        public IntPtr BytesToIntptr(byte[] bytes)
        {
            int size = bytes.Length;
            IntPtr buffer = Marshal.AllocHGlobal(size);
            try
            {
                Marshal.Copy(bytes, 0, buffer, size);
                return buffer;
            }
            catch
            {
                Marshal.FreeHGlobal(buffer);
                throw;
            }
        }

        #region Properties

        /// <summary>
        /// 0 while idle and 1 after Play; a positive value makes every rendering frame push a
        /// picture, while 0 pushes only frames requested through m_bForceRender.
        /// </summary>
        private int m_nState;
        private string m_sFilename;
        /// <summary>
        /// Base64 XAML that Reset reloads when m_sFilename is empty; SetProps replaces it with the
        /// re-serialized tree so a reload keeps edited values.
        /// </summary>
        private string m_sXamlBase64String;
        private string m_sXamlBaseUri;
        /// <summary>
        /// JSON snapshot taken by Reset from GetProps before the tree is reloaded, then replayed
        /// with SetProps.
        /// </summary>
        private string m_sJsonSave;
        public StoryBoardState m_sbState { get; set; }
        /// <summary>
        /// Bitmap target and pixel buffer, both sized from the title when it is opened; the buffer
        /// must hold PixelWidth * PixelHeight * 4 bytes for CopyPixels to fit.
        /// </summary>
        private RenderTargetBitmap m_rtb;
        private FrameworkElement m_element;
        /// <summary>
        /// Storyboard last started by StoryboardStart; cleared on stop so a second stop does
        /// nothing.
        /// </summary>
        private Storyboard m_storyboard;
        private byte[] m_buf;
        /// <summary>
        /// Pinned handle over m_buf handed out by GetBuffer; it is freed before repinning and in
        /// CloseRender, so the address GetBuffer returned is valid only until one of those runs.
        /// </summary>
        private GCHandle m_hObject;
        #endregion

        #region Methods
        #region Event Methods
        /// <summary>
        /// Eventhandler to the WPF Controls Rendering-Event to create a fluid motion
        /// This have to be called in a normal WPF-Application, for performance reason in this DLL
        /// This method will be alled in the UI-Thread, when the plugin is initial called by the vMix-UI
        ///     => it have to be in a normal WPF Application
        /// </summary>
        private void CompositionTarget_Rendering(object sender, EventArgs e)
        {
            RenderingEventArgs rargs = e as RenderingEventArgs;
            try
            {
                // Renders every frame while playing, or once after a forced request; with m_nState
                // 0 and no force flag an idle title costs nothing per frame.
                if (m_nState > 0 || m_bForceRender)
                {
                    if (m_rtb != null && m_buf != null)
                    {
                        // Clear is needed because Render draws over the previous contents; without
                        // it transparent areas would keep earlier frames.
                        m_rtb.Clear();
                        m_rtb.Render(Grid1);

                        // Bytes per row, e.g. 1920 pixels at 32 bits per pixel gives 1920 * 4 =
                        // 7680; CopyPixels fills m_buf row by row with that stride.
                        int stride = m_rtb.PixelWidth * (m_rtb.Format.BitsPerPixel / 8);
                        m_rtb.CopyPixels(m_buf, stride, 0);

                        // The first frame after a title is ready only opens the region, passing
                        // four bytes per pixel as the row size; m_bForceRender stays set so the
                        // picture is written on the following frame.
                        if (!ShareMemoryEx.IsOpened(m_hSM))
                        {
                            m_hSM = ShareMemoryEx.Open(m_shareMemoryName, m_width, m_height, m_width * 4);
                        }
                        else
                        {
                            // The buffer is pinned just for the write so the garbage collector
                            // cannot move it while the pointer is read, and unpinned right after.
                            GCHandle pinnedArray = GCHandle.Alloc(m_buf, GCHandleType.Pinned);
                            IntPtr pointer = pinnedArray.AddrOfPinnedObject();

                            ShareMemoryEx.WritePicture(m_hSM, pointer);

                            pinnedArray.Free();

                            m_bForceRender = false;
                        }
                    }
                }
            }
            catch (Exception)
            {
                /* NOP - We have to silently swallow. Throwing a Exception would crash the parent */
            }
        }
        #endregion

        #region Xaml Rendering Interface
        /// <summary>
        /// Loads a XAML-File and returns a UserControl
        /// This can't return a Window, because Window's cant contain a other Window
        /// </summary>
        /// <param name="xamlFile">Filename to the XAML</param>
        /// <returns>UserControl</returns>
        private FrameworkElement LoadXAML(string xamlFile, string xamlXML, string sBaseUri)
        {
            // ParserContext carries the base URI so relative references in the markup, such as
            // image paths, resolve against the file or the given base.
            ParserContext pc = new ParserContext();
            XmlDocument xml = new XmlDocument();
            // With no resolver, no external DTD or entity is fetched while the document is parsed.
            xml.XmlResolver = null;
            // A non-empty XML string wins over the file name. In that branch sBaseUri must be an
            // absolute URI, and in the other the file name must form one (an absolute path does);
            // otherwise the Uri constructor throws and callers report failure.
            if (!String.IsNullOrEmpty(xamlXML))
            {
                pc.BaseUri = new Uri(sBaseUri);
                xml.LoadXml(xamlXML);
            }
            else
            {
                pc.BaseUri = new Uri(xamlFile);
                xml.Load(xamlFile);
            }
            // x:Class is removed from the root because loose XAML loaded by XamlReader cannot
            // refer to a code-behind class; the loop runs backwards so RemoveAt does not shift
            // attributes still to be visited.
            for (int i = xml.DocumentElement.Attributes.Count - 1; i >= 0; i--)
            {
                if (xml.DocumentElement.Attributes[i].Name.Equals("x:Class"))
                {
                    xml.DocumentElement.Attributes.RemoveAt(i);
                }
            }
            //change old namespace from "vMixTitleLibrary" to "MyLibrary"
            xml.DocumentElement.InnerXml = xml.DocumentElement.InnerXml.Replace("vMixTitleLibrary", "MyLibrary");
            // The rename above touches only markup inside the root, since InnerXml excludes the
            // root's own attributes and namespace declarations. The document is written to memory
            // and rewound to 0 because XamlReader reads from the current position; the cast
            // requires the root to be a FrameworkElement.
            using (MemoryStream stream = new MemoryStream())
            {
                xml.Save(stream);
                stream.Position = 0;
                return (FrameworkElement)XamlReader.Load(stream, pc);
            }
        }

        /// <summary>
        /// Loads a title from a file, shows it in Grid1 and allocates the render target and buffer,
        /// returning the size and a fixed 32 bits per pixel through the ref parameters. Any
        /// failure, such as a missing file or a root that is not a UserControl, yields false, and
        /// m_element may already point at the new tree by then.
        /// </summary>
        public bool OpenRenderFile(string sFilename, ref int nWidth, ref int nHeight, ref int nBitCount)
        {
            bool bRetVal = false;
            m_sFilename = sFilename;
            m_sXamlBase64String = "";
            m_sXamlBaseUri = "";
            try
            {
                m_element = LoadXAML(sFilename, "", "");
                // The root must declare Width and Height; they are truncated to whole pixels, so
                // 1280.6 becomes 1280.
                nWidth = (int)m_element.Width;
                nHeight = (int)m_element.Height;
                nBitCount = 32;

                // The cast throws for any root that is not a UserControl, which the catch turns
                // into false.
                UserControl uc = (UserControl)m_element;
                Grid1.Children.Clear();
                Grid1.Children.Add(uc);

                // Measure, Arrange and UpdateLayout lay the tree out at its declared size at once,
                // so positions and sizes are computed before the first Render.
                m_element.Measure(new Size(nWidth, nHeight));
                m_element.Arrange(new Rect(new Size(nWidth, nHeight)));
                m_element.UpdateLayout();

                // Render UI to bitmap
                m_rtb = new RenderTargetBitmap(nWidth, nHeight, 96, 96, PixelFormats.Pbgra32);

                // Pbgra32 -> BGRA 8 bits per pixel
                m_buf = new byte[nWidth * nHeight * nBitCount / 8];
                // The buffer above holds width * height * 4 bytes, e.g. 1920 x 1080 gives
                // 8,294,400, matching the stride the render handler uses.
                bRetVal = true;
            }
            catch (Exception)
            { }
            return bRetVal;
        }

        /// <summary>
        /// Same steps as OpenRenderFile, but the XAML arrives as Base64 UTF-8 text and sBaseUri is
        /// kept for Reset and used to resolve relative references. Invalid Base64 throws inside
        /// DecodeBase64 and ends in false.
        /// </summary>
        public bool OpenRenderString(string sXamlBase64String, string sBaseUri, ref int nWidth, ref int nHeight, ref int nBitCount)
        {
            bool bRetVal = false;
            m_sFilename = "";
            m_sXamlBase64String = sXamlBase64String;
            m_sXamlBaseUri = sBaseUri;
            try
            {
                string sNewXaml = DecodeBase64("utf-8", sXamlBase64String);
                m_element = LoadXAML("", sNewXaml, m_sXamlBaseUri);
                nWidth = (int)m_element.Width;
                nHeight = (int)m_element.Height;
                nBitCount = 32;

                UserControl uc = (UserControl)m_element;
                Grid1.Children.Clear();
                Grid1.Children.Add(uc);

                m_element.Measure(new Size(nWidth, nHeight));
                m_element.Arrange(new Rect(new Size(nWidth, nHeight)));
                m_element.UpdateLayout();

                // Render UI to bitmap
                m_rtb = new RenderTargetBitmap(nWidth, nHeight, 96, 96, PixelFormats.Pbgra32);

                // Pbgra32 -> BGRA 8 bits per pixel
                m_buf = new byte[nWidth * nHeight * nBitCount / 8];
                bRetVal = true;
            }
            catch (Exception)
            { }
            return bRetVal;
        }

        /// <summary>
        /// Releases the pinned buffer first so the array is not left pinned, stops any running
        /// storyboard (posting Stoped), and drops the element, bitmap and buffer; from then on the
        /// render handler skips every frame. Always returns true.
        /// </summary>
        public bool CloseRender()
        {
            if (m_hObject.IsAllocated)
            {
                m_hObject.Free();
            }

            StoryboardStop();
            m_element = null;
            m_buf = null;
            m_rtb = null;

            System.GC.Collect();

            return true;
        }

        /// <summary>
        /// Pins m_buf and returns its address with nSize set to its byte length, replacing any
        /// earlier pin. The contents are whatever the render handler last copied; an exception
        /// gives IntPtr.Zero.
        /// </summary>
        public IntPtr GetBuffer(ref int nSize)
        {
            bool bAlloc = false;
            byte[] buffer = null;
            IntPtr pBuffer = IntPtr.Zero;
            try
            {
                buffer = m_buf;
                if (buffer != null)
                {
                    if (m_hObject.IsAllocated)
                    {
                        m_hObject.Free();
                    }

                    m_hObject = GCHandle.Alloc(buffer, GCHandleType.Pinned);
                    pBuffer = m_hObject.AddrOfPinnedObject();
                    nSize = buffer.Length;
                    bAlloc = true;
                }
                if (!bAlloc && m_hObject.IsAllocated)
                {
                    pBuffer = m_hObject.AddrOfPinnedObject();
                    nSize = buffer.Length;
                }
                return pBuffer;
            }
            catch (Exception)
            {
                return IntPtr.Zero;
            }
        }


        /// <summary>
        /// Returns 1 when the last storyboard state is Stoped and 0 otherwise. Before any
        /// storyboard runs the property holds the enum default 0, so this gives 0.
        /// </summary>
        public int IsStoryboardStoped()
        {
            if (m_sbState == StoryBoardState.Stoped)
                return 1;
            else
                return 0;
        }

        /// <summary>
        /// Returns m_nState: 1 after Play, 0 after Stop or Load.
        /// </summary>
        public int GetState()
        {
            return m_nState;
        }

        /// <summary>
        /// this function start animation in loop
        /// </summary>
        /// <returns></returns>
        public bool Play()
        {
            // The ticker storyboard is started and m_nState set to 1 so every frame renders; the
            // state is set whether or not the storyboard was found, since the start result is not
            // checked.
            bool bRetVal = false;

            try
            {
                StoryboardStart(XAMLTitle.StoryBoard3);
                m_nState = 1;
                bRetVal = true;
            }
            catch (Exception)
            { }

            return bRetVal;
        }

        /// <summary>
        /// Stops the current storyboard, sets m_nState to 0 and forces one more frame so the
        /// stopped picture reaches shared memory.
        /// </summary>
        public bool Stop()
        {
            bool bRetVal = false;

            try
            {
                StoryboardStop();
                m_bForceRender = true;
                m_nState = 0;
                bRetVal = true;
            }
            catch (Exception)
            { }

            return bRetVal;
        }

        /// <summary>
        /// Rebuilds the tree from the same source, the file if m_sFilename is set and otherwise the
        /// stored Base64 string, and replays the property snapshot taken beforehand, so edited text
        /// and images survive. The render target and buffer are kept, so the reloaded title must
        /// have the same size. Returns false on failure, with m_element null if the load itself
        /// threw.
        /// </summary>
        public bool Reset()
        {
            m_sJsonSave = GetProps();

            StoryboardStop();
            m_element = null;
            System.GC.Collect();

            try
            {
                // The decoded string is only needed when there is no file, because LoadXAML
                // prefers a non-empty XML string over the file name.
                m_element = LoadXAML(m_sFilename, String.IsNullOrEmpty(m_sFilename) ? DecodeBase64("utf-8", m_sXamlBase64String) : "", m_sXamlBaseUri);
                int nWidth = (int)m_element.Width;
                int nHeight = (int)m_element.Height;

                UserControl uc = (UserControl)m_element;
                Grid1.Children.Clear();
                Grid1.Children.Add(uc);

                m_element.Measure(new Size(nWidth, nHeight));
                m_element.Arrange(new Rect(new Size(nWidth, nHeight)));
                m_element.UpdateLayout();
                // GetProps returns "" rather than null on failure, so this branch also runs with
                // an empty snapshot.
                if (m_sJsonSave != null)
                {
                    SetProps(m_sJsonSave);
                }

                m_bForceRender = true;
                return true;
            }
            catch (Exception)
            { }

            return false;
        }

        /// <summary>
        /// Set the notification process
        /// </summary>
        /// <param name="hWndNotify">window handle to notification window</param>
        /// <param name="nMessage">notification message </param>
        public void SetNotify(IntPtr hWndNotify, int nMessage)
        {
            // Later storyboard state changes are posted to this window and message, with the
            // StoryBoardState number passed to PostMessage.
            m_notify.HWndNotify = hWndNotify;
            m_notify.NNotifyMessage = nMessage;
        }

        /// <summary>
        /// Get storyboard list
        /// </summary>
        /// <returns>storyboards list string separate by , symbol</returns>
        public string GetStoryboard()
        {
            // Collects the keys of the element's own resources whose values are Storyboards and
            // returns them as a JSON array, e.g. ["Storyboard1","Storyboard2"]; only
            // m_element.Resources is scanned, not parent dictionaries.
            string sRetVal = "";

            try
            {
                ResourceDictionary dictionary = m_element.Resources;
                List<String> li = new List<String>();
                foreach (object key in dictionary.Keys)
                {
                    if (dictionary[key.ToString()] is Storyboard)
                    {
                        li.Add(key.ToString());
                    }
                }
                sRetVal = JsonConvert.SerializeObject(li);
            }
            catch (ResourceReferenceKeyNotFoundException ex)
            {
                sRetVal = "";
            }
            return sRetVal;
        }

        /// <summary>
        /// Test wether a storyboard is existed or not
        /// </summary>
        /// <param name="sName">storyboard name</param>
        /// <returns>1 - existed, 0 - not existed </returns>
        public int StoryboardExist(string sName)
        {
            // Returns 1 when FindResource resolves the key, which searches the element, its
            // ancestors and application resources, so any resource under that key counts even if
            // it is not a Storyboard; 0 when no element is loaded or the key is missing.
            if (m_element == null)
            {
                return 0;
            }
            else
            {
                try
                {
                    m_element.FindResource(sName);
                    return 1;
                }
                catch (ResourceReferenceKeyNotFoundException ex)
                {
                    return 0;
                }
            }
        }

        /// <summary>
        /// Start the״In״ Storyboard
        /// </summary>
        public bool TransitionIn()
        {
            // Returns false when nothing is loaded or the key is missing; in the latter case
            // Stoped is posted.
            return StoryboardStart(StoryBoard1);
        }

        /// <summary>
        /// Start the ״Out״ Storyboard
        /// </summary>
        public bool TransitionOut()
        {
            return StoryboardStart(StoryBoard2);
        }

        /// <summary>
        /// Runs the same storyboard as Play but leaves m_nState as it is, so frames keep rendering
        /// only if already playing or forced.
        /// </summary>
        public bool TransitionTick()
        {
            return StoryboardStart(StoryBoard3);
        }

        /// <summary>
        /// Same steps as StoryboardStop: stops the storyboard on m_element, forgets it and posts
        /// Stoped; returns false when there is nothing to stop.
        /// </summary>
        public bool TransitionStop()
        {
            if (m_element != null && m_storyboard != null)
            {
                m_storyboard.Stop(m_element);
                m_storyboard = null;
                m_sbState = StoryBoardState.Stoped;
                m_notify.PostMessage((int)m_sbState);
                return true;
            }
            return false;
        }

        /// <summary>
        /// Bool form of IsStoryboardStoped.
        /// </summary>
        public bool IsTransitionStoped()
        {
            return m_sbState == StoryBoardState.Stoped;
        }

        /// <summary>
        /// To start a Storyboard.
        /// </summary>
        /// <param name="sName">The Storyboard Name in the XAML-Title.</param>
        /// <returns>Storyboard Found TRUE else FALSE.</returns>
        private bool StoryboardStart(string sName)
        {
            // The shared picture is cleared before anything else, even when no element is loaded
            // or the key turns out to be missing.
            ShareMemoryEx.ClearPicture(m_hSM);
            if (m_element == null)
            {
                return false;
            }
            try
            {
                object sb = m_element.FindResource(sName);
                m_storyboard = sb as Storyboard;
                // sb_Completed posts Stoped when the timeline finishes by itself.
                m_storyboard.Completed += new EventHandler(sb_Completed);
                // Beginning with isControllable true is what lets StoryboardStop later call
                // Stop(m_element); a storyboard begun without it cannot be stopped that way.
                m_storyboard.Begin(m_element, true);
                m_sbState = StoryBoardState.Playing;
                m_notify.PostMessage((int)m_sbState);
            }
            catch (ResourceReferenceKeyNotFoundException ex)
            {
                // A missing key is reported the same way as a finished storyboard, posting 52.
                m_sbState = StoryBoardState.Stoped;
                m_notify.PostMessage((int)m_sbState);
                return false;
            }

            return true;
        }

        /// <summary>
        /// Used by Stop, Reset and CloseRender; posts Stoped only when a storyboard was started and
        /// not yet stopped through here.
        /// </summary>
        private bool StoryboardStop()
        {
            if (m_element != null && m_storyboard != null)
            {
                m_storyboard.Stop(m_element);
                m_storyboard = null;
                m_sbState = StoryBoardState.Stoped;
                m_notify.PostMessage((int)m_sbState);
                return true;
            }
            return false;
        }

        /// <summary>
        /// Looks a storyboard up by key and stops it without a containing object; every error,
        /// including a missing key, is swallowed.
        /// </summary>
        private void StopStoryboard(string sName)
        {
            try
            {
                Storyboard sb = m_element.FindResource(sName) as Storyboard;
                var state = sb.GetCurrentState();
                sb.Stop();
            }
            catch (Exception ex) {}
        }

        /// <summary>
        /// Returns the Window HWND from the Plugin
        /// </summary>
        public IntPtr WndHandle()
        {
            // The handle is IntPtr.Zero until the window's native handle has been created.
            var wih = new WindowInteropHelper(this);
            return wih.Handle;
        }

        #endregion

        #region Storyboard Events
        /// <summary>
        /// Raised when a started storyboard finishes; sets and posts Stoped, the same state an
        /// explicit stop reports.
        /// </summary>
        public void sb_Completed(object sender, EventArgs e)
        {
            m_sbState = StoryBoardState.Stoped;
            m_notify.PostMessage((int)m_sbState);
        }

        private static void sb_CurrentTimeInvalidated(object sender, EventArgs e)
        {
            Clock sb = (Clock)sender;
            string f = sb.CurrentTime.ToString();
        }

        private static void sb_CurrentStateInvalidated(object sender, EventArgs e)
        {
        }

        private static void sb_CurrentGlobalSpeedInvalidated(object sender, EventArgs e)
        {
        }

        private static void sb_RemoveRequested(object sender, EventArgs e)
        {
        }

        #endregion // Storyboard Events
        #endregion // Methods
        /// <summary>
        /// Reads the named TextBlock, TextBlockDesign and Image elements under the loaded
        /// UserControl, whose Content must be a Grid, and returns them as JSON from WcgProp. Any
        /// failure, including an empty Grid1 or non-Grid content, returns "".
        /// </summary>
        public string GetProps()
        {
            string sRetVal = "";
            try
            {
                //if there's no children then it will definitely fail
                if (Grid1.Children.Count < 1)
                    throw new ArgumentOutOfRangeException();
                //get first child
                if (Grid1.Children[0] is UserControl)
                {
                    // as Grid gives null for other content, and the walk then throws into the
                    // catch.
                    Grid grid = ((UserControl)Grid1.Children[0]).Content as Grid;
                    WcgProp props = new WcgProp();
                    GetWcgProps(grid.Children, ref props);
                    sRetVal = props.ToJosnString();
                }
            }
            catch (Exception ex) { }
            return sRetVal;
        }

        /// <summary>
        /// Applies each item to the element whose Name matches, then re-serializes the edited tree
        /// into m_sXamlBase64String and forces one frame. The result reflects only the last item
        /// applied, and an empty item list returns false.
        /// </summary>
        public bool SetProps(string sJson)
        {
            bool bRetVal = false;
            try
            {
                //create new object model 
                WcgProp props = new WcgProp();

                //if there's no children then it will definitely fail
                if (Grid1.Children.Count < 1)
                    throw new ArgumentOutOfRangeException();
                //get first child
                if (Grid1.Children[0] is UserControl)
                {
                    // A direct cast here, unlike GetProps, so non-Grid content throws
                    // InvalidCastException and yields false.
                    Grid grid = (Grid)((UserControl)Grid1.Children[0]).Content;
                    props.FromJosnString(sJson);
                    foreach (WcgItem item in props.Items)
                    {
                        bRetVal = SetWcgProp(grid.Children, item);
                    }
                    // With the serialized tree stored here, Reset reloads these values when no
                    // file name is set.
                    m_sXamlBase64String = GetXamlString();
                }

                m_bForceRender = true;
            }
            catch (Exception ex)
            {
                bRetVal = false;
            }
            return bRetVal;
        }

        /// <summary>
        /// Takes one item as JSON, deserialized straight into WcgItem; unlike SetProps it neither
        /// forces a frame nor updates the stored XAML string.
        /// </summary>
        public bool SetProp(string sJson)
        {
            bool bRetVal = false;
            try
            {
                //create new object model 
                WcgItem item = JsonConvert.DeserializeObject<WcgItem>(sJson);

                //if there's no children then it will definitely fail
                if (Grid1.Children.Count < 1)
                    throw new ArgumentOutOfRangeException();
                //get first child
                if (Grid1.Children[0] is UserControl)
                {
                    Grid grid = ((UserControl)Grid1.Children[0]).Content as Grid;
                    bRetVal = SetWcgProp(grid.Children, item);
                }
            }
            catch (Exception ex)
            {
                bRetVal = false;
            }
            return bRetVal;
        }

        /// <summary>
        /// Depth-first, pre-order search of the visual tree below obj, collecting every descendant
        /// of type T and still descending below matches. Returns null if any step throws; a null
        /// from a nested call is skipped.
        /// </summary>
        List<T> FindVisualChild<T>(DependencyObject obj) where T : DependencyObject
        {
            try
            {
                List<T> list = new List<T>();
                for (int i = 0; i < VisualTreeHelper.GetChildrenCount(obj); i++)
                {
                    DependencyObject child = VisualTreeHelper.GetChild(obj, i);
                    if (child is T)
                    {
                        list.Add((T)child);
                        List<T> childOfChildren = FindVisualChild<T>(child);
                        if (childOfChildren != null)
                        {
                            list.AddRange(childOfChildren);
                        }
                    }
                    else
                    {
                        List<T> childOfChildren = FindVisualChild<T>(child);
                        if (childOfChildren != null)
                        {
                            list.AddRange(childOfChildren);
                        }
                    }
                }
                return list;
            }
            catch (Exception)
            {
                return null;
            }
        }

        

        /// <summary>
        /// Walks a panel's children in order, adding one WcgItem per named TextBlock,
        /// TextBlockDesign or Image with a source, and recursing into Grid, Canvas, StackPanel and
        /// UniformGrid children and a Border's single child. Unnamed elements and other types add
        /// nothing; items accumulate in props, which is also returned, and exceptions are rethrown.
        /// </summary>
        WcgProp GetWcgProps(UIElementCollection uiControls, ref WcgProp props)
        {
            try
            {
                foreach (UIElement child in uiControls)
                {
                    string name = child.ToString();
                    if (child is TextBlock)
                    {
                        TextBlock textBlock = child as TextBlock;
                        if (textBlock.Name != "")
                        {
                            WcgItem item = new WcgItem();
                            // With more than one inline only Run texts are stored, so LineBreaks
                            // are dropped: Run "Top", LineBreak, Run "Bottom" becomes Inlines
                            // ["Top","Bottom"] and Text stays unset. SetWcgProp puts a LineBreak
                            // before each Run it appends.
                            if (textBlock.Inlines.Count > 1)
                            {
                                item.Inlines = new List<string>();
                                foreach (Inline inline in textBlock.Inlines)
                                {
                                    if (inline is Run)
                                    {
                                        Run run = inline as Run;
                                        item.Inlines.Add(run.Text);
                                    }
                                }
                            }
                            else
                            {
                                item.Text = textBlock.Text;
                            }
                            item.Type = "TextBlock";
                            item.Name = textBlock.Name;
                            // For an opaque white SolidColorBrush ToString gives "#FFFFFFFF", a
                            // form ColorConverter reads back in SetWcgProp; FontSize is truncated,
                            // so 36.5 becomes 36.
                            item.TextColor = textBlock.Foreground.ToString();
                            item.FontName = textBlock.FontFamily.ToString();
                            item.FontSize = (int)textBlock.FontSize;
                            props.Items.Add(item);
                        }
                    }
                    else if (child is TextBlockDesign)
                    {
                        TextBlockDesign textBlockDesign = child as TextBlockDesign;
                        if (textBlockDesign.Name != "")
                        {
                            WcgItem item = new WcgItem();
                            item.Type = "TextBlockDesign";
                            item.Name = textBlockDesign.Name;
                            item.Text = textBlockDesign.Text;
                            item.TextColor = textBlockDesign.Fill.ToString();
                            item.FontName = textBlockDesign.FontFamily.ToString();
                            item.FontSize = (int)textBlockDesign.FontSize;
                            props.Items.Add(item);
                        }
                    }
                    else if (child is Image)
                    {
                        Image image = child as Image;
                        if (image.Name != "" && image.Source != null)
                        {
                            WcgItem item = new WcgItem();
                            item.Type = "Image";
                            item.Name = image.Name;
                            // For a BitmapImage this is its URI string, which SetWcgProp passes
                            // back to new Uri.
                            item.Text = image.Source.ToString();
                            item.TextColor = "";
                            item.FontName = "";
                            item.FontSize = 0;
                            props.Items.Add(item);
                        }
                    }
                    else if (child is Grid)
                    {
                        GetWcgProps((child as Grid).Children, ref props);
                    }
                    else if (child is Canvas)
                    {
                        GetWcgProps((child as Canvas).Children, ref props);
                    }
                    else if (child is StackPanel)
                    {
                        GetWcgProps((child as StackPanel).Children, ref props);
                    }
                    else if (child is UniformGrid)
                    {
                        GetWcgProps((child as UniformGrid).Children, ref props);
                    }
                    else if (child is Border)
                    {
                        GetWcgProps((child as Border).Child, ref props);
                    }
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
            return props;
        }

        /// <summary>
        /// Handles the single child of a Border: a null child is ignored, and only the three leaf
        /// types add an item, so a container placed directly in a Border contributes nothing.
        /// </summary>
        WcgProp GetWcgProps(UIElement child, ref WcgProp props)
        {
            try
            {
                if (child == null)
                {
                    return props;
                }
                UIElement uiChild = child;
                string name = uiChild.ToString();
                if (uiChild is TextBlock)
                {
                    TextBlock textBlock = uiChild as TextBlock;
                    if (textBlock.Name != "")
                    {
                        WcgItem item = new WcgItem();
                        if (textBlock.Inlines.Count > 1)
                        {
                            item.Inlines = new List<string>();
                            foreach (Inline inline in textBlock.Inlines)
                            {
                                if (inline is Run)
                                {
                                    Run run = inline as Run;
                                    item.Inlines.Add(run.Text);
                                }
                            }
                        }
                        else
                        {
                            item.Text = textBlock.Text;
                        }
                        item.Type = "TextBlock";
                        item.Name = textBlock.Name;
                        item.TextColor = textBlock.Foreground.ToString();
                        item.FontName = textBlock.FontFamily.ToString();
                        item.FontSize = (int)textBlock.FontSize;
                        props.Items.Add(item);
                    }
                }
                else if (uiChild is TextBlockDesign)
                {
                    TextBlockDesign textBlockDesign = uiChild as TextBlockDesign;
                    if (textBlockDesign.Name != "")
                    {
                        WcgItem item = new WcgItem();
                        item.Type = "TextBlockDesign";
                        item.Name = textBlockDesign.Name;
                        item.Text = textBlockDesign.Text;
                        item.TextColor = textBlockDesign.Fill.ToString();
                        item.FontName = textBlockDesign.FontFamily.ToString();
                        item.FontSize = (int)textBlockDesign.FontSize;
                        props.Items.Add(item);
                    }
                }
                else if (uiChild is Image)
                {
                    Image image = uiChild as Image;
                    if (image.Name != "" && image.Source != null)
                    {
                        WcgItem item = new WcgItem();
                        item.Type = "Image";
                        item.Name = image.Name;
                        item.Text = image.Source.ToString();
                        item.TextColor = "";
                        item.FontName = "";
                        item.FontSize = 0;
                        props.Items.Add(item);
                    }
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
            return props;
        }

        /// <summary>
        /// Applies one item to the first element in this collection whose Name equals item.Name and
        /// returns true at once. Results of nested calls are not used, so the walk continues after
        /// a match inside a container and returns true even when no name matches; false comes only
        /// from an exception, such as an unparsable color, a relative image URI or a missing
        /// Inlines list.
        /// </summary>
        bool SetWcgProp(UIElementCollection uiControls, WcgItem item)
        {
            try
            {
                foreach (UIElement child in uiControls)
                {
                    if (child is TextBlock)
                    {
                        TextBlock textBlock = child as TextBlock;
                        // Font family and size are set before the color, so an exception in
                        // ColorConverter leaves them already applied.
                        if (item.Name == textBlock.Name)
                        {
                            textBlock.FontFamily = new FontFamily(item.FontName);
                            textBlock.FontSize = item.FontSize;
                            textBlock.Foreground = new SolidColorBrush((Color)ColorConverter.ConvertFromString(item.TextColor));

                            // With zero or one inline the whole Text is replaced, including any
                            // single existing Run.
                            if (textBlock.Inlines.Count <= 1)
                            {
                                textBlock.Text = item.Text;
                                return true;
                            }

                            // Runs are overwritten in order while both lists last, skipping
                            // LineBreaks; inlines from position m on are removed and extra strings
                            // appended, each after a new LineBreak. E.g. Run A, LineBreak, Run B
                            // with ["X","Y","Z"] becomes X, break, Y, break, Z; with ["X"] the
                            // loop stops at m = 1, the LineBreak and Run B are removed, leaving X.
                            int m;
                            int n = 0;
                            for (m = 0, n = 0; m < textBlock.Inlines.Count && n < item.Inlines.Count; m++)
                            {
                                Inline inline = textBlock.Inlines.ElementAt(m);
                                if (inline is Run)
                                {
                                    (inline as Run).Text = item.Inlines[n];
                                    n++;
                                }
                            }
                            // Removal runs from the end so each Remove leaves lower indexes
                            // unchanged.
                            for (int k = textBlock.Inlines.Count - 1; k >= m; k--)
                            {
                                textBlock.Inlines.Remove(textBlock.Inlines.ElementAt(k));
                            }
                            while (n < item.Inlines.Count)
                            {
                                LineBreak lineBreak = new LineBreak();
                                textBlock.Inlines.Add(lineBreak);
                                Run run = new Run();
                                run.Text = item.Inlines[n];
                                n++;
                                textBlock.Inlines.Add(run);
                            }
                            return true;
                        }
                    }
                    else if (child is TextBlockDesign)
                    {
                        TextBlockDesign textBlockDesign = child as TextBlockDesign;
                        if (item.Name == textBlockDesign.Name)
                        {
                            textBlockDesign.Text = item.Text;
                            textBlockDesign.Fill = new SolidColorBrush((Color)ColorConverter.ConvertFromString(item.TextColor));
                            textBlockDesign.FontFamily = new FontFamily(item.FontName);
                            textBlockDesign.FontSize = item.FontSize;
                            return true;
                        }
                    }
                    else if (child is Image)
                    {
                        Image image = child as Image;
                        if (item.Name == image.Name)
                        {
                            // item.Text must be an absolute URI, as GetWcgProps produces; a
                            // relative one throws in the Uri constructor.
                            BitmapImage myimg = new BitmapImage(new Uri(item.Text));
                            image.Source = myimg;
                            return true;
                        }
                    }
                    else if (child is Grid)
                    {
                        SetWcgProp((child as Grid).Children, item);
                    }
                    else if (child is Canvas)
                    {
                        SetWcgProp((child as Canvas).Children, item);
                    }
                    else if (child is StackPanel)
                    {
                        SetWcgProp((child as StackPanel).Children, item);
                    }
                    else if (child is UniformGrid)
                    {
                        SetWcgProp((child as UniformGrid).Children, item);
                    }
                    else if (child is Border)
                    {
                        SetWcgProp((child as Border).Child, item);
                    }
                }
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// Border counterpart: applies the item when the single child is a matching leaf element; a
        /// null child, a different name or any other type still return true.
        /// </summary>
        bool SetWcgProp(UIElement child, WcgItem item)
        {
            try
            {
                UIElement uiChild = child;
                if (uiChild is TextBlock)
                {
                    TextBlock textBlock = uiChild as TextBlock;
                    if (item.Name == textBlock.Name)
                    {
                        textBlock.FontFamily = new FontFamily(item.FontName);
                        textBlock.FontSize = item.FontSize;
                        textBlock.Foreground = new SolidColorBrush((Color)ColorConverter.ConvertFromString(item.TextColor));

                        if (textBlock.Inlines.Count <= 1)
                        {
                            textBlock.Text = item.Text;
                            return true;
                        }

                        int m;
                        int n = 0;
                        for (m = 0, n = 0; m < textBlock.Inlines.Count && n < item.Inlines.Count; m++)
                        {
                            Inline inline = textBlock.Inlines.ElementAt(m);
                            if (inline is Run)
                            {
                                (inline as Run).Text = item.Inlines[n];
                                n++;
                            }
                        }
                        for (int k = textBlock.Inlines.Count - 1; k >= m; k--)
                        {
                            textBlock.Inlines.Remove(textBlock.Inlines.ElementAt(k));
                        }
                        while (n < item.Inlines.Count)
                        {
                            LineBreak lineBreak = new LineBreak();
                            textBlock.Inlines.Add(lineBreak);
                            Run run = new Run();
                            run.Text = item.Inlines[n];
                            n++;
                            textBlock.Inlines.Add(run);
                        }
                        return true;
                    }
                }
                else if (uiChild is TextBlockDesign)
                {
                    TextBlockDesign textBlockDesign = uiChild as TextBlockDesign;
                    if (item.Name == textBlockDesign.Name)
                    {
                        textBlockDesign.Text = item.Text;
                        textBlockDesign.Fill = new SolidColorBrush((Color)ColorConverter.ConvertFromString(item.TextColor));
                        textBlockDesign.FontFamily = new FontFamily(item.FontName);
                        textBlockDesign.FontSize = item.FontSize;
                        return true;
                    }
                }
                else if (uiChild is Image)
                {
                    Image image = uiChild as Image;
                    if (item.Name == image.Name)
                    {
                        BitmapImage myimg = new BitmapImage(new Uri(item.Text));
                        image.Source = myimg;
                        return true;
                    }
                }
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// Converts Base64 to text in the named encoding. Invalid Base64 throws FormatException
        /// before the try, so callers see it; only a failure in the encoding step returns the input
        /// unchanged.
        /// </summary>
        public string DecodeBase64(string code_type, string code)
        {
            string sRetVal = "";

            byte[] bytes = Convert.FromBase64String(code);

            try
            {
                sRetVal = System.Text.Encoding.GetEncoding(code_type).GetString(bytes);
            }
            catch
            {
                sRetVal = code;
            }
            return sRetVal;
        }

        /// <summary>
        /// Reverse of DecodeBase64; an unknown encoding name throws from GetEncoding outside the
        /// try, while a conversion failure returns the input unchanged.
        /// </summary>
        public string EncodeBase64(string code_type, string code)
        {
            string sRetVal = "";

            byte[] bytes = Encoding.GetEncoding(code_type).GetBytes(code);

            try
            {
                sRetVal = Convert.ToBase64String(bytes);
            }
            catch
            {
                sRetVal = code;
            }
            return sRetVal;
        }

        /// <summary>
        /// Serializes the live element tree to indented XAML without an XML declaration; Expression
        /// mode writes bindings and resource references as markup extensions instead of their
        /// current values. Property values set at run time, such as text from SetWcgProp, are what
        /// get written.
        /// </summary>
        public string ToXML(FrameworkElement e)
        {
            StringBuilder sb = new StringBuilder();
            using (XmlWriter w = XmlWriter.Create(sb, new XmlWriterSettings() { Indent = true, OmitXmlDeclaration = true }))
                XamlWriter.Save(e, new System.Windows.Markup.XamlDesignerSerializationManager(w) { XamlWriterMode = System.Windows.Markup.XamlWriterMode.Expression });
            return sb.ToString();
        }

        /// <summary>
        /// Serializes the UserControl in Grid1 and Base64-encodes it as UTF-8, the format
        /// OpenRenderString and Reset decode; returns "" when Grid1 is empty or on any error.
        /// </summary>
        public string GetXamlString()
        {
            string sRetVal = "";
            try
            {
                //if there's no children then it will definitely fail
                if (Grid1.Children.Count < 1)
                    throw new ArgumentOutOfRangeException();
                //get first child
                if (Grid1.Children[0] is UserControl)
                {
                    UserControl userControl = Grid1.Children[0] as UserControl;
                    string sXamlString = ToXML(userControl);
                    sRetVal = EncodeBase64("utf-8", sXamlString);
                }
            }
            catch (Exception ex) { }
            return sRetVal;
        }

        /// <summary>
        /// Only the shared memory name is stored; the render handler opens the region on the first
        /// frame that has a bitmap and buffer, so Init must come before that frame for the name to
        /// be set.
        /// </summary>
        public bool Init(string sName, IntPtr hWnd, int nFpsNum, int nFpsDen)
        {
            m_shareMemoryName = sName;
            return true;
        }

        /// <summary>
        /// Releases the title through CloseRender, then closes the shared memory if the render
        /// handler had opened it.
        /// </summary>
        public bool DeInit()
        {
            CloseRender();
            if (ShareMemoryEx.IsOpened(m_hSM))
            {
                ShareMemoryEx.Close(m_hSM);
            }
            return true;
        }

        /// <summary>
        /// Same loading steps as OpenRenderFile, but the size goes into m_width and m_height, which
        /// the render handler uses to open the shared memory, and m_nState is set to 0 with a
        /// forced frame so the static title is pushed once. A 1280 x 720 root gives a
        /// 3,686,400-byte buffer.
        /// </summary>
        public bool Load(string sFilename)
        {
            bool bRetVal = false;

            m_sFilename = sFilename;
            m_sXamlBase64String = "";
            m_sXamlBaseUri = "";
            try
            {
                m_element = LoadXAML(sFilename, "", "");
                m_width = (int)m_element.Width;
                m_height = (int)m_element.Height;

                UserControl uc = (UserControl)m_element;
                Grid1.Children.Clear();
                Grid1.Children.Add(uc);

                m_element.Measure(new Size(m_width, m_height));
                m_element.Arrange(new Rect(new Size(m_width, m_height)));
                m_element.UpdateLayout();

                // Render UI to bitmap
                m_rtb = new RenderTargetBitmap(m_width, m_height, 96, 96, PixelFormats.Pbgra32);
                
                // Pbgra32 -> BGRA 8 bits per pixel
                m_buf = new byte[m_width * m_height * 4];
                m_bForceRender = true;
                m_nState = 0;
                bRetVal = true;
            }
            catch (Exception)
            { }
            return bRetVal;
        }

        /// <summary>
        /// Reports the size stored by Load; both are 0 before any Load.
        /// </summary>
        public bool GetSize(ref int nWidth, ref int nHeight)
        {
            bool bRetVal = true;
            nWidth = m_width;
            nHeight = m_height;
            return bRetVal;
        }
    }
}
