using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace TitleEditor
{
	[DesignerGenerated]
	public class frmGradient : Form
	{
		private bool m_Applied;
		public event AppliedEventHandler Applied;

		[DebuggerNonUserCode]
		protected override void Dispose(bool disposing)
		{
			try
			{
				if (disposing && components != null)
				{
					components.Dispose();
				}
			}
			finally
			{
				base.Dispose(disposing);
			}
		}

		private void InitializeComponent()
		{
			this.pBottom = new System.Windows.Forms.Panel();
			this.cmdCancel = new GraphicsUI.UIButton();
			this.cmdOK = new GraphicsUI.UIButton();
			this.cmdApply = new GraphicsUI.UIButton();
			this.gStops = new UIGradientSlider();
			this.cboGradientType = new System.Windows.Forms.ComboBox();
			this.cmdAddStop = new GraphicsUI.UIButton();
			this.cmdRemoveStop = new GraphicsUI.UIButton();
			this.lblColor = new System.Windows.Forms.Label();
			this.lblPosition = new System.Windows.Forms.Label();
			this.txtPosition = new System.Windows.Forms.TextBox();
			this.tAngle = new UITrackTextBar();
			this.lblWrap = new System.Windows.Forms.Label();
			this.cboWrap = new System.Windows.Forms.ComboBox();
			this.cColor = new GraphicsUI.UIColorPicker();
			this.pBottom.SuspendLayout();
			this.SuspendLayout();
			// pBottom
			this.pBottom.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(26)))), ((int)(((byte)(60)))), ((int)(((byte)(117)))));
			this.pBottom.Controls.Add(this.cmdCancel);
			this.pBottom.Controls.Add(this.cmdOK);
			this.pBottom.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.pBottom.Location = new System.Drawing.Point(0, 325);
			this.pBottom.Name = "pBottom";
			this.pBottom.Size = new System.Drawing.Size(444, 48);
			this.pBottom.TabIndex = 5;
			// cmdCancel
			this.cmdCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.cmdCancel.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(26)))), ((int)(((byte)(60)))), ((int)(((byte)(117)))));
			this.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.cmdCancel.ExtraText = null;
			this.cmdCancel.FlatAppearance.BorderColor = System.Drawing.Color.White;
			this.cmdCancel.FlatAppearance.BorderSize = 0;
			this.cmdCancel.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(39)))), ((int)(((byte)(90)))), ((int)(((byte)(176)))));
			this.cmdCancel.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(39)))), ((int)(((byte)(90)))), ((int)(((byte)(176)))));
			this.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.cmdCancel.ForeColor = System.Drawing.Color.White;
			this.cmdCancel.Location = new System.Drawing.Point(331, 7);
			this.cmdCancel.Name = "cmdCancel";
			this.cmdCancel.PaletteMode = GraphicsUI.Paint.UIColorTable.DefaultPaletteMode;
			this.cmdCancel.Size = new System.Drawing.Size(106, 33);
			this.cmdCancel.TabIndex = 1;
			this.cmdCancel.Text = Lang.GetText("Cancel", "");
			this.cmdCancel.UseVisualStyleBackColor = false;
			// cmdOK
			this.cmdOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.cmdOK.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(26)))), ((int)(((byte)(60)))), ((int)(((byte)(117)))));
			this.cmdOK.ExtraText = null;
			this.cmdOK.FlatAppearance.BorderColor = System.Drawing.Color.White;
			this.cmdOK.FlatAppearance.BorderSize = 0;
			this.cmdOK.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(39)))), ((int)(((byte)(90)))), ((int)(((byte)(176)))));
			this.cmdOK.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(39)))), ((int)(((byte)(90)))), ((int)(((byte)(176)))));
			this.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.cmdOK.ForeColor = System.Drawing.Color.White;
			this.cmdOK.Location = new System.Drawing.Point(250, 7);
			this.cmdOK.Name = "cmdOK";
			this.cmdOK.PaletteMode = GraphicsUI.Paint.UIColorTable.DefaultPaletteMode;
			this.cmdOK.Size = new System.Drawing.Size(75, 33);
			this.cmdOK.TabIndex = 0;
			this.cmdOK.Text = Lang.GetText("OK", "");
			this.cmdOK.UseVisualStyleBackColor = false;
			// cmdApply
			this.cmdApply.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.cmdApply.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(26)))), ((int)(((byte)(60)))), ((int)(((byte)(117)))));
			this.cmdApply.ExtraText = null;
			this.cmdApply.FlatAppearance.BorderColor = System.Drawing.Color.White;
			this.cmdApply.FlatAppearance.BorderSize = 0;
			this.cmdApply.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(39)))), ((int)(((byte)(90)))), ((int)(((byte)(176)))));
			this.cmdApply.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(39)))), ((int)(((byte)(90)))), ((int)(((byte)(176)))));
			this.cmdApply.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.cmdApply.ForeColor = System.Drawing.Color.White;
			this.cmdApply.Location = new System.Drawing.Point(315, 190);
			this.cmdApply.Name = "cmdApply";
			this.cmdApply.PaletteMode = GraphicsUI.Paint.UIColorTable.DefaultPaletteMode;
			this.cmdApply.Size = new System.Drawing.Size(104, 58);
			this.cmdApply.TabIndex = 2;
			this.cmdApply.Text = Lang.GetText("Apply", "");
			this.cmdApply.UseVisualStyleBackColor = false;
			// gStops
			this.gStops.Location = new System.Drawing.Point(24, 156);
			this.gStops.Name = "gStops";
			this.gStops.Size = new System.Drawing.Size(395, 23);
			this.gStops.TabIndex = 6;
			this.gStops.Text = "UiGradientSlider1";
			this.gStops.ItemChanged += new UIGradientSlider.ItemChangedEventHandler(this.gStops_ItemChanged);
			this.gStops.SelectedItemChanged += new UIGradientSlider.SelectedItemChangedEventHandler(this.gStops_SelectedItemChanged);
			// cboGradientType
			this.cboGradientType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboGradientType.FormattingEnabled = true;
			this.cboGradientType.Location = new System.Drawing.Point(24, 12);
			this.cboGradientType.Name = "cboGradientType";
			this.cboGradientType.Size = new System.Drawing.Size(395, 21);
			this.cboGradientType.TabIndex = 7;
			// cmdAddStop
			this.cmdAddStop.BackColor = System.Drawing.Color.DodgerBlue;
			this.cmdAddStop.ExtraText = null;
			this.cmdAddStop.FlatAppearance.BorderColor = System.Drawing.Color.White;
			this.cmdAddStop.FlatAppearance.BorderSize = 0;
			this.cmdAddStop.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(45)))), ((int)(((byte)(216)))), ((int)(((byte)(255)))));
			this.cmdAddStop.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(45)))), ((int)(((byte)(216)))), ((int)(((byte)(255)))));
			this.cmdAddStop.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.cmdAddStop.ForeColor = System.Drawing.Color.White;
			this.cmdAddStop.Location = new System.Drawing.Point(24, 272);
			this.cmdAddStop.Name = "cmdAddStop";
			this.cmdAddStop.PaletteMode = GraphicsUI.Paint.UIColorTable.DefaultPaletteMode;
			this.cmdAddStop.Size = new System.Drawing.Size(74, 23);
			this.cmdAddStop.TabIndex = 8;
			this.cmdAddStop.Text = Lang.GetText("AddStop", "");
			this.cmdAddStop.UseVisualStyleBackColor = false;
			// cmdRemoveStop
			this.cmdRemoveStop.BackColor = System.Drawing.Color.DodgerBlue;
			this.cmdRemoveStop.ExtraText = null;
			this.cmdRemoveStop.FlatAppearance.BorderColor = System.Drawing.Color.White;
			this.cmdRemoveStop.FlatAppearance.BorderSize = 0;
			this.cmdRemoveStop.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(45)))), ((int)(((byte)(216)))), ((int)(((byte)(255)))));
			this.cmdRemoveStop.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(45)))), ((int)(((byte)(216)))), ((int)(((byte)(255)))));
			this.cmdRemoveStop.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.cmdRemoveStop.ForeColor = System.Drawing.Color.White;
			this.cmdRemoveStop.Location = new System.Drawing.Point(104, 272);
			this.cmdRemoveStop.Name = "cmdRemoveStop";
			this.cmdRemoveStop.PaletteMode = GraphicsUI.Paint.UIColorTable.DefaultPaletteMode;
			this.cmdRemoveStop.Size = new System.Drawing.Size(90, 23);
			this.cmdRemoveStop.TabIndex = 9;
			this.cmdRemoveStop.Text = Lang.GetText("RemoveStop", "");
			this.cmdRemoveStop.UseVisualStyleBackColor = false;
			// lblColor
			this.lblColor.AutoSize = true;
			this.lblColor.ForeColor = System.Drawing.Color.White;
			this.lblColor.Location = new System.Drawing.Point(28, 200);
			this.lblColor.Name = "lblColor";
			this.lblColor.Size = new System.Drawing.Size(35, 13);
			this.lblColor.TabIndex = 11;
			this.lblColor.Text = Lang.GetText("Color", "");
			// lblPosition
			this.lblPosition.AutoSize = true;
			this.lblPosition.ForeColor = System.Drawing.Color.White;
			this.lblPosition.Location = new System.Drawing.Point(28, 229);
			this.lblPosition.Name = "lblPosition";
			this.lblPosition.Size = new System.Drawing.Size(49, 13);
			this.lblPosition.TabIndex = 12;
			this.lblPosition.Text = Lang.GetText("Position", "");
			// txtPosition
			this.txtPosition.Location = new System.Drawing.Point(113, 226);
			this.txtPosition.Name = "txtPosition";
			this.txtPosition.Size = new System.Drawing.Size(150, 22);
			this.txtPosition.TabIndex = 13;
			this.txtPosition.TextChanged += new System.EventHandler(this.txtPosition_TextChanged);
			// tAngle
			this.tAngle.ForeColor = System.Drawing.Color.White;
			this.tAngle.Label = Lang.GetText("Angle", "");
			this.tAngle.Location = new System.Drawing.Point(24, 49);
			this.tAngle.Maximum = 360;
			this.tAngle.Minimum = 0;
			this.tAngle.Name = "tAngle";
			this.tAngle.Size = new System.Drawing.Size(245, 28);
			this.tAngle.TabIndex = 14;
			this.tAngle.Value = 0;
			// lblWrap
			this.lblWrap.AutoSize = true;
			this.lblWrap.ForeColor = System.Drawing.Color.White;
			this.lblWrap.Location = new System.Drawing.Point(25, 93);
			this.lblWrap.Name = "lblWrap";
			this.lblWrap.Size = new System.Drawing.Size(35, 13);
			this.lblWrap.TabIndex = 15;
			this.lblWrap.Text = Lang.GetText("Wrap", "");
			// cboWrap
			this.cboWrap.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboWrap.FormattingEnabled = true;
			this.cboWrap.Location = new System.Drawing.Point(73, 90);
			this.cboWrap.Name = "cboWrap";
			this.cboWrap.Size = new System.Drawing.Size(196, 21);
			this.cboWrap.TabIndex = 16;
			// cColor
			this.cColor.ApplyVisible = true;
			this.cColor.Color = System.Drawing.Color.White;
			this.cColor.Location = new System.Drawing.Point(113, 193);
			this.cColor.Name = "cColor";
			this.cColor.RecentColors = null;
			this.cColor.Size = new System.Drawing.Size(150, 20);
			this.cColor.TabIndex = 17;
			this.cColor.ColorChanged += new GraphicsUI.UIColorPicker.ColorChangedEventHandler(this.cColor_ColorChanged);
			// frmGradient
			this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
			this.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(40)))), ((int)(((byte)(81)))), ((int)(((byte)(155)))));
			this.CancelButton = this.cmdCancel;
			this.ClientSize = new System.Drawing.Size(444, 373);
			this.Controls.Add(this.cmdApply);
			this.Controls.Add(this.cColor);
			this.Controls.Add(this.cboWrap);
			this.Controls.Add(this.lblWrap);
			this.Controls.Add(this.tAngle);
			this.Controls.Add(this.txtPosition);
			this.Controls.Add(this.lblPosition);
			this.Controls.Add(this.lblColor);
			this.Controls.Add(this.cmdRemoveStop);
			this.Controls.Add(this.cmdAddStop);
			this.Controls.Add(this.cboGradientType);
			this.Controls.Add(this.gStops);
			this.Controls.Add(this.pBottom);
			this.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "frmGradient";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = Lang.GetText("GradientEditor", "");
			this.pBottom.ResumeLayout(false);
			this.ResumeLayout(false);
			this.PerformLayout();

		}

		[AccessedThroughProperty("pBottom")]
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

		[AccessedThroughProperty("cmdCancel")]
		private GraphicsUI.UIButton _cmdCancel;

		internal virtual GraphicsUI.UIButton cmdCancel
		{
			get
			{
				return _cmdCancel;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler clickHandler = new EventHandler(cmdCancel_Click);
				if (_cmdCancel != null)
				{
					_cmdCancel.Click -= clickHandler;
				}
				_cmdCancel = value;
				if (_cmdCancel != null)
				{
					_cmdCancel.Click += clickHandler;
				}
			}
		}

		[AccessedThroughProperty("cmdOK")]
		private GraphicsUI.UIButton _cmdOK;

		internal virtual GraphicsUI.UIButton cmdOK
		{
			get
			{
				return _cmdOK;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler clickHandler = new EventHandler(cmdOK_Click);
				if (_cmdOK != null)
				{
					_cmdOK.Click -= clickHandler;
				}
				_cmdOK = value;
				if (_cmdOK != null)
				{
					_cmdOK.Click += clickHandler;
				}
			}
		}

		public frmGradient()
		{
			base.Load += new System.EventHandler(frmGradient_Load);
			base.FormClosing += new FormClosingEventHandler(frmGradient_FormClosing);
			m_Applied = false;
			InitializeComponent();
		}

		private void cmdOK_Click(object sender, EventArgs e)
		{
			Applied?.Invoke(this, e);
			DialogResult = DialogResult.OK;
		}

		private void cmdCancel_Click(object sender, EventArgs e)
		{
			DialogResult = DialogResult.Cancel;
		}

		[AccessedThroughProperty("gStops")]
		private UIGradientSlider _gStops;

		internal virtual UIGradientSlider gStops
		{
			get
			{
				return _gStops;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				UIGradientSlider.ItemChangedEventHandler itemChangedHandler = new UIGradientSlider.ItemChangedEventHandler(gStops_ItemChanged);
				UIGradientSlider.SelectedItemChangedEventHandler selectedItemChangedHandler = new UIGradientSlider.SelectedItemChangedEventHandler(gStops_SelectedItemChanged);
				if (_gStops != null)
				{
					_gStops.ItemChanged -= itemChangedHandler;
					_gStops.SelectedItemChanged -= selectedItemChangedHandler;
				}
				_gStops = value;
				if (_gStops != null)
				{
					_gStops.ItemChanged += itemChangedHandler;
					_gStops.SelectedItemChanged += selectedItemChangedHandler;
				}

			}
		}

		private void gStops_ItemChanged(object sender, UIGradientEventArgs e)
		{
			UIGradientItem item = e.Item;
			if (item != null && item == _gStops.SelectedItem)
			{
				UpdateSelectedStop();
			}
		}

		private void UpdateSelectedStop()
		{
			UIGradientItem selectedItem = _gStops.SelectedItem;
			if (selectedItem != null)
			{
				_cColor.Color = selectedItem.Color;
				_txtPosition.Text = selectedItem.Position.ToString();
				if (_gStops.IsFirstOrLast(selectedItem))
				{
					_cmdRemoveStop.Enabled = false;
					_txtPosition.Enabled = false;
				}
				else
				{
					_cmdRemoveStop.Enabled = true;
					_txtPosition.Enabled = true;
				}
			}
		}

		[AccessedThroughProperty("cboGradientType")]
		private ComboBox _cboGradientType;

		internal virtual ComboBox cboGradientType
		{
			get
			{
				return _cboGradientType;
			}
			set
			{
				_cboGradientType = value;
			}
		}

		[AccessedThroughProperty("cmdAddStop")]
		private GraphicsUI.UIButton _cmdAddStop;

		internal virtual GraphicsUI.UIButton cmdAddStop
		{
			get
			{
				return _cmdAddStop;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler clickHandler = new EventHandler(cmdAddStop_Click);
				if (_cmdAddStop != null)
				{
					_cmdAddStop.Click -= clickHandler;
				}
				_cmdAddStop = value;
				if (_cmdAddStop != null)
				{
					_cmdAddStop.Click += clickHandler;
				}
			}
		}

		[AccessedThroughProperty("cmdRemoveStop")]
		private GraphicsUI.UIButton _cmdRemoveStop;

		internal virtual GraphicsUI.UIButton cmdRemoveStop
		{
			get
			{
				return _cmdRemoveStop;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler clickHandler = new EventHandler(cmdRemoveStop_Click);
				if (_cmdRemoveStop != null)
				{
					_cmdRemoveStop.Click -= clickHandler;
				}
				_cmdRemoveStop = value;
				if (_cmdRemoveStop != null)
				{
					_cmdRemoveStop.Click += clickHandler;
				}
			}
		}

		[AccessedThroughProperty("lblColor")]
		private Label _lblColor;

		internal virtual Label lblColor
		{
			get
			{
				return _lblColor;
			}
			set
			{
				_lblColor = value;
			}
		}

		[AccessedThroughProperty("lblPosition")]
		private Label _lblPosition;

		internal virtual Label lblPosition
		{
			get
			{
				return _lblPosition;
			}
			set
			{
				_lblPosition = value;
			}
		}

		[AccessedThroughProperty("txtPosition")]
		private TextBox _txtPosition;

		internal virtual TextBox txtPosition
		{
			get
			{
				return _txtPosition;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler textChangedHandler = new EventHandler(txtPosition_TextChanged);
				if (_txtPosition != null)
				{
					_txtPosition.TextChanged -= textChangedHandler;
				}
				_txtPosition = value;
				if (_txtPosition != null)
				{
					_txtPosition.TextChanged += textChangedHandler;
				}
			}
		}

		[AccessedThroughProperty("cmdApply")]
		private GraphicsUI.UIButton _cmdApply;

		internal virtual GraphicsUI.UIButton cmdApply
		{
			get
			{
				return _cmdApply;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler clickHandler = new EventHandler(cmdApply_Click);
				if (_cmdApply != null)
				{
					_cmdApply.Click -= clickHandler;
				}
				_cmdApply = value;
				if (_cmdApply != null)
				{
					_cmdApply.Click += clickHandler;
				}
			}
		}

		[AccessedThroughProperty("tAngle")]
		private UITrackTextBar _tAngle;

		internal virtual UITrackTextBar tAngle
		{
			get
			{
				return _tAngle;
			}
			set
			{
				_tAngle = value;
			}
		}

		[AccessedThroughProperty("lblWrap")]
		private Label _lblWrap;

		internal virtual Label lblWrap
		{
			get
			{
				return _lblWrap;
			}
			set
			{
				_lblWrap = value;
			}
		}

		[AccessedThroughProperty("cboWrap")]
		private ComboBox _cboWrap;

		internal virtual ComboBox cboWrap
		{
			get
			{
				return _cboWrap;
			}
			set
			{
				_cboWrap = value;
			}
		}

		private void cmdAddStop_Click(object sender, EventArgs e)
		{
			UIGradientItem selectedItem = gStops.SelectedItem;
			if (selectedItem == null)
			{
				selectedItem = gStops.Items[0];
			}
			float Position = selectedItem.Position;
			if (Position >= 0.9)
			{
				Position = (float)(Position - 0.1);
			}
			else
			{
				Position = (float)(Position + 0.1);
			}
			UIGradientItem it = new UIGradientItem(Position, selectedItem.Color);
			gStops.Add(it);
		}

		private void cmdRemoveStop_Click(object sender, EventArgs e)
		{
			UIGradientItem selectedItem = gStops.SelectedItem;
			if (selectedItem != null)
			{
				gStops.Remove(selectedItem);
			}
		}

		[AccessedThroughProperty("cColor")]
		private GraphicsUI.UIColorPicker _cColor;

		internal virtual GraphicsUI.UIColorPicker cColor
		{
			get
			{
				return _cColor;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				GraphicsUI.UIColorPicker.ColorChangedEventHandler obj = new GraphicsUI.UIColorPicker.ColorChangedEventHandler(cColor_ColorChanged);
				if (_cColor != null)
				{
					_cColor.ColorChanged -= obj;
				}
				_cColor = value;
				if (_cColor != null)
				{
					_cColor.ColorChanged += obj;
				}
			}
		}

		private void cColor_ColorChanged(object sender, EventArgs e)
		{
			UIGradientItem selectedItem = _gStops.SelectedItem;
			if (selectedItem != null)
			{
				selectedItem.Color = _cColor.Color;
				_gStops.Invalidate();
			}
		}

		private void txtPosition_TextChanged(object sender, EventArgs e)
		{
			UIGradientItem selectedItem = _gStops.SelectedItem;
			if (selectedItem != null && !_gStops.IsFirstOrLast(selectedItem))
			{
				float Value = 0f;
				if (float.TryParse(_txtPosition.Text, out Value))
				{
					if (Value < 0f)
					{
						Value = 0f;
					}
					if (Value > 1f)
					{
						Value = 1f;
					}
					selectedItem.Position = Value;
					_gStops.Invalidate();
				}
			}
		}

		private void gStops_SelectedItemChanged(object sender, EventArgs e)
		{
			UpdateSelectedStop();
		}

		private void frmGradient_Load(object sender, EventArgs e)
		{
			GraphicsUI.ThemeManager.SetupForm(this);
			UpdateSelectedStop();
			LoadRecentColors();
			_cColor.ApplyVisible = false;
		}

		private void LoadRecentColors()
		{
			_cColor.RecentColors = GraphicsUI.UIColorHelper.RecentColorsFromString(My.MySettingsProperty.Settings.RecentColors);
		}

		private void SaveRecentColors()
		{
			My.MySettingsProperty.Settings.RecentColors = GraphicsUI.UIColorHelper.RecentColorsToString(_cColor.Color, _cColor.RecentColors);
			My.MySettingsProperty.Settings.Save();
		}

		private void cmdApply_Click(object sender, EventArgs e)
		{
			m_Applied = true;
			Applied?.Invoke(this, e);
		}

		private void frmGradient_FormClosing(object sender, FormClosingEventArgs e)
		{
			if (m_Applied)
			{
				SaveRecentColors();
			}
		}

		public delegate void AppliedEventHandler(object sender, EventArgs e);

		private IContainer components;
	}

}
