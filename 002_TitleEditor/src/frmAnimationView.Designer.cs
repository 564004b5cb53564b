using System.ComponentModel;
using System.Drawing;
using Microsoft.VisualBasic.CompilerServices;
using System.Windows.Forms;
using System;
using GraphicsEngine;
using GraphicsUI;

namespace TitleEditor
{
    [Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public partial class frmAnimationView : System.Windows.Forms.Form
    {

        // Form overrides dispose to clean up the component list.
        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components != null)
                    components.Dispose();
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        // Required by the Windows Form Designer
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.ListView _lstAnimations;
        private System.Windows.Forms.ColumnHeader _ColumnHeader1;
        private System.Windows.Forms.ColumnHeader _ColumnHeader2;
        private System.Windows.Forms.ColumnHeader _ColumnHeader3;
        private System.Windows.Forms.ColumnHeader _ColumnHeader4;
        private System.Windows.Forms.ColumnHeader _ColumnHeader5;
        private System.Windows.Forms.ColumnHeader _ColumnHeader6;
        private System.Windows.Forms.ColumnHeader _ColumnHeader7;
        private System.Windows.Forms.ColumnHeader _ColumnHeader8;

        internal virtual System.Windows.Forms.ListView lstAnimations
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get { return _lstAnimations; }
            [System.Diagnostics.DebuggerNonUserCode()]
            set { _lstAnimations = value; }
        }

        internal virtual System.Windows.Forms.ColumnHeader ColumnHeader1
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get { return _ColumnHeader1; }
            [System.Diagnostics.DebuggerNonUserCode()]
            set { _ColumnHeader1 = value; }
        }

        internal virtual System.Windows.Forms.ColumnHeader ColumnHeader2
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get { return _ColumnHeader2; }
            [System.Diagnostics.DebuggerNonUserCode()]
            set { _ColumnHeader2 = value; }
        }

        internal virtual System.Windows.Forms.ColumnHeader ColumnHeader3
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get { return _ColumnHeader3; }
            [System.Diagnostics.DebuggerNonUserCode()]
            set { _ColumnHeader3 = value; }
        }

        internal virtual System.Windows.Forms.ColumnHeader ColumnHeader5
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get { return _ColumnHeader5; }
            [System.Diagnostics.DebuggerNonUserCode()]
            set { _ColumnHeader5 = value; }
        }

        internal virtual System.Windows.Forms.ColumnHeader ColumnHeader6
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get { return _ColumnHeader6; }
            [System.Diagnostics.DebuggerNonUserCode()]
            set { _ColumnHeader6 = value; }
        }

        internal virtual System.Windows.Forms.ColumnHeader ColumnHeader4
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get { return _ColumnHeader4; }
            [System.Diagnostics.DebuggerNonUserCode()]
            set { _ColumnHeader4 = value; }
        }

        internal virtual System.Windows.Forms.ColumnHeader ColumnHeader7
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get { return _ColumnHeader7; }
            [System.Diagnostics.DebuggerNonUserCode()]
            set { _ColumnHeader7 = value; }
        }

        internal virtual System.Windows.Forms.ColumnHeader ColumnHeader8
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get { return _ColumnHeader8; }
            [System.Diagnostics.DebuggerNonUserCode()]
            set { _ColumnHeader8 = value; }
        }

        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            lstAnimations = new ListView();
            ColumnHeader1 = new ColumnHeader();
            ColumnHeader2 = new ColumnHeader();
            ColumnHeader3 = new ColumnHeader();
            ColumnHeader5 = new ColumnHeader();
            ColumnHeader6 = new ColumnHeader();
            ColumnHeader4 = new ColumnHeader();
            ColumnHeader7 = new ColumnHeader();
            ColumnHeader8 = new ColumnHeader();
            SuspendLayout();
            // 
            // lstAnimations
            // 
            lstAnimations.Columns.AddRange(new ColumnHeader[] { ColumnHeader1, ColumnHeader2, ColumnHeader3, ColumnHeader5, ColumnHeader6, ColumnHeader4, ColumnHeader7, ColumnHeader8 });
            lstAnimations.FullRowSelect = true;
            lstAnimations.GridLines = true;
            lstAnimations.HideSelection = false;
            lstAnimations.Location = new Point(12, 12);
            lstAnimations.Name = "lstAnimations";
            lstAnimations.Size = new Size(846, 344);
            lstAnimations.TabIndex = 0;
            lstAnimations.UseCompatibleStateImageBehavior = false;
            lstAnimations.View = View.Details;
            // 
            // ColumnHeader1
            // 
            ColumnHeader1.Text = Lang.GetText("Object", "");
            ColumnHeader1.Width = 120;
            // 
            // ColumnHeader2
            // 
            ColumnHeader2.Text = Lang.GetText("Storyboard", "");
            ColumnHeader2.Width = 200;
            // 
            // ColumnHeader3
            // 
            ColumnHeader3.Text = Lang.GetText("Animation", "");
            ColumnHeader3.Width = 130;
            // 
            // ColumnHeader5
            // 
            ColumnHeader5.Text = Lang.GetText("Delay", "");
            // 
            // ColumnHeader6
            // 
            ColumnHeader6.Text = Lang.GetText("Duration", "");
            // 
            // ColumnHeader4
            // 
            ColumnHeader4.Text = Lang.GetText("Style", "");
            ColumnHeader4.Width = 100;
            // 
            // ColumnHeader7
            // 
            ColumnHeader7.Text = Lang.GetText("Direction", "");
            ColumnHeader7.Width = 70;
            // 
            // ColumnHeader8
            // 
            ColumnHeader8.Text = "";
            // 
            // frmAnimationView
            // 
            AutoScaleDimensions = new SizeF(6.0f, 13.0f);
            AutoScaleMode = AutoScaleMode.Font;
            BackColor = Color.FromArgb(40, 81, 155);
            ClientSize = new Size(866, 368);
            Controls.Add(lstAnimations);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "frmAnimationView";
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterScreen;
            Text = Lang.GetText("ViewAllAnimations", "");
            ResumeLayout(false);
        }
    }
}
