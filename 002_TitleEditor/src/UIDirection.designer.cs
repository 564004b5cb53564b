namespace TitleEditor
{
    using Microsoft.VisualBasic.CompilerServices;
    using System;
    using System.ComponentModel;
    using System.Diagnostics;
    using System.Drawing;
    using System.Windows.Forms;
    using System.Runtime.CompilerServices;

    [DesignerGenerated()]
    public partial class UIDirection : UserControl
    {
        // Methods
        public UIDirection()
        {
            this.InitializeComponent();
        }

        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && (this.components != null))
                {
                    this.components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        private void InitializeComponent()
        {
            this.cmdTop = new System.Windows.Forms.Button();
            this.cmdTopLeft = new System.Windows.Forms.Button();
            this.cmdTopRight = new System.Windows.Forms.Button();
            this.cmdBottomRight = new System.Windows.Forms.Button();
            this.cmdBottomLeft = new System.Windows.Forms.Button();
            this.cmdBottom = new System.Windows.Forms.Button();
            this.cmdRight = new System.Windows.Forms.Button();
            this.cmdLeft = new System.Windows.Forms.Button();
            this.cmdCenter = new System.Windows.Forms.Button();
            this.SuspendLayout();
            //
            //cmdTop
            //
            this.cmdTop.Font = new System.Drawing.Font("Wingdings", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, Convert.ToByte(2));
            this.cmdTop.ForeColor = System.Drawing.Color.Gray;
            this.cmdTop.Location = new System.Drawing.Point(30, -1);
            this.cmdTop.Name = "cmdTop";
            this.cmdTop.Size = new System.Drawing.Size(25, 25);
            this.cmdTop.TabIndex = 0;
            this.cmdTop.Text = "ê";
            this.cmdTop.UseVisualStyleBackColor = true;
            //
            //cmdTopLeft
            //
            this.cmdTopLeft.Font = new System.Drawing.Font("Wingdings", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, Convert.ToByte(2));
            this.cmdTopLeft.ForeColor = System.Drawing.Color.Gray;
            this.cmdTopLeft.Location = new System.Drawing.Point(3, -1);
            this.cmdTopLeft.Name = "cmdTopLeft";
            this.cmdTopLeft.Size = new System.Drawing.Size(25, 25);
            this.cmdTopLeft.TabIndex = 1;
            this.cmdTopLeft.Text = "î";
            this.cmdTopLeft.UseVisualStyleBackColor = true;
            //
            //cmdTopRight
            //
            this.cmdTopRight.Font = new System.Drawing.Font("Wingdings", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, Convert.ToByte(2));
            this.cmdTopRight.ForeColor = System.Drawing.Color.Gray;
            this.cmdTopRight.Location = new System.Drawing.Point(57, -1);
            this.cmdTopRight.Name = "cmdTopRight";
            this.cmdTopRight.Size = new System.Drawing.Size(25, 25);
            this.cmdTopRight.TabIndex = 2;
            this.cmdTopRight.Text = "í";
            this.cmdTopRight.UseVisualStyleBackColor = true;
            //
            //cmdBottomRight
            //
            this.cmdBottomRight.Font = new System.Drawing.Font("Wingdings", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, Convert.ToByte(2));
            this.cmdBottomRight.ForeColor = System.Drawing.Color.Gray;
            this.cmdBottomRight.Location = new System.Drawing.Point(57, 47);
            this.cmdBottomRight.Name = "cmdBottomRight";
            this.cmdBottomRight.Size = new System.Drawing.Size(25, 25);
            this.cmdBottomRight.TabIndex = 5;
            this.cmdBottomRight.Text = "ë";
            this.cmdBottomRight.UseVisualStyleBackColor = true;
            //
            //cmdBottomLeft
            //
            this.cmdBottomLeft.Font = new System.Drawing.Font("Wingdings", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, Convert.ToByte(2));
            this.cmdBottomLeft.ForeColor = System.Drawing.Color.Gray;
            this.cmdBottomLeft.Location = new System.Drawing.Point(3, 47);
            this.cmdBottomLeft.Name = "cmdBottomLeft";
            this.cmdBottomLeft.Size = new System.Drawing.Size(25, 25);
            this.cmdBottomLeft.TabIndex = 4;
            this.cmdBottomLeft.Text = "ì";
            this.cmdBottomLeft.UseVisualStyleBackColor = true;
            //
            //cmdBottom
            //
            this.cmdBottom.Font = new System.Drawing.Font("Wingdings", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, Convert.ToByte(2));
            this.cmdBottom.ForeColor = System.Drawing.Color.Gray;
            this.cmdBottom.Location = new System.Drawing.Point(30, 47);
            this.cmdBottom.Name = "cmdBottom";
            this.cmdBottom.Size = new System.Drawing.Size(25, 25);
            this.cmdBottom.TabIndex = 3;
            this.cmdBottom.Text = "é";
            this.cmdBottom.UseVisualStyleBackColor = true;
            //
            //cmdRight
            //
            this.cmdRight.Font = new System.Drawing.Font("Wingdings", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, Convert.ToByte(2));
            this.cmdRight.ForeColor = System.Drawing.Color.Gray;
            this.cmdRight.Location = new System.Drawing.Point(57, 23);
            this.cmdRight.Name = "cmdRight";
            this.cmdRight.Size = new System.Drawing.Size(25, 25);
            this.cmdRight.TabIndex = 7;
            this.cmdRight.Text = "ç";
            this.cmdRight.UseVisualStyleBackColor = true;
            //
            //cmdLeft
            //
            this.cmdLeft.Font = new System.Drawing.Font("Wingdings", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, Convert.ToByte(2));
            this.cmdLeft.ForeColor = System.Drawing.Color.Gray;
            this.cmdLeft.Location = new System.Drawing.Point(3, 23);
            this.cmdLeft.Name = "cmdLeft";
            this.cmdLeft.Size = new System.Drawing.Size(25, 25);
            this.cmdLeft.TabIndex = 6;
            this.cmdLeft.Text = "è";
            this.cmdLeft.UseVisualStyleBackColor = true;
            //
            //cmdCenter
            //
            this.cmdCenter.Font = new System.Drawing.Font("Wingdings", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, Convert.ToByte(2));
            this.cmdCenter.ForeColor = System.Drawing.Color.Gray;
            this.cmdCenter.Location = new System.Drawing.Point(30, 23);
            this.cmdCenter.Name = "cmdCenter";
            this.cmdCenter.Size = new System.Drawing.Size(25, 25);
            this.cmdCenter.TabIndex = 8;
            this.cmdCenter.Text = "l";
            this.cmdCenter.UseVisualStyleBackColor = true;
            //
            //UIDirection
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(96.0F, 96.0F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.Controls.Add(this.cmdCenter);
            this.Controls.Add(this.cmdRight);
            this.Controls.Add(this.cmdLeft);
            this.Controls.Add(this.cmdBottomRight);
            this.Controls.Add(this.cmdBottomLeft);
            this.Controls.Add(this.cmdBottom);
            this.Controls.Add(this.cmdTopRight);
            this.Controls.Add(this.cmdTopLeft);
            this.Controls.Add(this.cmdTop);
            this.Name = "UIDirection";
            this.Size = new System.Drawing.Size(86, 77);
            this.ResumeLayout(false);

        }
        private IContainer components;
        private Button _cmdTop;

        internal virtual Button cmdTop
        {
            get
            {
                return this._cmdTop;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler clickHandler = new EventHandler(this.cmdTop_Click);
                if (this._cmdTop != null)
                {
                    this._cmdTop.Click -= clickHandler;
                }
                this._cmdTop = value;
                if (this._cmdTop != null)
                {
                    this._cmdTop.Click += clickHandler;
                }
            }
        }


        private Button _cmdTopLeft;

        internal virtual Button cmdTopLeft
        {
            get
            {
                return this._cmdTopLeft;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler clickHandler = new EventHandler(this.cmdTopLeft_Click);
                if (this._cmdTopLeft != null)
                {
                    this._cmdTopLeft.Click -= clickHandler;
                }
                this._cmdTopLeft = value;
                if (this._cmdTopLeft != null)
                {
                    this._cmdTopLeft.Click += clickHandler;
                }
            }
        }

        private Button _cmdTopRight;

        internal virtual Button cmdTopRight
        {
            get
            {
                return this._cmdTopRight;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler clickHandler = new EventHandler(this.cmdTopRight_Click);
                if (this._cmdTopRight != null)
                {
                    this._cmdTopRight.Click -= clickHandler;
                }
                this._cmdTopRight = value;
                if (this._cmdTopRight != null)
                {
                    this._cmdTopRight.Click += clickHandler;
                }
            }
        }

        private Button _cmdBottomRight;

        internal virtual Button cmdBottomRight
        {
            get
            {
                return this._cmdBottomRight;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler clickHandler = new EventHandler(this.cmdBottomRight_Click);
                if (this._cmdBottomRight != null)
                {
                    this._cmdBottomRight.Click -= clickHandler;
                }
                this._cmdBottomRight = value;
                if (this._cmdBottomRight != null)
                {
                    this._cmdBottomRight.Click += clickHandler;
                }
            }
        }

        private Button _cmdBottomLeft;

        internal virtual Button cmdBottomLeft
        {
            get
            {
                return this._cmdBottomLeft;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler clickHandler = new EventHandler(this.cmdBottomLeft_Click);
                if (this._cmdBottomLeft != null)
                {
                    this._cmdBottomLeft.Click -= clickHandler;
                }
                this._cmdBottomLeft = value;
                if (this._cmdBottomLeft != null)
                {
                    this._cmdBottomLeft.Click += clickHandler;
                }
            }
        }

        private Button _cmdBottom;

        internal virtual Button cmdBottom
        {
            get
            {
                return this._cmdBottom;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler clickHandler = new EventHandler(this.cmdBottom_Click);
                if (this._cmdBottom != null)
                {
                    this._cmdBottom.Click -= clickHandler;
                }
                this._cmdBottom = value;
                if (this._cmdBottom != null)
                {
                    this._cmdBottom.Click += clickHandler;
                }
            }
        }

        private Button _cmdRight;

        internal virtual Button cmdRight
        {
            get
            {
                return this._cmdRight;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler clickHandler = new EventHandler(this.cmdRight_Click);
                if (this._cmdRight != null)
                {
                    this._cmdRight.Click -= clickHandler;
                }
                this._cmdRight = value;
                if (this._cmdRight != null)
                {
                    this._cmdRight.Click += clickHandler;
                }
            }
        }

        private Button _cmdLeft;

        internal virtual Button cmdLeft
        {
            get
            {
                return this._cmdLeft;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler clickHandler = new EventHandler(this.cmdLeft_Click);
                if (this._cmdLeft != null)
                {
                    this._cmdLeft.Click -= clickHandler;
                }
                this._cmdLeft = value;
                if (this._cmdLeft != null)
                {
                    this._cmdLeft.Click += clickHandler;
                }
            }
        }

        private Button _cmdCenter;

        internal virtual Button cmdCenter
        {
            get
            {
                return this._cmdCenter;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler clickHandler = new EventHandler(this.cmdCenter_Click);
                if (this._cmdCenter != null)
                {
                    this._cmdCenter.Click -= clickHandler;
                }
                this._cmdCenter = value;
                if (this._cmdCenter != null)
                {
                    this._cmdCenter.Click += clickHandler;
                }
            }
        }
    }

 
}
