using C1.Win.C1Ribbon;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace TitleEditor
{
	public partial class frmmain : Form
	{
		[AccessedThroughProperty("cmdAnimationReport")]
		private RibbonButton _cmdAnimationReport;

		[AccessedThroughProperty("cmdResize")]
		private RibbonButton _cmdResize;

		[AccessedThroughProperty("cboStrokeCorners")]
		private RibbonComboBox _cboStrokeCorners;

		[AccessedThroughProperty("toolQRCode")]
		private ToolStripButton _toolQRCode;

		[AccessedThroughProperty("chkDataVisible")]
		private RibbonCheckBox _chkDataVisible;

		[AccessedThroughProperty("gBounding")]
		private RibbonGroup _gBounding;

		[AccessedThroughProperty("mnuBoundingSource")]
		private RibbonMenu _mnuBoundingSource;

		[AccessedThroughProperty("RibbonSeparator5")]
		private RibbonSeparator _RibbonSeparator5;

		[AccessedThroughProperty("RibbonSeparator6")]
		private RibbonSeparator _RibbonSeparator6;

		[AccessedThroughProperty("txtBoundingX0")]
		private UIDragNumberBoxHost _txtBoundingX0;

		[AccessedThroughProperty("txtBoundingX1")]
		private UIDragNumberBoxHost _txtBoundingX1;

		[AccessedThroughProperty("txtBoundingY0")]
		private UIDragNumberBoxHost _txtBoundingY0;

		[AccessedThroughProperty("txtBoundingY1")]
		private UIDragNumberBoxHost _txtBoundingY1;

		[AccessedThroughProperty("mnuTextLineHeight")]
		private RibbonMenu _mnuTextLineHeight;

		internal virtual RibbonButton cmdAnimationReport
		{
			get
			{
				return this._cmdAnimationReport;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler clickHandler = new EventHandler(this.cmdAnimationReport_Click);
				RibbonButton ribbonButton = this._cmdAnimationReport;
				if (ribbonButton != null)
				{
					ribbonButton.Click -= clickHandler;
				}
				this._cmdAnimationReport = value;
				ribbonButton = this._cmdAnimationReport;
				if (ribbonButton != null)
				{
					ribbonButton.Click += clickHandler;
				}
			}
		}

		internal virtual RibbonButton cmdResize
		{
			get
			{
				return this._cmdResize;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler clickHandler = new EventHandler(this.cmdResize_Click);
				RibbonButton ribbonButton = this._cmdResize;
				if (ribbonButton != null)
				{
					ribbonButton.Click -= clickHandler;
				}
				this._cmdResize = value;
				ribbonButton = this._cmdResize;
				if (ribbonButton != null)
				{
					ribbonButton.Click += clickHandler;
				}
			}
		}

		internal virtual RibbonComboBox cboStrokeCorners
		{
			get
			{
				return this._cboStrokeCorners;
			}
			set
			{
				this._cboStrokeCorners = value;
			}
		}

		internal virtual ToolStripButton toolQRCode
		{
			get
			{
				return this._toolQRCode;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler clickHandler = new EventHandler(this.toolRectangle_Click);
				ToolStripButton toolStripButton = this._toolQRCode;
				if (toolStripButton != null)
				{
					toolStripButton.Click -= clickHandler;
				}
				this._toolQRCode = value;
				toolStripButton = this._toolQRCode;
				if (toolStripButton != null)
				{
					toolStripButton.Click += clickHandler;
				}
			}
		}

		internal virtual RibbonCheckBox chkDataVisible
		{
			get
			{
				return this._chkDataVisible;
			}
			set
			{
				this._chkDataVisible = value;
			}
		}

		internal virtual RibbonGroup gBounding
		{
			get
			{
				return this._gBounding;
			}
			set
			{
				this._gBounding = value;
			}
		}

		internal virtual RibbonMenu mnuBoundingSource
		{
			get
			{
				return this._mnuBoundingSource;
			}
			set
			{
				this._mnuBoundingSource = value;
			}
		}

		internal virtual RibbonSeparator RibbonSeparator5
		{
			get
			{
				return this._RibbonSeparator5;
			}
			set
			{
				this._RibbonSeparator5 = value;
			}
		}

		internal virtual RibbonSeparator RibbonSeparator6
		{
			get
			{
				return this._RibbonSeparator6;
			}
			set
			{
				this._RibbonSeparator6 = value;
			}
		}

		internal virtual UIDragNumberBoxHost txtBoundingX0
		{
			get
			{
				return this._txtBoundingX0;
			}
			set
			{
				this._txtBoundingX0 = value;
			}
		}

		internal virtual UIDragNumberBoxHost txtBoundingX1
		{
			get
			{
				return this._txtBoundingX1;
			}
			set
			{
				this._txtBoundingX1 = value;
			}
		}

		internal virtual UIDragNumberBoxHost txtBoundingY0
		{
			get
			{
				return this._txtBoundingY0;
			}
			set
			{
				this._txtBoundingY0 = value;
			}
		}

		internal virtual UIDragNumberBoxHost txtBoundingY1
		{
			get
			{
				return this._txtBoundingY1;
			}
			set
			{
				this._txtBoundingY1 = value;
			}
		}

		internal virtual RibbonMenu mnuTextLineHeight
		{
			get
			{
				return this._mnuTextLineHeight;
			}
			set
			{
				this._mnuTextLineHeight = value;
			}
		}
	}
}
