/*
 * Runs a modal dialog for choosing a bitmap file path and its display options: size mode, wrap on
 * X and Y, and scale on X and Y. When the form loads for the first time while the static cache is
 * null, it reads every file in each subfolder of the "textures" folder beside the application into
 * a shared thumbnail list. It also records each subfolder as a category. Picking a category fills
 * the list view with the thumbnails whose keys lie under that folder, and picking a thumbnail
 * writes its full path into txtSource. Apply raises Applied and leaves the dialog open, while OK
 * raises Applied and then closes it with DialogResult.OK.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using GraphicsUI;
using D2DEngine;
using GraphicsEngine;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Runtime.CompilerServices;

namespace TitleEditor
{
    [DesignerGenerated()]
    public class frmBitmap : Form
    {
        #region "Windows Form Designer generated code "

        [DebuggerNonUserCode()]
        public frmBitmap() : base()
        {
            // frmBitmap_Load runs when the form is shown, not here. Text placed in txtSource
            // before then is therefore seen by FillTabs and lstCategories_SelectedIndexChanged,
            // which preselect the matching category and thumbnail.
            Load += new System.EventHandler(frmBitmap_Load);
            InitializeComponent();
        }

        // Form overrides dispose to clean up the component list.
        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components is object)
                {
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.
        private IContainer components;
        private TextBox _txtSource;

        internal virtual TextBox txtSource
        {
            get
            {
                return _txtSource;
            }

            set
            {
                _txtSource = value;
            }
        }

        private UIButton _cmdBrowse;

        internal virtual UIButton cmdBrowse
        {
            get
            {
                return _cmdBrowse;
            }

            // The setter detaches cmdBrowse_Click from the old button before attaching it to the
            // new one. Replacing the control this way never leaves the handler on two buttons. The
            // same pattern is used by the other event-wired properties below.
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = cmdBrowse_Click;
                if (_cmdBrowse is object)
                {
                    _cmdBrowse.Click -= eventHandler;
                }

                _cmdBrowse = value;
                if (_cmdBrowse is object)
                {
                    _cmdBrowse.Click += eventHandler;
                }
            }
        }

        private ComboBox _cboSizeMode;

        internal virtual ComboBox cboSizeMode
        {
            get
            {
                return _cboSizeMode;
            }

            set
            {
                _cboSizeMode = value;
            }
        }

        private Label _lblSizeMode;

        internal virtual Label lblSizeMode
        {
            get
            {
                return _lblSizeMode;
            }

            set
            {
                _lblSizeMode = value;
            }
        }

        private Panel _pBottom;

        internal virtual Panel pBottom
        {
            get
            {
                return _pBottom;
            }

            set
            {
                _pBottom = value;
            }
        }

        private UIButton _cmdCancel;

        internal virtual UIButton cmdCancel
        {
            get
            {
                return _cmdCancel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = cmdCancel_Click;
                if (_cmdCancel is object)
                {
                    _cmdCancel.Click -= eventHandler;
                }

                _cmdCancel = value;
                if (_cmdCancel is object)
                {
                    _cmdCancel.Click += eventHandler;
                }
            }
        }

        private UIButton _cmdOK;

        internal virtual UIButton cmdOK
        {
            get
            {
                return _cmdOK;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = cmdOK_Click;
                if (_cmdOK is object)
                {
                    _cmdOK.Click -= eventHandler;
                }

                _cmdOK = value;
                if (_cmdOK is object)
                {
                    _cmdOK.Click += eventHandler;
                }
            }
        }

        private Label _lblWrapX;

        internal virtual Label lblWrapX
        {
            get
            {
                return _lblWrapX;
            }

            set
            {
                _lblWrapX = value;
            }
        }

        private ComboBox _cboWrapX;

        internal virtual ComboBox cboWrapX
        {
            get
            {
                return _cboWrapX;
            }

            set
            {
                _cboWrapX = value;
            }
        }

        private Label _lblWrapY;

        internal virtual Label lblWrapY
        {
            get
            {
                return _lblWrapY;
            }

            set
            {
                _lblWrapY = value;
            }
        }

        private ComboBox _cboWrapY;

        internal virtual ComboBox cboWrapY
        {
            get
            {
                return _cboWrapY;
            }

            set
            {
                _cboWrapY = value;
            }
        }

        private ListView _lstTextures;

        internal virtual ListView lstTextures
        {
            get
            {
                return _lstTextures;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = lstTextures_SelectedIndexChanged;
                if (_lstTextures != null)
                {
                    _lstTextures.SelectedIndexChanged -= eventHandler;
                }

                _lstTextures = value;
                if (_lstTextures != null)
                {
                    _lstTextures.SelectedIndexChanged += eventHandler;
                }
            }
        }

        private ListBox _lstCategories;

        internal virtual ListBox lstCategories
        {
            get
            {
                return _lstCategories;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = lstCategories_SelectedIndexChanged;
                if (_lstCategories != null)
                {
                    _lstCategories.SelectedIndexChanged -= eventHandler;
                }

                _lstCategories = value;
                if (_lstCategories != null)
                {
                    _lstCategories.SelectedIndexChanged += eventHandler;
                }
            }
        }

        private Label _lblScaleX;

        internal virtual Label lblScaleX
        {
            get
            {
                return _lblScaleX;
            }

            set
            {
                _lblScaleX = value;
            }
        }

        private TextBox _txtScaleX;

        internal virtual TextBox txtScaleX
        {
            get
            {
                return _txtScaleX;
            }

            set
            {
                _txtScaleX = value;
            }
        }

        private TextBox _txtScaleY;

        internal virtual TextBox txtScaleY
        {
            get
            {
                return _txtScaleY;
            }

            set
            {
                _txtScaleY = value;
            }
        }

        private Label _lblScaleY;

        internal virtual Label lblScaleY
        {
            get
            {
                return _lblScaleY;
            }

            set
            {
                _lblScaleY = value;
            }
        }

        private UIButton _cmdApply;

        internal virtual UIButton cmdApply
        {
            get
            {
                return _cmdApply;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = cmdApply_Click;
                if (_cmdApply != null)
                {
                    _cmdApply.Click -= eventHandler;
                }

                _cmdApply = value;
                if (_cmdApply != null)
                {
                    _cmdApply.Click += eventHandler;
                }
            }
        }

        private Panel _pTop;

        internal virtual Panel pTop
        {
            get
            {
                return _pTop;
            }

            set
            {
                _pTop = value;
            }
        }

        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            txtSource = new TextBox();
            cmdBrowse = new UIButton();
            cboSizeMode = new ComboBox();
            lblSizeMode = new Label();
            pBottom = new Panel();
            cmdApply = new UIButton();
            cmdCancel = new UIButton();
            cmdOK = new UIButton();
            lblWrapX = new Label();
            cboWrapX = new ComboBox();
            lblWrapY = new Label();
            cboWrapY = new ComboBox();
            lstTextures = new ListView();
            lstCategories = new ListBox();
            lblScaleX = new Label();
            txtScaleX = new TextBox();
            txtScaleY = new TextBox();
            lblScaleY = new Label();
            pTop = new Panel();
            pBottom.SuspendLayout();
            pTop.SuspendLayout();
            SuspendLayout();
            // 
            // txtSource
            // 
            txtSource.Location = new Point(12, 174);
            txtSource.Name = "txtSource";
            txtSource.Size = new Size(460, 22);
            txtSource.TabIndex = 0;
            // 
            // cmdBrowse
            // 
            cmdBrowse.BackColor = Color.DodgerBlue;
            cmdBrowse.ExtraText = null;
            cmdBrowse.FlatAppearance.BorderColor = Color.White;
            cmdBrowse.FlatAppearance.BorderSize = 0;
            cmdBrowse.FlatAppearance.MouseDownBackColor = Color.FromArgb(45, 216, 255);
            cmdBrowse.FlatAppearance.MouseOverBackColor = Color.FromArgb(45, 216, 255);
            cmdBrowse.FlatStyle = FlatStyle.Flat;
            cmdBrowse.ForeColor = Color.White;
            cmdBrowse.Location = new Point(478, 172);
            cmdBrowse.Name = "cmdBrowse";
            cmdBrowse.PaletteMode = GraphicsUI.ThemeManager.PaletteModes.Global;
            cmdBrowse.Size = new Size(75, 23);
            cmdBrowse.TabIndex = 1;
            cmdBrowse.Text = Lang.GetText("Browse");
            cmdBrowse.UseVisualStyleBackColor = false;
            // 
            // cboSizeMode
            // 
            cboSizeMode.DropDownStyle = ComboBoxStyle.DropDownList;
            cboSizeMode.FormattingEnabled = true;
            cboSizeMode.Location = new Point(87, 203);
            cboSizeMode.Name = "cboSizeMode";
            cboSizeMode.Size = new Size(121, 21);
            cboSizeMode.TabIndex = 2;
            // 
            // lblSizeMode
            // 
            lblSizeMode.AutoSize = true;
            lblSizeMode.ForeColor = Color.White;
            lblSizeMode.Location = new Point(12, 206);
            lblSizeMode.Name = "lblSizeMode";
            lblSizeMode.Size = new Size(60, 13);
            lblSizeMode.TabIndex = 3;
            lblSizeMode.Text = Lang.GetText("SizeMode");
            // 
            // pBottom
            // 
            pBottom.BackColor = Color.FromArgb(26, 60, 117);
            pBottom.Controls.Add(cmdApply);
            pBottom.Controls.Add(cmdCancel);
            pBottom.Controls.Add(cmdOK);
            pBottom.Dock = DockStyle.Bottom;
            pBottom.Location = new Point(0, 350);
            pBottom.Name = "pBottom";
            pBottom.Size = new Size(565, 48);
            pBottom.TabIndex = 4;
            // 
            // cmdApply
            // 
            cmdApply.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            cmdApply.BackColor = Color.FromArgb(26, 60, 117);
            cmdApply.ExtraText = null;
            cmdApply.FlatAppearance.BorderColor = Color.White;
            cmdApply.FlatAppearance.BorderSize = 0;
            cmdApply.FlatAppearance.MouseDownBackColor = Color.FromArgb(39, 90, 176);
            cmdApply.FlatAppearance.MouseOverBackColor = Color.FromArgb(39, 90, 176);
            cmdApply.FlatStyle = FlatStyle.Flat;
            cmdApply.ForeColor = Color.White;
            cmdApply.Location = new Point(12, 7);
            cmdApply.Name = "cmdApply";
            cmdApply.PaletteMode = GraphicsUI.ThemeManager.PaletteModes.Global;
            cmdApply.Size = new Size(75, 33);
            cmdApply.TabIndex = 3;
            cmdApply.Text = Lang.GetText("Apply");
            cmdApply.UseVisualStyleBackColor = false;
            // 
            // cmdCancel
            // 
            cmdCancel.BackColor = Color.FromArgb(26, 60, 117);
            cmdCancel.DialogResult = DialogResult.Cancel;
            cmdCancel.ExtraText = null;
            cmdCancel.FlatAppearance.BorderColor = Color.White;
            cmdCancel.FlatAppearance.BorderSize = 0;
            cmdCancel.FlatAppearance.MouseDownBackColor = Color.FromArgb(39, 90, 176);
            cmdCancel.FlatAppearance.MouseOverBackColor = Color.FromArgb(39, 90, 176);
            cmdCancel.FlatStyle = FlatStyle.Flat;
            cmdCancel.ForeColor = Color.White;
            cmdCancel.Location = new Point(447, 7);
            cmdCancel.Name = "cmdCancel";
            cmdCancel.PaletteMode = GraphicsUI.ThemeManager.PaletteModes.Global;
            cmdCancel.Size = new Size(106, 33);
            cmdCancel.TabIndex = 1;
            cmdCancel.Text = Lang.GetText("Cancel");
            cmdCancel.UseVisualStyleBackColor = false;
            // 
            // cmdOK
            // 
            cmdOK.BackColor = Color.FromArgb(26, 60, 117);
            cmdOK.ExtraText = null;
            cmdOK.FlatAppearance.BorderColor = Color.White;
            cmdOK.FlatAppearance.BorderSize = 0;
            cmdOK.FlatAppearance.MouseDownBackColor = Color.FromArgb(39, 90, 176);
            cmdOK.FlatAppearance.MouseOverBackColor = Color.FromArgb(39, 90, 176);
            cmdOK.FlatStyle = FlatStyle.Flat;
            cmdOK.ForeColor = Color.White;
            cmdOK.Location = new Point(366, 7);
            cmdOK.Name = "cmdOK";
            cmdOK.PaletteMode = GraphicsUI.ThemeManager.PaletteModes.Global;
            cmdOK.Size = new Size(75, 33);
            cmdOK.TabIndex = 0;
            cmdOK.Text = Lang.GetText("OK");
            cmdOK.UseVisualStyleBackColor = false;
            // 
            // lblWrapX
            // 
            lblWrapX.AutoSize = true;
            lblWrapX.ForeColor = Color.White;
            lblWrapX.Location = new Point(12, 233);
            lblWrapX.Name = "lblWrapX";
            lblWrapX.Size = new Size(44, 13);
            lblWrapX.TabIndex = 6;
            lblWrapX.Text = Lang.GetText("WrapX");
            // 
            // cboWrapX
            // 
            cboWrapX.DropDownStyle = ComboBoxStyle.DropDownList;
            cboWrapX.FormattingEnabled = true;
            cboWrapX.Location = new Point(87, 230);
            cboWrapX.Name = "cboWrapX";
            cboWrapX.Size = new Size(121, 21);
            cboWrapX.TabIndex = 5;
            // 
            // lblWrapY
            // 
            lblWrapY.AutoSize = true;
            lblWrapY.ForeColor = Color.White;
            lblWrapY.Location = new Point(12, 260);
            lblWrapY.Name = "lblWrapY";
            lblWrapY.Size = new Size(43, 13);
            lblWrapY.TabIndex = 8;
            lblWrapY.Text = Lang.GetText("WrapY");
            // 
            // cboWrapY
            // 
            cboWrapY.DropDownStyle = ComboBoxStyle.DropDownList;
            cboWrapY.FormattingEnabled = true;
            cboWrapY.Location = new Point(87, 257);
            cboWrapY.Name = "cboWrapY";
            cboWrapY.Size = new Size(121, 21);
            cboWrapY.TabIndex = 7;
            // 
            // lstTextures
            // 
            lstTextures.Dock = DockStyle.Fill;
            lstTextures.HideSelection = false;
            lstTextures.Location = new Point(130, 10);
            lstTextures.Name = "lstTextures";
            lstTextures.Size = new Size(425, 146);
            lstTextures.TabIndex = 0;
            lstTextures.UseCompatibleStateImageBehavior = false;
            lstTextures.SelectedIndexChanged += new System.EventHandler(lstTextures_SelectedIndexChanged);
            // 
            // lstCategories
            // 
            lstCategories.Dock = DockStyle.Left;
            lstCategories.FormattingEnabled = true;
            lstCategories.Location = new Point(10, 10);
            lstCategories.Name = "lstCategories";
            lstCategories.Size = new Size(120, 146);
            lstCategories.TabIndex = 9;
            lstCategories.SelectedIndexChanged += new System.EventHandler(lstCategories_SelectedIndexChanged);
            // 
            // lblScaleX
            // 
            lblScaleX.AutoSize = true;
            lblScaleX.ForeColor = Color.White;
            lblScaleX.Location = new Point(12, 287);
            lblScaleX.Name = "lblScaleX";
            lblScaleX.Size = new Size(42, 13);
            lblScaleX.TabIndex = 10;
            lblScaleX.Text = Lang.GetText("ScaleX");
            // 
            // txtScaleX
            // 
            txtScaleX.Location = new Point(87, 284);
            txtScaleX.Name = "txtScaleX";
            txtScaleX.Size = new Size(121, 22);
            txtScaleX.TabIndex = 11;
            txtScaleX.Text = "1";
            // 
            // txtScaleY
            // 
            txtScaleY.Location = new Point(87, 312);
            txtScaleY.Name = "txtScaleY";
            txtScaleY.Size = new Size(121, 22);
            txtScaleY.TabIndex = 13;
            txtScaleY.Text = "1";
            // 
            // lblScaleY
            // 
            lblScaleY.AutoSize = true;
            lblScaleY.ForeColor = Color.White;
            lblScaleY.Location = new Point(12, 315);
            lblScaleY.Name = "lblScaleY";
            lblScaleY.Size = new Size(41, 13);
            lblScaleY.TabIndex = 12;
            lblScaleY.Text = Lang.GetText("ScaleY");
            // 
            // pTop
            // 
            pTop.Controls.Add(lstTextures);
            pTop.Controls.Add(lstCategories);
            pTop.Dock = DockStyle.Top;
            pTop.Location = new Point(0, 0);
            pTop.Name = "pTop";
            pTop.Padding = new Padding(10);
            pTop.Size = new Size(565, 166);
            pTop.TabIndex = 14;
            // 
            // frmBitmap
            // 
            AcceptButton = cmdOK;
            AutoScaleDimensions = new SizeF(96.0f, 96.0f);
            AutoScaleMode = AutoScaleMode.Dpi;
            BackColor = Color.FromArgb(40, 81, 155);
            CancelButton = cmdCancel;
            ClientSize = new Size(565, 398);
            Controls.Add(pTop);
            Controls.Add(txtScaleY);
            Controls.Add(lblScaleY);
            Controls.Add(txtScaleX);
            Controls.Add(lblScaleX);
            Controls.Add(lblWrapY);
            Controls.Add(cboWrapY);
            Controls.Add(lblWrapX);
            Controls.Add(cboWrapX);
            Controls.Add(pBottom);
            Controls.Add(lblSizeMode);
            Controls.Add(cboSizeMode);
            Controls.Add(cmdBrowse);
            Controls.Add(txtSource);
            Font = new Font("Segoe UI", 8.25f, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "frmBitmap";
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterScreen;
            Text = Lang.GetText("Picture");
            pBottom.ResumeLayout(false);
            pTop.ResumeLayout(false);
            ResumeLayout(false);
            PerformLayout();
        }

        #endregion
        /// <summary>
        /// Full paths of the texture subfolders, shared by every instance and filled only alongside
        /// m_TextureList. Its order is the order of the items in lstCategories.
        /// </summary>
        private static List<string> m_TabList = new List<string>();
        /// <summary>
        /// Static thumbnail cache keyed by full file path. It stays null until the first load, and
        /// later instances reuse it, so the texture files are read once per process.
        /// </summary>
        private static ImageList m_TextureList;
        /// <summary>
        /// The "textures" folder under the application directory, recomputed on every load and
        /// combined with a category name to filter thumbnails.
        /// </summary>
        private static string m_BasePath;
        /// <summary>
        /// Raised by both Apply and OK, while the dialog is still open, so handlers can read the
        /// current field values.
        /// </summary>
        public event AppliedEventHandler Applied;

        public delegate void AppliedEventHandler(object sender, EventArgs e);

        /// <summary>
        /// Only the first selected item is used. Its Tag holds the full file path stored by
        /// lstCategories_SelectedIndexChanged.
        /// </summary>
        private void lstTextures_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            if (_lstTextures.SelectedItems.Count > 0)
            {
                ListViewItem item = _lstTextures.SelectedItems[0];
                if (item is null)
                {
                    return;
                }

                // This test must come before the path is written below. The combos are reset to
                // Stretch and Clamp only when no source was chosen yet; once txtSource holds a
                // path, later picks keep the user's settings.
                if (string.IsNullOrEmpty(_txtSource.Text))
                {
                    var sizeMode = GraphicsSizeMode.Stretch;
                    UIHelper.FillComboFromEnum2(_cboSizeMode, sizeMode, (int)sizeMode);
                    var wrapMode = GraphicsWrap.Clamp;
                    UIHelper.FillComboFromEnum2(cboWrapX, wrapMode, (int)wrapMode);
                    UIHelper.FillComboFromEnum2(cboWrapY, wrapMode, (int)wrapMode);
                }

                _txtSource.Text = Conversions.ToString(item.Tag);
            }
        }

        /// <summary>
        /// The cache is built only while m_TextureList is null, and the textures folder must exist
        /// for Directory.GetDirectories to succeed.
        /// </summary>
        private void frmBitmap_Load(object sender, System.EventArgs e)
        {
            ThemeManager.SetupForm(this);
            m_BasePath = Path.Combine(My.MyProject.Application.Info.DirectoryPath, "textures");
            if (m_TextureList is null)
            {
                m_TextureList = new ImageList();
                m_TextureList.ImageSize = new System.Drawing.Size(48, 48);
                m_TextureList.ColorDepth = ColorDepth.Depth24Bit;
                foreach (var dir in Directory.GetDirectories(m_BasePath))
                {
                    // The images of a folder are added before the folder joins m_TabList, so each
                    // category's thumbnails are already in the cache when it can be listed.
                    AddToList(dir);
                    m_TabList.Add(dir);
                }
            }

            // The image list must be attached before FillTabs. Selecting a category there fires
            // lstCategories_SelectedIndexChanged, which creates items by ImageKey.
            _lstTextures.LargeImageList = m_TextureList;
            FillTabs();
        }

        /// <summary>
        /// Lists each category by its last path segment and selects the one whose full path
        /// prefixes the current source. If several folders match, each match moves the selection,
        /// so the last one wins. For example, source "&lt;app&gt;\textures\Wood\oak.png" selects
        /// "Wood" for folder "&lt;app&gt;\textures\Wood". Setting SelectedIndex fires
        /// lstCategories_SelectedIndexChanged, which refills the thumbnails.
        /// </summary>
        private void FillTabs()
        {
            _lstCategories.Items.Clear();
            foreach (string baseDir in m_TabList)
            {
                _lstCategories.Items.Add(Path.GetFileName(baseDir));
                if (_txtSource.Text.StartsWith(baseDir))
                {
                    // Found
                    _lstCategories.SelectedIndex = _lstCategories.Items.Count - 1;
                }
            }

            // nothing selected -> select first item
            if (_lstCategories.Items.Count > 0 && _lstCategories.SelectedIndex == -1)
            {
                // Reached when the source is empty or lies outside every texture folder. With no
                // folders at all, nothing is selected and the list view stays empty.
                _lstCategories.SelectedIndex = 0;
            }
        }

        /// <summary>
        /// Each image is stored under its full file path. That key is what
        /// lstCategories_SelectedIndexChanged prefix-matches and uses as ImageKey. The ImageList
        /// renders the images at 48x48.
        /// </summary>
        private void AddToList(string szDir)
        {
            foreach (string tF in Directory.GetFiles(szDir))
                m_TextureList.Images.Add(tF, Image.FromFile(tF));
        }

        /// <summary>
        /// Applied is raised before DialogResult is set, because setting DialogResult closes the
        /// modal form.
        /// </summary>
        private void cmdOK_Click(object sender, EventArgs e)
        {
            Applied?.Invoke(this, EventArgs.Empty);
            DialogResult = DialogResult.OK;
        }

        private void cmdCancel_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
        }

        /// <summary>
        /// An empty or null result from the picker leaves the current path unchanged.
        /// </summary>
        private void cmdBrowse_Click(object sender, EventArgs e)
        {
            string szFile = UIGraphicsHelper.BrowseBitmap(_txtSource.Text);
            if (string.IsNullOrEmpty(szFile) == false)
            {
                _txtSource.Text = szFile;
            }
        }

        /// <summary>
        /// Rebuilds the thumbnail list for the selected category from the cached keys rather than
        /// from disk. For category "Wood", basePath is "&lt;app&gt;\textures\Wood", and key
        /// "&lt;app&gt;\textures\Wood\oak.png" appears as "oak".
        /// </summary>
        private void lstCategories_SelectedIndexChanged(object sender, EventArgs e)
        {
            string category = Conversions.ToString(_lstCategories.SelectedItem);
            string basePath = Path.Combine(m_BasePath, category);
            // BeginUpdate and EndUpdate batch the clear and the adds into one redraw.
            _lstTextures.BeginUpdate();
            _lstTextures.Items.Clear();
            foreach (string tF in m_TextureList.Images.Keys)
            {
                if (tF.StartsWith(basePath))
                {
                    var textureItem = _lstTextures.Items.Add(Path.GetFileNameWithoutExtension(tF));
                    textureItem.Tag = tF;
                    textureItem.ImageKey = tF;
                    // CompareString with false as its third argument is a case-sensitive
                    // comparison. An exact match reselects the current texture, which fires
                    // lstTextures_SelectedIndexChanged and writes the same path back into
                    // txtSource.
                    if (Operators.CompareString(_txtSource.Text, tF, false) == 0)
                        _lstTextures.SelectedIndices.Add(textureItem.Index);
                }
            }

            _lstTextures.EndUpdate();
        }

        /// <summary>
        /// Lets handlers apply the current values while the dialog stays open.
        /// </summary>
        private void cmdApply_Click(object sender, EventArgs e)
        {
            Applied?.Invoke(this, EventArgs.Empty);
        }
    }
}
