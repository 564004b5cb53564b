/*
 * Fills a ribbon style gallery from style-set files and applies a chosen style to the edited
 * objects. The constructor lists every .gtxml file in the styles folder beside the executable in
 * the sets menu and loads the first one. RenderStyles turns each object nested in a layer of a set
 * into a template with a 64×64 preview and its settings XML. UpdateUI enables the tab and refills
 * the gallery from those templates when the first object is not a layer. Picking a gallery item
 * rewrites all objects from the template XML inside one undo step, then clears the selection.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.CompilerServices;
using GraphicsEngine;

namespace TitleEditor
{
    public class UIStylesManager : UIManagerBase
    {
        /// <summary>
        /// Holds one entry of a loaded style set: its preview image, display name, settings XML and
        /// the XML type name passed to FromXML when the style is applied.
        /// </summary>
        private class StyleTemplate
        {
            public System.Drawing.Image Preview;
            public string Name;
            public System.Xml.XmlNode Style;
            public string TypeName;
        }

        /// <summary>
        /// Full paths of the .gtxml files found at startup; the first one is loaded into the
        /// gallery.
        /// </summary>
        private List<string> m_StyleSets = new List<string>();
        private GraphicsFactory m_Factory;
        private List<StyleTemplate> m_Templates = new List<StyleTemplate>();
        private UIObjectsManager m_ObjectsManager;
        private C1.Win.C1Ribbon.RibbonTab m_Tab;

        private C1.Win.C1Ribbon.RibbonMenu _m_Sets;
        public virtual C1.Win.C1Ribbon.RibbonMenu m_Sets
        {
            get
            {
                return this._m_Sets;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._m_Sets = value;
            }
        }

        private C1.Win.C1Ribbon.RibbonGallery _m_Styles;
        public virtual C1.Win.C1Ribbon.RibbonGallery m_Styles
        {
            get
            {
                return this._m_Styles;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // Moves the SelectedIndexChanged handler from the old gallery to the new one, so
                // replacing the gallery leaves only the current one wired to
                // m_Styles_SelectedIndexChanged.
                EventHandler eventHandler = new EventHandler(this.m_Styles_SelectedIndexChanged);
                C1.Win.C1Ribbon.RibbonGallery styles = this._m_Styles;
                if (styles != null)
                {
                    styles.SelectedIndexChanged -= eventHandler;
                }
                this._m_Styles = value;
                styles = this._m_Styles;
                if (styles != null)
                {
                    styles.SelectedIndexChanged += eventHandler;
                }
            }
        }

        public void SetObjectManager(UIObjectsManager o)
        {
            m_ObjectsManager = o;
        }

        public UIStylesManager(GraphicsFactory f, C1.Win.C1Ribbon.RibbonTab t, C1.Win.C1Ribbon.RibbonMenu mnuSets, C1.Win.C1Ribbon.RibbonGallery galStyles)
        {
            //Find installed styles
            m_Factory = f;
            m_Tab = t;
            m_Sets = mnuSets;
            m_Styles = galStyles;

            //Find style collections that the user has installed
            string appDirectory = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location);
            // The styles folder must exist, since Directory.GetFiles throws when it does not; the
            // extension test is case-sensitive, so only names ending exactly in .gtxml are listed.
            foreach (string sFile in System.IO.Directory.GetFiles(appDirectory + "\\styles"))
            {
                if (Path.GetExtension(sFile) == ".gtxml")
                {
                    m_StyleSets.Add(sFile);
                    C1.Win.C1Ribbon.RibbonItem item = m_Sets.Items.Add(Path.GetFileNameWithoutExtension(sFile));
                    // The Tag keeps the full path for m_Sets_Click to load.
                    item.Tag = sFile;
                    item.Click += m_Sets_Click;
                }
            }

            // With no style set found, nothing is loaded and UpdateUI is not run here; otherwise
            // the first set is rendered through the graphics dispatcher, and the WaitCallback
            // argument is ignored.
            if (m_StyleSets.Count > 0)
            {
                //Initialize the UI
                GraphicsDispatcher.Current.Invoke(new System.Threading.WaitCallback(a => RenderStyles(m_StyleSets[0])));
                UpdateUI();
            }
        }

        #region Overrides
        protected override void UpdateUI()
        {
            BeginUpdate();

            // The style tab is enabled only when GetFirstObject returns an object that is not a
            // layer; the gallery is then rebuilt from the current templates inside the
            // BeginUpdate/EndUpdate bracket.
            GraphicsObject o = GetFirstObject();
            if (o != null && !(o is LayerObject))
            {
                m_Tab.Enabled = true;
                FillStyles();
            }
            else
            {
                m_Tab.Enabled = false;
            }

            EndUpdate();
            base.UpdateUI();
        }
        #endregion

        #region Methods
        private void FillStyles()
        {
            // Every call rebuilds the gallery from scratch; each item's Tag keeps its template for
            // m_Styles_SelectedIndexChanged to read.
            m_Styles.Items.Clear();

            foreach (StyleTemplate s in m_Templates)
            {
                C1.Win.C1Ribbon.RibbonGalleryItem gi = m_Styles.Items.Add(s.Name);
                gi.LargeImage = s.Preview;
                gi.Tag = s;
            }
        }
        #endregion

        /// <summary>
        /// Loads the chosen style set into the gallery.
        /// </summary>
        private void m_Sets_Click(object sender, EventArgs e)
        {
            C1.Win.C1Ribbon.RibbonItem item = (C1.Win.C1Ribbon.RibbonItem)sender;
            GraphicsDispatcher.Current.Invoke(new System.Threading.WaitCallback(a => RenderStyles((string)item.Tag)));
            // The menu caption shows the name of the set that was picked.
            m_Sets.Text = item.Text;
            UpdateUI();
        }

        private void m_Styles_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Selection changes made while updating, such as the reset to -1 below, are skipped by
            // this check so they do not apply a style.
            if (!Updating)
            {
                C1.Win.C1Ribbon.RibbonGalleryItem item = this.m_Styles.SelectedItem;
                if (item != null)
                {
                    StyleTemplate tag = (StyleTemplate)item.Tag;
                    if (tag != null && tag.Style != null && this.GetAllObjects() != null)
                    {
                        // Nothing is applied without an undo object; all objects change inside one
                        // "Apply Style" step, each added to the undo before FromXML alters it.
                        GraphicsEditorUndo editorUndo = this.GetEditorUndo();
                        if (editorUndo != null)
                        {
                            editorUndo.Begin("Apply Style");

                            foreach (GraphicsObject graphicsObject in GetAllObjects())
                            {
                                editorUndo.Add(graphicsObject, GraphicsEditorChangeType.ChangeObject);

                                // Each object's Location, Dimensions, Transform and Name
                                // properties are passed to FromXML together with the template XML
                                // and type name.
                                List<GraphicsProperty> proper = new List<GraphicsProperty>();
                                proper.Add(graphicsObject.GetProperty("Location"));
                                proper.Add(graphicsObject.GetProperty("Dimensions"));
                                proper.Add(graphicsObject.GetProperty("Transform"));
                                proper.Add(graphicsObject.GetProperty("Name"));
                                graphicsObject.FromXML(tag.Style, proper.ToArray(), tag.TypeName);
                            }
                            editorUndo.Commit(false);

                            BeginUpdate();
                            // Clearing the selection lets the same style be chosen again, since
                            // picking the item already selected would not change the index.
                            this.m_Styles.SelectedIndex = -1;
                            EndUpdate();

                            // The objects manager, if one was given through SetObjectManager, is
                            // refreshed after the change.
                            if (m_ObjectsManager != null) m_ObjectsManager.Refresh();
                        }
                    }
                }
            }
        }

        private void RenderStyles(string szFilename)
        {
            // Templates from the previous set are dropped before the new file is read.
            m_Templates.Clear();
            using (GraphicsDocument d = m_Factory.OpenDocument(szFilename))
            using (GraphicsComposition comp = new GraphicsComposition(m_Factory.Device, d))
            {
                //Each layer should be a temp object
                foreach (GraphicsObject o in comp.Objects)
                {
                    // Only objects nested inside layers become templates; top-level objects that
                    // are not layers are ignored.
                    if (o is LayerObject)
                    {
                        LayerObject lo = (LayerObject)o;
                        // Each object is resized to 64×64 before rendering, so all previews share
                        // one size.
                        foreach (GraphicsObject tempObj in lo.Composition.Objects)
                        {
                            //Render object
                            tempObj.Width = 64f;
                            tempObj.Height = 64f;

                            using (Stream s = tempObj.RenderToStream())
                            {
                                StyleTemplate newT = new StyleTemplate();
                                newT.Name = tempObj.Name;
                                using (System.Drawing.Image img = System.Drawing.Image.FromStream(s))
                                {
                                    // The image is copied into a new Bitmap because an Image made
                                    // by FromStream depends on its stream, which is disposed when
                                    // this using block ends.
                                    newT.Preview = new System.Drawing.Bitmap(img);
                                }
                                newT.TypeName = tempObj.XMLAttribute.TypeName;

                                //Get XML
                                System.Xml.XmlDocument x = new System.Xml.XmlDocument();
                                // A fresh XmlDocument owns the node that ToXML builds with the
                                // Settings flag.
                                newT.Style = tempObj.ToXML(x, GraphicsXMLFlags.Settings);
                                m_Templates.Add(newT);
                            }
                        }
                    }
                }
            }
        }
    }
}
