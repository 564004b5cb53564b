/*
 * A labelled slider and a text box that mirror each other's value. m_Updating marks writes the
 * control makes itself, so the two change handlers do not set each other off in a loop.
 * BeginChange is raised when the slider is pressed, or when typed text would move it. ValueChanged
 * is raised after the slider moves through user input. Setting Value in code raises neither event.
 */
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace TitleEditor
{
    [DesignerGenerated()]
    public class UITrackTextBar : UserControl
    {
        // UserControl overrides dispose to clean up the component list.
        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            // The finally makes sure base.Dispose runs even if disposing the components throws.
            try
            {
                if (disposing && components is not null)
                {
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        // Required by the Windows Form Designer
        private IContainer components;

        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            lblTitle = new Label();
            tbValue = new TrackBar();
            pRight = new Panel();
            txtValue = new TextBox();
            ((ISupportInitialize)tbValue).BeginInit();
            pRight.SuspendLayout();
            this.SuspendLayout();
            // 
            // lblTitle
            // 
            lblTitle.AutoSize = true;
            lblTitle.Dock = DockStyle.Left;
            lblTitle.Location = new Point(0, 0);
            lblTitle.Name = "lblTitle";
            lblTitle.Size = new Size(34, 13);
            lblTitle.TabIndex = 0;
            lblTitle.Text = Lang.GetText("Alpha", "");
            lblTitle.TextAlign = ContentAlignment.MiddleLeft;
            // 
            // tbValue
            // 
            tbValue.Dock = DockStyle.Fill;
            tbValue.Location = new Point(34, 0);
            tbValue.Maximum = 100;
            tbValue.Name = "tbValue";
            tbValue.Size = new Size(118, 28);
            tbValue.TabIndex = 1;
            tbValue.TickFrequency = 10;
            // 
            // pRight
            // 
            pRight.Controls.Add(txtValue);
            pRight.Dock = DockStyle.Right;
            pRight.Location = new Point(152, 0);
            pRight.Name = "pRight";
            pRight.Size = new Size(36, 28);
            pRight.TabIndex = 3;
            // 
            // txtValue
            // 
            txtValue.Location = new Point(2, 4);
            txtValue.Name = "txtValue";
            txtValue.Size = new Size(32, 20);
            txtValue.TabIndex = 3;
            txtValue.Text = "0";
            // 
            // UITrackTextBar
            // 
            AutoScaleDimensions = new SizeF(96F, 96F);
            AutoScaleMode = AutoScaleMode.Dpi;
            Controls.Add(tbValue);
            Controls.Add(pRight);
            Controls.Add(lblTitle);
            this.Name = "UITrackTextBar";
            this.Size = new Size(188, 28);
            ((ISupportInitialize)tbValue).EndInit();
            pRight.ResumeLayout(false);
            pRight.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        internal virtual Label lblTitle { get; set; }

        [AccessedThroughProperty("tbValue")]
        private TrackBar _tbValue;

        /// <summary>
        /// The setter moves both handlers from the old slider to the new one. That is how the
        /// assignment in InitializeComponent wires up the events.
        /// </summary>
        internal virtual TrackBar tbValue
        {
            get
            {
                return _tbValue;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler valueChangedHandler = tbValue_ValueChanged;
                MouseEventHandler mouseDownHandler = tbValue_MouseDown;
                var tbValueVB = _tbValue;
                if (tbValueVB is not null)
                {
                    tbValueVB.ValueChanged -= valueChangedHandler;
                    tbValueVB.MouseDown -= mouseDownHandler;
                }

                _tbValue = value;
                tbValueVB = _tbValue;
                if (tbValueVB is not null)
                {
                    tbValueVB.ValueChanged += valueChangedHandler;
                    tbValueVB.MouseDown += mouseDownHandler;
                }
            }
        }

        internal virtual Panel pRight { get; set; }

        [AccessedThroughProperty("txtValue")]
        private TextBox _txtValue;

        /// <summary>
        /// This setter rewires TextChanged in the same way as the tbValue setter.
        /// </summary>
        internal virtual TextBox txtValue
        {
            get
            {
                return _txtValue;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler textChangedHandler = txtValue_TextChanged;
                var txtValueVB = _txtValue;
                if (txtValueVB is not null)
                {
                    txtValueVB.TextChanged -= textChangedHandler;
                }

                _txtValue = value;
                txtValueVB = _txtValue;
                if (txtValueVB is not null)
                {
                    txtValueVB.TextChanged += textChangedHandler;
                }
            }
        }

        /// <summary>
        /// Is true while this control writes to the slider or the text box itself, so the handlers
        /// skip those writes.
        /// </summary>
        private bool m_Updating;
        /// <summary>
        /// Label returns this stored text, not lblTitle.Text.
        /// </summary>
        private string m_Label;

        public UITrackTextBar()
        {
            m_Updating = false;
            // This is set before InitializeComponent, because lblTitle does not exist yet and the
            // Label setter could not be used.
            m_Label = Lang.GetText("Alpha", "");
            InitializeComponent();
        }

        public event ValueChangedEventHandler ValueChanged;
        public delegate void ValueChangedEventHandler(object sender, EventArgs e);
        public event BeginChangeEventHandler BeginChange;
        public delegate void BeginChangeEventHandler(object sender, EventArgs e);
        protected void OnValueChanged()
        {
            // The delegate is copied first, so an unsubscribe between the check and the call
            // cannot leave it null.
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

        public int Minimum
        {
            get
            {
                return tbValue.Minimum;
            }

            set
            {
                tbValue.Minimum = value;
            }
        }

        public int Maximum
        {
            get
            {
                return tbValue.Maximum;
            }

            set
            {
                tbValue.Maximum = value;
            }
        }

        public string Label
        {
            get
            {
                return m_Label;
            }

            set
            {
                m_Label = value;
                lblTitle.Text = value;
            }
        }

        public int Value
        {
            get
            {
                return tbValue.Value;
            }

            set
            {
                // The value is clamped first because TrackBar.Value throws outside
                // Minimum..Maximum. For example, -5 with Minimum 0 becomes 0, and the text shows
                // "0".
                if (value < tbValue.Minimum)
                    value = tbValue.Minimum;
                if (value > tbValue.Maximum)
                    value = tbValue.Maximum;
                // Because the flag is set, tbValue_ValueChanged skips its work, so no ValueChanged
                // is raised for a set made in code.
                m_Updating = true;
                tbValue.Value = value;
                txtValue.Text = Conversions.ToString(value);
                m_Updating = false;
            }
        }

        private void txtValue_TextChanged(object sender, EventArgs e)
        {
            if (!m_Updating)
            {
                int value = 0;
                // Text that does not parse as an integer leaves the slider where it is.
                if (int.TryParse(txtValue.Text, out value))
                {
                    if (value < tbValue.Minimum)
                        value = tbValue.Minimum;
                    if (value > tbValue.Maximum)
                        value = tbValue.Maximum;
                    // A typed value is a change of its own, as a drag of the slider is.
                    if (value != tbValue.Value)
                        OnBeginChange();
                    // When this moves the slider, tbValue_ValueChanged rewrites the text to the
                    // clamped value and raises ValueChanged. For example, with Maximum 100, typing
                    // "250" sets the slider to 100 and the text to "100".
                    tbValue.Value = value;
                }
            }
        }

        private void tbValue_ValueChanged(object sender, EventArgs e)
        {
            if (!m_Updating)
            {
                // Setting the flag stops the text write below from going back into
                // txtValue_TextChanged.
                m_Updating = true;
                txtValue.Text = tbValue.Value.ToString();
                OnValueChanged();
                m_Updating = false;
            }
        }

        private void tbValue_MouseDown(object sender, MouseEventArgs e)
        {
            // Each press on the slider raises BeginChange before the value changes.
            OnBeginChange();
        }
    }
}
