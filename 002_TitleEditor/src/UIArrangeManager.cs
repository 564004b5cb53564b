/*
 * Connects ribbon buttons and a right-click menu to arrange operations on the selected graphics
 * objects: stacking order, alignment, docking, and grouping into a new layer. Each control
 * property's setter moves its event handler from the old control to the new one. Align and dock
 * controls carry a GraphicsAlign or GraphicsDock value in Tag, which shared handlers convert back
 * to pick the operation. SetupContextMenu builds the menu items that mirror the ribbon and
 * collects them in m_Menus, so UpdateUI can enable or disable them together with the ribbon
 * groups. Align, dock and group report back through the UIObjectsManager given to
 * SetObjectManager, so it must be set before those handlers run.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Collections.Generic;
using C1.Win.C1Ribbon;
using GraphicsEngine;
using GraphicsUI;

namespace TitleEditor
{
	/// <summary>
	/// Every operation acts on whatever the base class holds in m_Objects when the handler runs.
	/// Undo goes either through GetEditorUndo with an explicit Begin/Commit pair or through AddUndo
	/// with the names of the changed properties.
	/// </summary>
	public class UIArrangeManager : UIManagerBase
	{
		/// <summary>
		/// The setter unsubscribes the previous button before storing the new one, so only the
		/// current button fires m_Left_Click. A freshly built EventHandler for the same method and
		/// instance compares equal to the one added earlier, which is why -= removes it. A null old
		/// or new value is skipped. Synchronized locks the instance for the whole swap.
		/// </summary>
		public virtual C1.Win.C1Ribbon.RibbonButton m_Left
		{
			get
			{
				return this._m_Left;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler handler = new EventHandler(m_Left_Click);
				RibbonButton ribbonButton = this._m_Left;
				if (ribbonButton != null)
				{
					ribbonButton.Click -= handler;
				}
				this._m_Left = value;
				ribbonButton = this._m_Left;
				if (ribbonButton != null)
				{
					ribbonButton.Click += handler;
				}
			}
		}

		/// <summary>
		/// Uses m_Left_Click, like every align button here. That handler reads the sender's Tag, so
		/// this button aligns by the GraphicsAlign.Center value the constructor stores in it.
		/// </summary>
		public virtual C1.Win.C1Ribbon.RibbonButton m_Center
		{
			get
			{
				return this._m_Center;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler handler = new EventHandler(m_Left_Click);
				RibbonButton ribbonButton = this._m_Center;
				if (ribbonButton != null)
				{
					ribbonButton.Click -= handler;
				}
				this._m_Center = value;
				ribbonButton = this._m_Center;
				if (ribbonButton != null)
				{
					ribbonButton.Click += handler;
				}
			}
		}

		/// <summary>
		/// Wired to the same shared align handler; the constructor sets its Tag to
		/// GraphicsAlign.Right.
		/// </summary>
		public virtual C1.Win.C1Ribbon.RibbonButton m_Right
		{
			get
			{
				return this._m_Right;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler handler = new EventHandler(m_Left_Click);
				RibbonButton ribbonButton = this._m_Right;
				if (ribbonButton != null)
				{
					ribbonButton.Click -= handler;
				}
				this._m_Right = value;
				ribbonButton = this._m_Right;
				if (ribbonButton != null)
				{
					ribbonButton.Click += handler;
				}
			}
		}

		/// <summary>
		/// Shared align handler; its Tag is set to GraphicsAlign.Top.
		/// </summary>
		public virtual C1.Win.C1Ribbon.RibbonButton m_Top
		{
			get
			{
				return this._m_Top;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler handler = new EventHandler(m_Left_Click);
				RibbonButton ribbonButton = this._m_Top;
				if (ribbonButton != null)
				{
					ribbonButton.Click -= handler;
				}
				this._m_Top = value;
				ribbonButton = this._m_Top;
				if (ribbonButton != null)
				{
					ribbonButton.Click += handler;
				}
			}
		}

		/// <summary>
		/// Shared align handler; its Tag is set to GraphicsAlign.Middle.
		/// </summary>
		public virtual C1.Win.C1Ribbon.RibbonButton m_Middle
		{
			get
			{
				return this._m_Middle;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler handler = new EventHandler(m_Left_Click);
				RibbonButton ribbonButton = this._m_Middle;
				if (ribbonButton != null)
				{
					ribbonButton.Click -= handler;
				}
				this._m_Middle = value;
				ribbonButton = this._m_Middle;
				if (ribbonButton != null)
				{
					ribbonButton.Click += handler;
				}
			}
		}

		/// <summary>
		/// Shared align handler; its Tag is set to GraphicsAlign.Bottom.
		/// </summary>
		public virtual C1.Win.C1Ribbon.RibbonButton m_Bottom
		{
			get
			{
				return this._m_Bottom;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler handler = new EventHandler(m_Left_Click);
				RibbonButton ribbonButton = this._m_Bottom;
				if (ribbonButton != null)
				{
					ribbonButton.Click -= handler;
				}
				this._m_Bottom = value;
				ribbonButton = this._m_Bottom;
				if (ribbonButton != null)
				{
					ribbonButton.Click += handler;
				}
			}
		}

		/// <summary>
		/// A click on the split button itself runs m_BringForward_Click. The constructor adds its
		/// dropdown entries, BringForward and then BringToFront.
		/// </summary>
		public virtual C1.Win.C1Ribbon.RibbonSplitButton m_BringForward
		{
			get
			{
				return this._m_BringForward;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler handler = new EventHandler(m_BringForward_Click);
				RibbonSplitButton ribbonSplitButton = this._m_BringForward;
				if (ribbonSplitButton != null)
				{
					ribbonSplitButton.Click -= handler;
				}
				this._m_BringForward = value;
				ribbonSplitButton = this._m_BringForward;
				if (ribbonSplitButton != null)
				{
					ribbonSplitButton.Click += handler;
				}
			}
		}

		/// <summary>
		/// A click on the split button face runs m_SendBackward_Click. The constructor fills its
		/// dropdown with SendBackward and SendToBack.
		/// </summary>
		public virtual C1.Win.C1Ribbon.RibbonSplitButton m_SendBackward
		{
			get
			{
				return this._m_SendBackward;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler handler = new EventHandler(m_SendBackward_Click);
				RibbonSplitButton ribbonSplitButton = this._m_SendBackward;
				if (ribbonSplitButton != null)
				{
					ribbonSplitButton.Click -= handler;
				}
				this._m_SendBackward = value;
				ribbonSplitButton = this._m_SendBackward;
				if (ribbonSplitButton != null)
				{
					ribbonSplitButton.Click += handler;
				}
			}
		}

		/// <summary>
		/// Holds the BringToFront entry that the constructor adds to the m_BringForward dropdown.
		/// </summary>
		public virtual C1.Win.C1Ribbon.RibbonButton m_BringToFront
		{
			get
			{
				return this._m_BringToFront;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler handler = new EventHandler(m_BringToFront_Click);
				RibbonButton ribbonButton = this._m_BringToFront;
				if (ribbonButton != null)
				{
					ribbonButton.Click -= handler;
				}
				this._m_BringToFront = value;
				ribbonButton = this._m_BringToFront;
				if (ribbonButton != null)
				{
					ribbonButton.Click += handler;
				}
			}
		}

		public virtual C1.Win.C1Ribbon.RibbonButton m_SendToBack
		{
			get
			{
				return this._m_SendToBack;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler handler = new EventHandler(m_SendToBack_Click);
				RibbonButton ribbonButton = this._m_SendToBack;
				if (ribbonButton != null)
				{
					ribbonButton.Click -= handler;
				}
				this._m_SendToBack = value;
				ribbonButton = this._m_SendToBack;
				if (ribbonButton != null)
				{
					ribbonButton.Click += handler;
				}
			}
		}

		/// <summary>
		/// The first dropdown entry of m_BringForward. It uses the same handler as the split button
		/// face, so both do one step forward.
		/// </summary>
		public virtual C1.Win.C1Ribbon.RibbonButton m_BringForwardMenu
		{
			get
			{
				return this._m_BringForwardMenu;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler handler = new EventHandler(m_BringForward_Click);
				RibbonButton ribbonButton = this._m_BringForwardMenu;
				if (ribbonButton != null)
				{
					ribbonButton.Click -= handler;
				}
				this._m_BringForwardMenu = value;
				ribbonButton = this._m_BringForwardMenu;
				if (ribbonButton != null)
				{
					ribbonButton.Click += handler;
				}
			}
		}

		/// <summary>
		/// The first dropdown entry of m_SendBackward, sharing m_SendBackward_Click with the split
		/// button face.
		/// </summary>
		public virtual C1.Win.C1Ribbon.RibbonButton m_SendBackwardMenu
		{
			get
			{
				return this._m_SendBackwardMenu;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler handler = new EventHandler(m_SendBackward_Click);
				RibbonButton ribbonButton = this._m_SendBackwardMenu;
				if (ribbonButton != null)
				{
					ribbonButton.Click -= handler;
				}
				this._m_SendBackwardMenu = value;
				ribbonButton = this._m_SendBackwardMenu;
				if (ribbonButton != null)
				{
					ribbonButton.Click += handler;
				}
			}
		}

		/// <summary>
		/// The top-level context menu entry. Its own Click is wired too, so clicking the parent and
		/// clicking its first sub-item both run BringForward.
		/// </summary>
		public virtual ToolStripMenuItem m_BringForwardCMenu
		{
			get
			{
				return this._m_BringForwardCMenu;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler handler = new EventHandler(m_BringForward_Click);
				ToolStripMenuItem toolStripMenuItem = this._m_BringForwardCMenu;
				if (toolStripMenuItem != null)
				{
					toolStripMenuItem.Click -= handler;
				}
				this._m_BringForwardCMenu = value;
				toolStripMenuItem = this._m_BringForwardCMenu;
				if (toolStripMenuItem != null)
				{
					toolStripMenuItem.Click += handler;
				}
			}
		}

		/// <summary>
		/// The top-level context entry for SendBackward, wired like its sub-item
		/// m_SendBackwardCMenu2.
		/// </summary>
		public virtual ToolStripMenuItem m_SendBackwardCMenu
		{
			get
			{
				return this._m_SendBackwardCMenu;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler handler = new EventHandler(m_SendBackward_Click);
				ToolStripMenuItem toolStripMenuItem = this._m_SendBackwardCMenu;
				if (toolStripMenuItem != null)
				{
					toolStripMenuItem.Click -= handler;
				}
				this._m_SendBackwardCMenu = value;
				toolStripMenuItem = this._m_SendBackwardCMenu;
				if (toolStripMenuItem != null)
				{
					toolStripMenuItem.Click += handler;
				}
			}
		}

		/// <summary>
		/// Typed as ToolStripItem because DropDownItems.Add(string) returns that type.
		/// </summary>
		public virtual ToolStripItem m_BringToFrontCMenu
		{
			get
			{
				return this._m_BringToFrontCMenu;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler handler = new EventHandler(m_BringToFront_Click);
				ToolStripItem toolStripItem = this._m_BringToFrontCMenu;
				if (toolStripItem != null)
				{
					toolStripItem.Click -= handler;
				}
				this._m_BringToFrontCMenu = value;
				toolStripItem = this._m_BringToFrontCMenu;
				if (toolStripItem != null)
				{
					toolStripItem.Click += handler;
				}
			}
		}

		public virtual ToolStripItem m_SendToBackCMenu
		{
			get
			{
				return this._m_SendToBackCMenu;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler handler = new EventHandler(m_SendToBack_Click);
				ToolStripItem toolStripItem = this._m_SendToBackCMenu;
				if (toolStripItem != null)
				{
					toolStripItem.Click -= handler;
				}
				this._m_SendToBackCMenu = value;
				toolStripItem = this._m_SendToBackCMenu;
				if (toolStripItem != null)
				{
					toolStripItem.Click += handler;
				}
			}
		}

		/// <summary>
		/// The sub-item that repeats BringForward under the context menu parent of the same name.
		/// </summary>
		public virtual ToolStripItem m_BringForwardCMenu2
		{
			get
			{
				return this._m_BringForwardCMenu2;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler handler = new EventHandler(m_BringForward_Click);
				ToolStripItem toolStripItem = this._m_BringForwardCMenu2;
				if (toolStripItem != null)
				{
					toolStripItem.Click -= handler;
				}
				this._m_BringForwardCMenu2 = value;
				toolStripItem = this._m_BringForwardCMenu2;
				if (toolStripItem != null)
				{
					toolStripItem.Click += handler;
				}
			}
		}

		public virtual ToolStripItem m_SendBackwardCMenu2
		{
			get
			{
				return this._m_SendBackwardCMenu2;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler handler = new EventHandler(m_SendBackward_Click);
				ToolStripItem toolStripItem = this._m_SendBackwardCMenu2;
				if (toolStripItem != null)
				{
					toolStripItem.Click -= handler;
				}
				this._m_SendBackwardCMenu2 = value;
				toolStripItem = this._m_SendBackwardCMenu2;
				if (toolStripItem != null)
				{
					toolStripItem.Click += handler;
				}
			}
		}

		/// <summary>
		/// The only control-like property whose setter attaches no handler.
		/// </summary>
		public virtual UIRenderTarget m_RenderTarget
		{
			get
			{
				return this._m_RenderTarget;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				this._m_RenderTarget = value;
			}
		}

		/// <summary>
		/// Every dock button uses m_DockRight_Click, which reads Tag. This one gets
		/// GraphicsDock.Top from the constructor.
		/// </summary>
		public virtual C1.Win.C1Ribbon.RibbonButton m_DockTop
		{
			get
			{
				return this._m_DockTop;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler handler = new EventHandler(m_DockRight_Click);
				RibbonButton ribbonButton = this._m_DockTop;
				if (ribbonButton != null)
				{
					ribbonButton.Click -= handler;
				}
				this._m_DockTop = value;
				ribbonButton = this._m_DockTop;
				if (ribbonButton != null)
				{
					ribbonButton.Click += handler;
				}
			}
		}

		/// <summary>
		/// Shared dock handler; its Tag is set to GraphicsDock.Fill.
		/// </summary>
		public virtual C1.Win.C1Ribbon.RibbonButton m_DockFill
		{
			get
			{
				return this._m_DockFill;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler handler = new EventHandler(m_DockRight_Click);
				RibbonButton ribbonButton = this._m_DockFill;
				if (ribbonButton != null)
				{
					ribbonButton.Click -= handler;
				}
				this._m_DockFill = value;
				ribbonButton = this._m_DockFill;
				if (ribbonButton != null)
				{
					ribbonButton.Click += handler;
				}
			}
		}

		/// <summary>
		/// Shared dock handler; its Tag is set to GraphicsDock.Left.
		/// </summary>
		public virtual C1.Win.C1Ribbon.RibbonButton m_DockLeft
		{
			get
			{
				return this._m_DockLeft;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler handler = new EventHandler(m_DockRight_Click);
				RibbonButton ribbonButton = this._m_DockLeft;
				if (ribbonButton != null)
				{
					ribbonButton.Click -= handler;
				}
				this._m_DockLeft = value;
				ribbonButton = this._m_DockLeft;
				if (ribbonButton != null)
				{
					ribbonButton.Click += handler;
				}
			}
		}

		/// <summary>
		/// Shared dock handler; its Tag is set to GraphicsDock.Right.
		/// </summary>
		public virtual C1.Win.C1Ribbon.RibbonButton m_DockRight
		{
			get
			{
				return this._m_DockRight;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler handler = new EventHandler(m_DockRight_Click);
				RibbonButton ribbonButton = this._m_DockRight;
				if (ribbonButton != null)
				{
					ribbonButton.Click -= handler;
				}
				this._m_DockRight = value;
				ribbonButton = this._m_DockRight;
				if (ribbonButton != null)
				{
					ribbonButton.Click += handler;
				}
			}
		}

		/// <summary>
		/// Shared dock handler; its Tag is set to GraphicsDock.Bottom.
		/// </summary>
		public virtual C1.Win.C1Ribbon.RibbonButton m_DockBottom
		{
			get
			{
				return this._m_DockBottom;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler handler = new EventHandler(m_DockRight_Click);
				RibbonButton ribbonButton = this._m_DockBottom;
				if (ribbonButton != null)
				{
					ribbonButton.Click -= handler;
				}
				this._m_DockBottom = value;
				ribbonButton = this._m_DockBottom;
				if (ribbonButton != null)
				{
					ribbonButton.Click += handler;
				}
			}
		}

		/// <summary>
		/// Ribbon command that groups the selection into a new layer. Its Text is reused as the
		/// caption of the context menu entry.
		/// </summary>
		public virtual C1.Win.C1Ribbon.RibbonButton m_Group
		{
			get
			{
				return this._m_Group;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler handler = new EventHandler(m_Group_Click);
				RibbonButton ribbonButton = this._m_Group;
				if (ribbonButton != null)
				{
					ribbonButton.Click -= handler;
				}
				this._m_Group = value;
				ribbonButton = this._m_Group;
				if (ribbonButton != null)
				{
					ribbonButton.Click += handler;
				}
			}
		}

		/// <summary>
		/// The context menu counterpart of m_Group, created in SetupContextMenu with the ribbon
		/// button's text.
		/// </summary>
		public virtual ToolStripItem m_GroupMenu
		{
			get
			{
				return this._m_GroupMenu;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler handler = new EventHandler(m_Group_Click);
				ToolStripItem toolStripItem = this._m_GroupMenu;
				if (toolStripItem != null)
				{
					toolStripItem.Click -= handler;
				}
				this._m_GroupMenu = value;
				toolStripItem = this._m_GroupMenu;
				if (toolStripItem != null)
				{
					toolStripItem.Click += handler;
				}
			}
		}

		/// <summary>
		/// Ribbon menu whose Text and RibbonButton items are copied into the Align context submenu.
		/// </summary>
		private RibbonMenu m_AlignMenu;
		
		/// <summary>
		/// Ribbon menu copied the same way into the Dock context submenu.
		/// </summary>
		private RibbonMenu m_DockMenu;
		
		/// <summary>
		/// Receives change notifications after align, dock and group. It stays null until
		/// SetObjectManager is called.
		/// </summary>
		private UIObjectsManager m_ObjectsManager;
		
		/// <summary>
		/// Context menu items switched on and off by UpdateEnabled. It starts as an empty array, so
		/// UpdateEnabled has nothing to touch before SetupContextMenu runs.
		/// </summary>
		private ToolStripItem[] m_Menus;

		/// <summary>
		/// Subscribes to DropDownItemClicked rather than Click, so one handler serves every align
		/// sub-item and reads the clicked item from the event args.
		/// </summary>
		public virtual ToolStripMenuItem m_AlignCMenu
		{
			get
			{
				return this._m_AlignCMenu;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				ToolStripItemClickedEventHandler handler = new ToolStripItemClickedEventHandler(m_AlignCMenu_DropDownItemClicked);
				ToolStripMenuItem toolStripMenuItem = this._m_AlignCMenu;
				if (toolStripMenuItem != null)
				{
					toolStripMenuItem.DropDownItemClicked -= handler;
				}
				this._m_AlignCMenu = value;
				toolStripMenuItem = this._m_AlignCMenu;
				if (toolStripMenuItem != null)
				{
					toolStripMenuItem.DropDownItemClicked += handler;
				}
			}
		}

		/// <summary>
		/// Same pattern as m_AlignCMenu, routing every dock sub-item through
		/// m_DockCMenu_DropDownItemClicked.
		/// </summary>
		public virtual ToolStripMenuItem m_DockCMenu
		{
			get
			{
				return this._m_DockCMenu;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				ToolStripItemClickedEventHandler handler = new ToolStripItemClickedEventHandler(m_DockCMenu_DropDownItemClicked);
				ToolStripMenuItem toolStripMenuItem = this._m_DockCMenu;
				if (toolStripMenuItem != null)
				{
					toolStripMenuItem.DropDownItemClicked -= handler;
				}
				this._m_DockCMenu = value;
				toolStripMenuItem = this._m_DockCMenu;
				if (toolStripMenuItem != null)
				{
					toolStripMenuItem.DropDownItemClicked += handler;
				}
			}
		}

		/// <summary>
		/// Appends the arrange commands to a context menu that has already been created. Assigning
		/// each property here also wires its handler. Until this runs, the context menu fields are
		/// null and m_Menus is empty.
		/// </summary>
		public override void SetupContextMenu(ContextMenuStrip ctx)
		{
			// A "-" string makes the ToolStrip add a separator. Plain text makes a menu item,
			// which the casts below rely on.
			ctx.Items.Add("-");
			this.m_BringForwardCMenu = (ToolStripMenuItem)ctx.Items.Add(Lang.GetText("BringForward", ""));
			this.m_BringForwardCMenu2 = this.m_BringForwardCMenu.DropDownItems.Add(Lang.GetText("BringForward", ""));
			this.m_BringToFrontCMenu = this.m_BringForwardCMenu.DropDownItems.Add(Lang.GetText("BringToFront", ""));
			this.m_SendBackwardCMenu = (ToolStripMenuItem)ctx.Items.Add(Lang.GetText("SendBackward", ""));
			this.m_SendBackwardCMenu2 = this.m_SendBackwardCMenu.DropDownItems.Add(Lang.GetText("SendBackward", ""));
			this.m_SendToBackCMenu = this.m_SendBackwardCMenu.DropDownItems.Add(Lang.GetText("SendToBack", ""));
			ctx.Items.Add("-");
			// The captions come from the ribbon menus, so m_AlignMenu and m_DockMenu must be set,
			// as the constructor does.
			this.m_AlignCMenu = (ToolStripMenuItem)ctx.Items.Add(this.m_AlignMenu.Text);
			this.m_DockCMenu = (ToolStripMenuItem)ctx.Items.Add(this.m_DockMenu.Text);
			
			// Only RibbonButton entries are mirrored; other ribbon items are skipped. Copying Tag
			// lets m_AlignCMenu_DropDownItemClicked convert the same value the ribbon button
			// carries into a GraphicsAlign.
			foreach (RibbonItem ribbonItem in this.m_AlignMenu.Items)
			{
				if (ribbonItem is RibbonButton)
				{
					RibbonButton ribbonButton = (RibbonButton)ribbonItem;
					ToolStripMenuItem toolStripMenuItem = (ToolStripMenuItem)this.m_AlignCMenu.DropDownItems.Add(ribbonButton.Text);
					toolStripMenuItem.Image = ribbonButton.SmallImage;
					toolStripMenuItem.Tag = ribbonButton.Tag;
				}
			}

			// Mirrors the dock ribbon menu. The copied Tag is what m_DockCMenu_DropDownItemClicked
			// converts into a GraphicsDock.
			foreach (RibbonItem ribbonItem in this.m_DockMenu.Items)
			{
				if (ribbonItem is RibbonButton)
				{
					RibbonButton ribbonButton = (RibbonButton)ribbonItem;
					ToolStripMenuItem toolStripMenuItem = (ToolStripMenuItem)this.m_DockCMenu.DropDownItems.Add(ribbonButton.Text);
					toolStripMenuItem.Image = ribbonButton.SmallImage;
					toolStripMenuItem.Tag = ribbonButton.Tag;
				}
			}
			ctx.Items.Add("-");
			this.m_GroupMenu = ctx.Items.Add(this.m_Group.Text);
			// The array replaces the empty one from the constructor. The mirrored align and dock
			// sub-items are not listed; they follow the enabled state of their parent entries.
			this.m_Menus = new ToolStripItem[]
			{
				this.m_BringForwardCMenu,
				this.m_BringForwardCMenu2,
				this.m_BringToFrontCMenu,
				this.m_SendBackwardCMenu,
				this.m_SendBackwardCMenu2,
				this.m_SendToBackCMenu,
				this.m_AlignCMenu,
				this.m_DockCMenu,
				this.m_GroupMenu
			};
		}

		/// <summary>
		/// Must be called before any align, dock or group action, since those handlers call into
		/// this manager without a null check.
		/// </summary>
		public void SetObjectManager(UIObjectsManager o)
		{
			this.m_ObjectsManager = o;
		}

		/// <summary>
		/// Every align and dock button is dereferenced to set its Tag, so none of them may be null.
		/// The property assignments wire the click handlers as a side effect.
		/// </summary>
		public UIArrangeManager(UIRenderTarget rt, RibbonSplitButton fwd, RibbonSplitButton bckwd, C1.Win.C1Ribbon.RibbonButton lft, C1.Win.C1Ribbon.RibbonButton cntr, C1.Win.C1Ribbon.RibbonButton rght, C1.Win.C1Ribbon.RibbonButton top, C1.Win.C1Ribbon.RibbonButton middle, C1.Win.C1Ribbon.RibbonButton bottom, C1.Win.C1Ribbon.RibbonButton dockTop, C1.Win.C1Ribbon.RibbonButton dockFill, C1.Win.C1Ribbon.RibbonButton dockLeft, C1.Win.C1Ribbon.RibbonButton dockRight, C1.Win.C1Ribbon.RibbonButton dockBottom, C1.Win.C1Ribbon.RibbonGroup[] groups, C1.Win.C1Ribbon.RibbonButton cmdGroup, C1.Win.C1Ribbon.RibbonMenu algnMenu, C1.Win.C1Ribbon.RibbonMenu dckMenu)
		{
			// Keeps UpdateEnabled able to loop even if UpdateUI runs before SetupContextMenu.
			this.m_Menus = new ToolStripItem[0];
			this.m_AlignMenu = algnMenu;
			this.m_DockMenu = dckMenu;
			this.m_Groups = groups;
			this.m_RenderTarget = rt;
			this.m_BringForward = fwd;
			this.m_SendBackward = bckwd;
			this.m_Left = lft;
			this.m_Center = cntr;
			this.m_Right = rght;
			this.m_Top = top;
			this.m_Middle = middle;
			this.m_Bottom = bottom;
			// The shared handlers convert Tag back with Conversions.ToInteger and then cast to the
			// enum. Tag must therefore hold a value of the matching enum, or the wrong operation
			// runs.
			this.m_Left.Tag = GraphicsAlign.Left;
			this.m_Center.Tag = GraphicsAlign.Center;
			this.m_Right.Tag = GraphicsAlign.Right;
			this.m_Top.Tag = GraphicsAlign.Top;
			this.m_Middle.Tag = GraphicsAlign.Middle;
			this.m_Bottom.Tag = GraphicsAlign.Bottom;
			this.m_DockTop = dockTop;
			this.m_DockFill = dockFill;
			this.m_DockLeft = dockLeft;
			this.m_DockRight = dockRight;
			this.m_DockBottom = dockBottom;
			this.m_DockTop.Tag = GraphicsDock.Top;
			this.m_DockFill.Tag = GraphicsDock.Fill;
			this.m_DockLeft.Tag = GraphicsDock.Left;
			this.m_DockRight.Tag = GraphicsDock.Right;
			this.m_DockBottom.Tag = GraphicsDock.Bottom;
			this.m_Group = cmdGroup;
			
			// BringForward is added before BringToFront, and SendBackward before SendToBack, so
			// the plain step is the first dropdown entry. Assigning these properties attaches
			// their click handlers.
			this.m_BringForwardMenu = (RibbonButton)this.m_BringForward.Items.Add(Lang.GetText("BringForward", ""));
			this.m_SendBackwardMenu = (RibbonButton)this.m_SendBackward.Items.Add(Lang.GetText("SendBackward", ""));
			this.m_BringToFront = (RibbonButton)this.m_BringForward.Items.Add(Lang.GetText("BringToFront", ""));
			this.m_SendToBack = (RibbonButton)this.m_SendBackward.Items.Add(Lang.GetText("SendToBack", ""));
		}

		/// <summary>
		/// Enables the arrange commands only while GetFirstObject finds an object, then lets the
		/// base class finish its own update.
		/// </summary>
		protected override void UpdateUI()
		{
			// The enable switch happens between BeginUpdate and EndUpdate so that both the groups
			// and the menu items change within one update.
			this.BeginUpdate();
			if (this.GetFirstObject() != null)
			{
				this.UpdateEnabled(true);
			}
			else
			{
				this.UpdateEnabled(false);
			}
			this.EndUpdate();
			base.UpdateUI();
		}

		/// <summary>
		/// SetGroups receives the same flag as the menu items, so the ribbon groups and the context
		/// entries in m_Menus change state together.
		/// </summary>
		protected void UpdateEnabled(bool enabled)
		{
			this.SetGroups(enabled);
			foreach (ToolStripItem menuItem in this.m_Menus)
			{
				menuItem.Enabled = enabled;
			}
		}

		/// <summary>
		/// The sender must be a RibbonButton, which holds for every button wired to this handler.
		/// For example, a Tag of GraphicsAlign.Top becomes its integer value and is cast back to
		/// Top before DoAlign runs.
		/// </summary>
		private void m_Left_Click(object sender, EventArgs e)
		{
            RibbonButton button = (RibbonButton)sender;
			this.DoAlign((GraphicsAlign)Conversions.ToInteger(button.Tag));
		}

		/// <summary>
		/// Steps each selected object one place forward in stacking order, all within a single undo
		/// step named BringForward.
		/// </summary>
		private void m_BringForward_Click(object sender, EventArgs e)
		{
			GraphicsEditorUndo graphicsEditorUndo = this.GetEditorUndo();
			graphicsEditorUndo.Begin("BringForward");
			foreach (GraphicsObject graphicsObject1 in this.m_Objects)
			{
				// Each object is added to the undo record as a MoveObject change just before
				// MoveForward changes its position.
				graphicsEditorUndo.Add(graphicsObject1, GraphicsEditorChangeType.MoveObject);
				graphicsObject1.MoveForward();
			}
			// Commit closes the step opened by Begin. Every object moved in the loop is undone
			// together.
			graphicsEditorUndo.Commit(false);
		}

		/// <summary>
		/// Same pattern as m_BringForward_Click, but calls MoveBack for each selected object.
		/// </summary>
		private void m_SendBackward_Click(object sender, EventArgs e)
		{
			GraphicsEditorUndo graphicsEditorUndo = this.GetEditorUndo();
			
			graphicsEditorUndo.Begin("SendBackward");
			foreach (GraphicsObject graphicsObject1 in this.m_Objects)
			{
				graphicsEditorUndo.Add(graphicsObject1, GraphicsEditorChangeType.MoveObject);
				graphicsObject1.MoveBack();
			}
			graphicsEditorUndo.Commit(false);
		}

		/// <summary>
		/// One undo step in which every selected object is sent to the back with MoveToBack.
		/// </summary>
		private void m_SendToBack_Click(object sender, EventArgs e)
		{
			GraphicsEditorUndo graphicsEditorUndo = this.GetEditorUndo();
			graphicsEditorUndo.Begin("SendToBack");
			foreach (GraphicsObject graphicsObject1 in this.m_Objects)
			{
				graphicsEditorUndo.Add(graphicsObject1, GraphicsEditorChangeType.MoveObject);
				graphicsObject1.MoveToBack();
			}
			graphicsEditorUndo.Commit(false);
		}

		/// <summary>
		/// One undo step in which every selected object is brought to the front with MoveToFront.
		/// </summary>
		private void m_BringToFront_Click(object sender, EventArgs e)
		{
			GraphicsEditorUndo graphicsEditorUndo = this.GetEditorUndo();
			graphicsEditorUndo.Begin("BringToFront");
			foreach (GraphicsObject graphicsObject1 in this.m_Objects)
			{
				graphicsEditorUndo.Add(graphicsObject1, GraphicsEditorChangeType.MoveObject);
				graphicsObject1.MoveToFront();
			}
			graphicsEditorUndo.Commit(false);
		}

		/// <summary>
		/// Docking can change both position and size, so the undo entry records both Location and
		/// Dimensions before any object is docked.
		/// </summary>
		private void DoDock(GraphicsDock t)
		{
			this.AddUndo("Dock " + t.ToString(), new string[]
			{
				"Location",
				"Dimensions"
			}, false);
			// Each selected object docks on its own using the same GraphicsDock value.
			foreach (GraphicsObject graphicsObject in this.m_Objects)
			{
				graphicsObject.Dock(t);
			}
			// Notifies the objects manager after every object has changed.
			this.m_ObjectsManager.DoSelectedObjectsChanged();
		}

		/// <summary>
		/// Moves the selection as one block so its bounding box lands on the alignment the
		/// composition computes. The objects keep their positions relative to each other.
		/// </summary>
		private void DoAlign(GraphicsAlign a)
		{
			// If any selected object is locked, the whole alignment is abandoned before an undo
			// entry is recorded, so nothing moves.
			foreach (GraphicsObject graphicsObject in this.m_Objects)
			{
				if (graphicsObject.Locked)
				{
					return;
				}
			}
			// Only Location is recorded, since alignment shifts X and Y but never sizes.
			this.AddUndo("Align " + a.ToString(), "Location", false);
			// The composition is taken from the first selected object only, so at least one object
			// must be selected. The others are aligned in that composition's terms.
			GraphicsCompositionRenderBase graphicsCompositionRenderBase = (GraphicsCompositionRenderBase)this.m_Objects[0].OwnerComposition;
			// The extent is the combined rectangle of all selected objects. It is the box that
			// gets aligned, not each object separately.
			GraphicsRectangleF extent = GraphicsObject.GetExtent(this.m_Objects, true);
			GraphicsRectangleF alignedExtent = graphicsCompositionRenderBase.Align(a, extent);
			foreach (GraphicsObject graphicsObject in this.m_Objects)
			{
				// Every object gets the same offset. For example, an extent at X 40 aligned to X
				// 10 moves each object by -30.
				graphicsObject.X += alignedExtent.X - extent.X;
				graphicsObject.Y += alignedExtent.Y - extent.Y;
			}
			this.m_ObjectsManager.DoSelectedObjectsChanged();
		}

		/// <summary>
		/// The sender must be a RibbonButton. Its Tag holds the GraphicsDock value set in the
		/// constructor, such as Fill for m_DockFill.
		/// </summary>
		private void m_DockRight_Click(object sender, EventArgs e)
		{
            RibbonButton button = (RibbonButton)sender;
			this.DoDock((GraphicsDock)Conversions.ToInteger(button.Tag));
		}

		/// <summary>
		/// Moves the selected objects into a newly added layer of the root composition and selects
		/// that layer. The whole change is one undo step named CreateGroup.
		/// </summary>
		private void m_Group_Click(object sender, EventArgs e)
		{
			// Sorting first fixes the order in which objects enter the new layer. The object first
			// in the sorted array goes to index 0.
			this.SortObjects();
			GraphicsObject[] allObjects = this.GetAllObjects();
			// With a null array, nothing happens, including the closing UpdateSelectedObjects
			// call.
			if (allObjects != null)
			{
				// The try/finally pairs EndObjectsUpdating with this call even if the grouping
				// throws.
				this.m_ObjectsManager.UI.BeginObjectsUpdating();
				try
				{
					// If the first selected object is already a LayerObject, no group is made, but
					// UpdateSelectedObjects still runs after the finally block.
					if (!(allObjects[0] is LayerObject))
					{
						// The owner layer and the root composition come from the first object
						// only. The later offset uses that owner's position for the whole group.
						LayerObject owner = (LayerObject)allObjects[0].OwnerComposition.GetOwner();
						GraphicsComposition rootComposition = (GraphicsComposition)allObjects[0].OwnerComposition.GetRootComposition();
						GraphicsEditorUndo editorUndo = this.GetEditorUndo();
						editorUndo.Begin("CreateGroup");
						// The new layer is added and recorded as an AddObject before any object
						// leaves its old composition.
						LayerObject layerObject = rootComposition.AddLayer();
						editorUndo.Add(layerObject, GraphicsEditorChangeType.AddObject);
						int index = 0;
						// Removals are recorded from the last object to the first, all before any
						// object actually moves.
						for (int i = allObjects.Length - 1; i >= 0; i--)
						{
							GraphicsObject graphicsObject = allObjects[i];
							editorUndo.Add(graphicsObject, GraphicsEditorChangeType.RemoveObject);
						}
						// The objects move first to last into increasing indexes, so the group
						// keeps the sorted order. Each object MoveTo returns is the one recorded
						// as added, not the original reference.
						foreach (GraphicsObject graphicsObject in allObjects)
						{
							GraphicsCompositionRenderBase graphicsCompositionRenderBase2 = (GraphicsCompositionRenderBase)graphicsObject.OwnerComposition;
							GraphicsObject movedObject = graphicsCompositionRenderBase2.MoveTo(graphicsObject, (GraphicsCompositionRenderBase)layerObject.Composition, index);
							editorUndo.Add(movedObject, GraphicsEditorChangeType.AddObject);
							index++;
						}
						// CropLayer runs after every object is inside the layer, so it sees the
						// complete content.
						layerObject.CropLayer();
						// The cropped layer is offset by the owner's position. For example, a
						// layer at X 20 inside an owner at X 100 ends at X 120.
						layerObject.X = layerObject.X + owner.X;
						layerObject.Y = layerObject.Y + owner.Y;
						editorUndo.Commit(false);
						// Locked is cleared after Commit, so this change is not part of the
						// CreateGroup undo step.
						layerObject.Locked = false;
						// The old selection is cleared so that only the new layer stays selected.
						rootComposition.Editor.UnselectAll(null);
						rootComposition.Editor.SelectObject(layerObject);
					}
				}
				finally
				{
					this.m_ObjectsManager.UI.EndObjectsUpdating();
				}
				// Runs outside the try, after updating has ended, so the manager reads the final
				// selection.
				this.m_ObjectsManager.UpdateSelectedObjects();
			}
		}

		/// <summary>
		/// Every item in this dropdown was built in SetupContextMenu with a Tag copied from a
		/// ribbon button. That Tag is converted the same way the ribbon align handler does.
		/// </summary>
		private void m_AlignCMenu_DropDownItemClicked(object sender, ToolStripItemClickedEventArgs e)
		{
			ToolStripItem clickedItem = e.ClickedItem;
			this.DoAlign((GraphicsAlign)Conversions.ToInteger(clickedItem.Tag));
		}

		/// <summary>
		/// Converts the clicked sub-item's copied Tag into a GraphicsDock and runs the same DoDock
		/// path as the ribbon buttons.
		/// </summary>
		private void m_DockCMenu_DropDownItemClicked(object sender, ToolStripItemClickedEventArgs e)
		{
			ToolStripItem clickedItem = e.ClickedItem;
			this.DoDock((GraphicsDock)Conversions.ToInteger(clickedItem.Tag));
		}

		/// <summary>
		/// Backing stores for the wired properties above. They are assigned only through those
		/// setters, so handler subscriptions stay in step with the stored control.
		/// </summary>
		private C1.Win.C1Ribbon.RibbonButton _m_Left;
		
		private C1.Win.C1Ribbon.RibbonButton _m_Center;
		
		private C1.Win.C1Ribbon.RibbonButton _m_Right;
		
		private C1.Win.C1Ribbon.RibbonButton _m_Top;
		
		private C1.Win.C1Ribbon.RibbonButton _m_Middle;
		
		private C1.Win.C1Ribbon.RibbonButton _m_Bottom;
		
		private C1.Win.C1Ribbon.RibbonSplitButton _m_BringForward;
		
		private C1.Win.C1Ribbon.RibbonSplitButton _m_SendBackward;
		
		private C1.Win.C1Ribbon.RibbonButton _m_BringToFront;
		
		private C1.Win.C1Ribbon.RibbonButton _m_SendToBack;
		
		private C1.Win.C1Ribbon.RibbonButton _m_BringForwardMenu;
		
		private C1.Win.C1Ribbon.RibbonButton _m_SendBackwardMenu;
		
		private ToolStripMenuItem _m_BringForwardCMenu;
		
		private ToolStripMenuItem _m_SendBackwardCMenu;
		
		private ToolStripItem _m_BringToFrontCMenu;
		
		private ToolStripItem _m_SendToBackCMenu;
		
		private ToolStripItem _m_BringForwardCMenu2;
		
		private ToolStripItem _m_SendBackwardCMenu2;
		
		private UIRenderTarget _m_RenderTarget;
		
		private C1.Win.C1Ribbon.RibbonButton _m_DockTop;
		
		private C1.Win.C1Ribbon.RibbonButton _m_DockFill;
		
		private C1.Win.C1Ribbon.RibbonButton _m_DockLeft;
		
		private C1.Win.C1Ribbon.RibbonButton _m_DockRight;
		
		private C1.Win.C1Ribbon.RibbonButton _m_DockBottom;
		
		private C1.Win.C1Ribbon.RibbonButton _m_Group;

		private ToolStripItem _m_GroupMenu;

		private ToolStripMenuItem _m_AlignCMenu;

		private ToolStripMenuItem _m_DockCMenu;
	}
}
