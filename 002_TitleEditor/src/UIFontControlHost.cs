/*
 * Lists the fonts of a font display list by display name and, when clicked, opens a font selector
 * form just below itself; the form reports the chosen index back through a callback. The host
 * wraps a new combo box for use in a ribbon. Init must run before a click or a lookup, since both
 * use the stored list.
 */
using System;
using System.ComponentModel;
using Microsoft.Win32;
using System.Threading;
using System.Drawing;

using System.Windows.Forms;

namespace TitleEditor
{
    public class UIFontComboBox : UICustomComboBox
    {
        private GraphicsEngine.GraphicsFontDisplayList m_FontList = null;
        private frmFontSelector m_Form = null;
        private GraphicsEngine.GraphicsFontBase[] m_Fonts = new GraphicsEngine.GraphicsFontBase[] { };

        public UIFontComboBox()
        {

        }

        public void Init(GraphicsEngine.GraphicsFontDisplayList fontList)
        {
            m_FontList = fontList;

            // Batches the refill so the list redraws once; with no fonts, selecting index 0
            // throws.
            this.BeginUpdate();
            { 
                //Clear items
                this.Items.Clear();

                //Get fonts
                m_Fonts = m_FontList.Fonts;

                //Add to combo box
                for (int i = 0; i <= m_Fonts.Length - 1; i++)
                {
                    this.Items.Add(m_Fonts[i].DisplayName);
                }

                //Select first font
                this.SelectedIndex = 0;
            }
            this.EndUpdate();      
        }

        public GraphicsEngine.GraphicsFontBase GetSelectedFont()
        {
            // Looks the font up by the shown text, so it depends on display names matching entries
            // in the cached array.
            return GraphicsEngine.GraphicsFontBase.GetFontByDisplayName(this.Text, m_Fonts);
        }

        private void OnCompleted(object state)
        {
            // The state is the index the form chose.
            this.SelectedIndex = Convert.ToInt32(state);
        }

        protected override void OnClick(EventArgs e)
        {
            // A live form is reused, and its fields are only set when it is first made.
            if(m_Form == null || m_Form.IsDisposed)
            {
                m_Form = new frmFontSelector();
                m_Form.m_FontRenderer = m_FontList;
                m_Form.m_SelectedIndex = this.SelectedIndex;
                m_Form.m_Callback = new ParameterizedThreadStart(OnCompleted);
            }

            Point p = this.PointToScreen(Point.Empty);

            // Moves the form's top edge from the control's top-left corner to its bottom edge.
            p.Y += this.Height;

            m_Form.StartPosition = FormStartPosition.Manual;
            m_Form.Location = p;

            m_Form.Show();
        }
    }

    public class UIFontControlHost : C1.Win.C1Ribbon.RibbonControlHost
    {
        public UIFontControlHost() : base(new UIFontComboBox())
        {

        }
    }
}
