using System;
using C1.Win.C1Ribbon;

namespace TitleEditor
{
    /// <summary>
    /// Gives an editable ribbon combo box a Value, the text last chosen or committed, and raises
    /// ValueChanged once when the user changes it. Setting Value raises nothing.
    /// </summary>
    public class RibbonComboWrapper
    {
        private RibbonComboBox m_ComboBox;
        private string m_Value;

        public RibbonComboWrapper(RibbonComboBox c)
        {
            m_ComboBox = c;
            m_Value = c.Text;
            c.SelectedIndexChanged += ComboBox_Changed;
            c.ChangeCommitted += ComboBox_Changed;
        }

        public event ValueChangedEventHandler ValueChanged;
        public delegate void ValueChangedEventHandler(object sender, EventArgs e);

        public RibbonComboBox ComboBox
        {
            get
            {
                return m_ComboBox;
            }
        }

        public string Value
        {
            get
            {
                return m_ComboBox.Text;
            }

            set
            {
                m_Value = value;
                m_ComboBox.Text = value;
            }
        }

        /// <summary>
        /// A pick and a commit of the same text count once, so a choice is not applied twice.
        /// </summary>
        private void ComboBox_Changed(object sender, EventArgs e)
        {
            if (m_ComboBox.Text != m_Value)
            {
                m_Value = m_ComboBox.Text;
                ValueChanged?.Invoke(this, EventArgs.Empty);
            }
        }
    }
}
