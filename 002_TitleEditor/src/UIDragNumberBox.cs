using System;
using System.Drawing;
using System.Windows.Forms;

namespace TitleEditor
{
    /// <summary>
    /// A number box with a caption to drag: dragging the caption sideways changes the value by 1
    /// per pixel (0.1 with Shift), and a number can be typed. BeginChange comes once before each
    /// drag or typing run, ValueChanged after every change.
    /// </summary>
    public class UIDragNumberBox : UserControl
    {
        private Label lblTitle;
        private TextBox txtValue;

        /// <summary>
        /// Set while the text is written from Value, so its TextChanged is not taken as typing.
        /// </summary>
        private bool m_Updating;
        // Set once BeginChange was raised for the current typing run.
        private bool m_Editing;
        private bool m_Dragging;
        private int m_DragX;
        private float m_DragStart;
        private float m_Minimum = float.MinValue;
        // The last value set and the text shown for it, so an untouched box gives back the exact
        // value and not its rounded text.
        private float m_Value;
        private string m_Text = "0";

        public UIDragNumberBox()
        {
            lblTitle = new Label { Dock = DockStyle.Left, AutoSize = true, TextAlign = ContentAlignment.MiddleLeft, Cursor = Cursors.SizeWE };
            txtValue = new TextBox { Dock = DockStyle.Fill, Text = m_Text };
            lblTitle.MouseDown += lblTitle_MouseDown;
            lblTitle.MouseMove += lblTitle_MouseMove;
            lblTitle.MouseUp += (s, e) => m_Dragging = false;
            txtValue.TextChanged += txtValue_TextChanged;
            txtValue.Enter += (s, e) => m_Editing = false;
            txtValue.Leave += txtValue_Leave;
            Controls.Add(txtValue);
            Controls.Add(lblTitle);
            Size = new Size(80, txtValue.Height);
        }

        public event ValueChangedEventHandler ValueChanged;
        public delegate void ValueChangedEventHandler(object sender, EventArgs e);
        public event BeginChangeEventHandler BeginChange;
        public delegate void BeginChangeEventHandler(object sender, EventArgs e);
        protected void OnValueChanged()
        {
            ValueChangedEventHandler f = ValueChanged;
            if (f is not null)
                f.Invoke(this, EventArgs.Empty);
        }
        protected void OnBeginChange()
        {
            BeginChangeEventHandler f = BeginChange;
            if (f is not null)
                f.Invoke(this, EventArgs.Empty);
        }

        /// <summary>
        /// The size set (e.g. the ribbon's Width), not one fitted to the caption alone.
        /// </summary>
        public override Size GetPreferredSize(Size proposedSize)
        {
            return Size;
        }

        /// <summary>
        /// The caption beside the box, which is also the drag handle.
        /// </summary>
        public override string Text
        {
            // The base constructor may reach here before the label exists.
            get
            {
                return lblTitle is null ? base.Text : lblTitle.Text;
            }

            set
            {
                if (lblTitle is null)
                    base.Text = value;
                else
                    lblTitle.Text = value;
            }
        }

        /// <summary>
        /// Values below it are taken as the minimum; the text is corrected when the box is left.
        /// </summary>
        public float Minimum
        {
            get
            {
                return m_Minimum;
            }

            set
            {
                m_Minimum = value;
            }
        }

        /// <summary>
        /// False while the text is not a number, e.g. empty or "-".
        /// </summary>
        public bool IsValueValid
        {
            get
            {
                float v;
                return float.TryParse(txtValue.Text, out v);
            }
        }

        /// <summary>
        /// Setting it raises no event. A box that already shows the value (e.g. "1." while 1 is
        /// being typed) is left as it is, so a refresh does not disturb the typing.
        /// </summary>
        public float Value
        {
            get
            {
                float v;
                if (txtValue.Text == m_Text)
                    return m_Value;
                float.TryParse(txtValue.Text, out v);
                return Math.Max(v, m_Minimum);
            }

            set
            {
                if (!(IsValueValid && Value == value))
                    SetText(value);
            }
        }

        private void SetText(float value)
        {
            m_Updating = true;
            m_Value = value;
            m_Text = value.ToString("0.###");
            txtValue.Text = m_Text;
            m_Updating = false;
        }

        private void txtValue_TextChanged(object sender, EventArgs e)
        {
            if (!m_Updating)
            {
                if (!m_Editing)
                {
                    m_Editing = true;
                    OnBeginChange();
                }
                OnValueChanged();
            }
        }

        private void txtValue_Leave(object sender, EventArgs e)
        {
            // Shows the value as it was taken, e.g. the minimum for a smaller number.
            if (IsValueValid)
                SetText(Value);
        }

        private void lblTitle_MouseDown(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Left)
            {
                m_Dragging = true;
                m_Editing = false;
                m_DragX = e.X;
                m_DragStart = IsValueValid ? Value : Math.Max(0f, m_Minimum);
                OnBeginChange();
            }
        }

        private void lblTitle_MouseMove(object sender, MouseEventArgs e)
        {
            if (m_Dragging)
            {
                float step = (ModifierKeys & Keys.Shift) == Keys.Shift ? 0.1f : 1f;
                float v = Math.Max(m_DragStart + (e.X - m_DragX) * step, m_Minimum);
                if (v != Value)
                {
                    SetText(v);
                    OnValueChanged();
                }
            }
        }
    }
}
