/*
 * Connects the title editor's render surface, layer/object list, layer buttons, ribbon undo/redo
 * and clipboard controls, and a context menu to the editor objects of a graphics composition. The
 * root composition's editor holds the selected layers, and each LayerObject has its own
 * composition whose editor holds the selected objects inside that layer. Mouse, key and list
 * events are turned into calls on these editors, and UpdateSelectedObjects then copies the
 * editors' selection back into the list and raises SelectedObjectsChanged. Undo state comes from
 * the root composition's undo history and is refreshed through GraphicsUserInterface events.
 * SetInstance must run before the input handlers, because they read m_Composition and m_Instance.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Threading;
using System.Windows.Forms;
using C1.Win.C1Ribbon;
using GraphicsEngine;
using GraphicsUI;
using Microsoft.VisualBasic.CompilerServices;
namespace TitleEditor
{
	/// <summary>
	/// Each property setter below moves its event handlers from the old control to the new one, so
	/// assigning a control here is all the wiring it needs.
	/// </summary>
	public class UIObjectsManager : UIManagerBase
	{
		/// <summary>
		/// Raised for the Home key. The handler gets the original KeyEventArgs.
		/// </summary>
		public delegate void FunctionKeyPressEventHandler(object sender, KeyEventArgs e);
		/// <summary>
		/// Raised after the selection shown in the object list has been rebuilt from the editors,
		/// and when Refresh or SetInstance is called.
		/// </summary>
		public delegate void SelectedObjectsChangedEventHandler(object sender, EventArgs e);

		/// <summary>
		/// Re-raises GraphicsUserInterface.ObjectsEdited with the sender and arguments that event
		/// supplied.
		/// </summary>
		public delegate void SelectedObjectsEditedEventHandler(object sender, EventArgs e);

		private UIRenderTarget _m_RenderTarget;
		private UIObjectList _m_ObjectsList;
		private UIButton _m_AddLayer;
		private UIButton _m_RemoveLayer;
		private C1Ribbon _m_Ribbon;
		private SelectedObjectsChangedEventHandler SelectedObjectsChangedEvent;
		private SelectedObjectsEditedEventHandler SelectedObjectsEditedEvent;
		private FunctionKeyPressEventHandler FunctionKeyPressEvent;
		/// <summary>
		/// Ribbon label that shows the pointer position in the coordinates of the first selected
		/// layer while the mouse moves.
		/// </summary>
		private RibbonLabel m_Position;
		private GraphicsUserInterface _m_UI;
		private RibbonSplitButton _m_Undo;
		private RibbonSplitButton _m_Redo;
		private RibbonButton _m_Cut;
		private RibbonButton _m_Copy;
		private RibbonButton _m_Paste;
		private RibbonSplitButton _m_UndoBig;
		private RibbonSplitButton _m_RedoBig;
		private RibbonButton _m_CutBig;
		private RibbonButton _m_CopyBig;
		private RibbonButton _m_PasteBig;
		/// <summary>
		/// The instance and its composition are set together by SetInstance. m_Composition is the
		/// root composition, whose objects include the layers.
		/// </summary>
		private GraphicsInstance m_Instance;
		private GraphicsComposition m_Composition;
		private ToolStripItem _m_CutMenu;
		private ToolStripItem _m_CopyMenu;
		private ToolStripItem _m_PasteMenu;
		private ContextMenuStrip m_ContextMenu;
		/// <summary>
		/// The text input window opened by the last double-click on a text-like object. A new
		/// double-click closes it before opening another.
		/// </summary>
		private frmTextInput m_TextInput;

		public virtual UIRenderTarget m_RenderTarget
		{
			get
			{
				return _m_RenderTarget;
			}
			// The setter is synchronized on this instance. Removing a newly built delegate still
			// detaches the earlier one, because delegates compare equal when they share target and
			// method.
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				// The handlers are built before the swap so the same delegate values serve both
				// removal from the old control and attachment to the new one.
				KeyEventHandler keyDownHandler = new KeyEventHandler(m_RenderTarget_KeyDown);
				PreviewKeyDownEventHandler previewKeyDownHandler = new PreviewKeyDownEventHandler(m_RenderTarget_PreviewKeyDown);
				MouseEventHandler mouseDownHandler = new MouseEventHandler(m_RenderTarget_MouseDown);
				MouseEventHandler mouseMoveHandler = new MouseEventHandler(m_RenderTarget_MouseMove);
				MouseEventHandler mouseUpHandler = new MouseEventHandler(m_RenderTarget_MouseUp);
				KeyPressEventHandler keyPressHandler = new KeyPressEventHandler(m_RenderTarget_KeyPress);
				MouseEventHandler mouseDoubleClickHandler = new MouseEventHandler(m_RenderTarget_MouseDoubleClick);
				UIRenderTarget uIRenderTarget = _m_RenderTarget;
				if (uIRenderTarget != null)
				{
					uIRenderTarget.KeyDown -= keyDownHandler;
					uIRenderTarget.PreviewKeyDown -= previewKeyDownHandler;
					uIRenderTarget.MouseDown -= mouseDownHandler;
					uIRenderTarget.MouseMove -= mouseMoveHandler;
					uIRenderTarget.MouseUp -= mouseUpHandler;
					uIRenderTarget.KeyPress -= keyPressHandler;
					uIRenderTarget.MouseDoubleClick -= mouseDoubleClickHandler;
				}
				// Assigning null just detaches from the old render target and leaves nothing
				// attached.
				_m_RenderTarget = value;
				uIRenderTarget = _m_RenderTarget;
				if (uIRenderTarget != null)
				{
					uIRenderTarget.KeyDown += keyDownHandler;
					uIRenderTarget.PreviewKeyDown += previewKeyDownHandler;
					uIRenderTarget.MouseDown += mouseDownHandler;
					uIRenderTarget.MouseMove += mouseMoveHandler;
					uIRenderTarget.MouseUp += mouseUpHandler;
					uIRenderTarget.KeyPress += keyPressHandler;
					uIRenderTarget.MouseDoubleClick += mouseDoubleClickHandler;
				}
			}
		}

		public virtual UIObjectList m_ObjectsList
		{
			get
			{
				return _m_ObjectsList;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				// The object list shares the render target's key handlers, so arrow, Delete, Home
				// and typed keys act the same whichever of the two has focus.
				KeyEventHandler keyDownHandler = new KeyEventHandler(m_RenderTarget_KeyDown);
				KeyPressEventHandler keyPressHandler = new KeyPressEventHandler(m_RenderTarget_KeyPress);
				UIObjectList.VisibilityChangedEventHandler visibilityChangedHandler = new UIObjectList.VisibilityChangedEventHandler(m_Objects_VisibilityChanged);
				UIObjectList.ObjectClickEventHandler objectClickHandler = new UIObjectList.ObjectClickEventHandler(m_Objects_ObjectClick);
				UIObjectList.ObjectClickUpEventHandler objectClickUpHandler = new UIObjectList.ObjectClickUpEventHandler(m_ObjectsList_ObjectClickUp);
				UIObjectList.ObjectDraggedEventHandler objectDraggedHandler = new UIObjectList.ObjectDraggedEventHandler(m_ObjectsList_ObjectDragged);
				UIObjectList.ObjectNameChangedEventHandler objectNameChangedHandler = new UIObjectList.ObjectNameChangedEventHandler(m_ObjectsList_ObjectNameChanged);
				UIObjectList.MenuClickEventHandler menuClickHandler = new UIObjectList.MenuClickEventHandler(m_ObjectsList_MenuClick);
				EventHandler sizeChangedHandler = new EventHandler(m_ObjectsList_SizeChanged);
				PreviewKeyDownEventHandler previewKeyDownHandler = new PreviewKeyDownEventHandler(m_RenderTarget_PreviewKeyDown);
				// Detach-then-attach keeps exactly one subscription per handler even when the same
				// list is assigned twice.
				UIObjectList uIObjectList = _m_ObjectsList;
				if (uIObjectList != null)
				{
					uIObjectList.PreviewKeyDown -= previewKeyDownHandler;
					uIObjectList.KeyDown -= keyDownHandler;
					uIObjectList.KeyPress -= keyPressHandler;
					uIObjectList.VisibilityChanged -= visibilityChangedHandler;
					uIObjectList.ObjectClick -= objectClickHandler;
					uIObjectList.ObjectClickUp -= objectClickUpHandler;
					uIObjectList.ObjectDragged -= objectDraggedHandler;
					uIObjectList.ObjectNameChanged -= objectNameChangedHandler;
					uIObjectList.MenuClick -= menuClickHandler;
					uIObjectList.SizeChanged -= sizeChangedHandler;
				}
				_m_ObjectsList = value;
				uIObjectList = _m_ObjectsList;
				if (uIObjectList != null)
				{
					uIObjectList.PreviewKeyDown += previewKeyDownHandler;
					uIObjectList.KeyDown += keyDownHandler;
					uIObjectList.KeyPress += keyPressHandler;
					uIObjectList.VisibilityChanged += visibilityChangedHandler;
					uIObjectList.ObjectClick += objectClickHandler;
					uIObjectList.ObjectClickUp += objectClickUpHandler;
					uIObjectList.ObjectDragged += objectDraggedHandler;
					uIObjectList.ObjectNameChanged += objectNameChangedHandler;
					uIObjectList.MenuClick += menuClickHandler;
					uIObjectList.SizeChanged += sizeChangedHandler;
				}
			}
		}

		public virtual UIButton m_AddLayer
		{
			get
			{
				return _m_AddLayer;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler val = new EventHandler(m_AddLayer_Click);
				UIButton uIButton = _m_AddLayer;
				if (uIButton != null)
				{
					((Control)uIButton).Click -= val;
				}
				_m_AddLayer = value;
				uIButton = _m_AddLayer;
				if (uIButton != null)
				{
					((Control)uIButton).Click += val;
				}
			}
		}

		public virtual UIButton m_RemoveLayer
		{
			get
			{
				return _m_RemoveLayer;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler val = new EventHandler(m_RemoveLayer_Click);
				UIButton uIButton = _m_RemoveLayer;
				if (uIButton != null)
				{
					((Control)uIButton).Click -= val;
				}
				_m_RemoveLayer = value;
				uIButton = _m_RemoveLayer;
				if (uIButton != null)
				{
					((Control)uIButton).Click += val;
				}
			}
		}

		public virtual C1Ribbon m_Ribbon
		{
			get
			{
				return _m_Ribbon;
			}
			// The ribbon needs no handlers, so this setter only stores the value.
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				_m_Ribbon = value;
			}
		}

		public event SelectedObjectsChangedEventHandler SelectedObjectsChanged
		{
			// Event subscription uses a lock-free compare-and-swap loop: it combines the handler
			// with the delegate it last read and retries if another thread replaced the field in
			// between.
			add
			{
				SelectedObjectsChangedEventHandler current = SelectedObjectsChangedEvent;
				SelectedObjectsChangedEventHandler expected;
				do
				{
					expected = current;
					SelectedObjectsChangedEventHandler updated = (SelectedObjectsChangedEventHandler)Delegate.Combine(expected, value);
					// CompareExchange returns the value it found. The loop ends only when that
					// value is the one the combined delegate was built from, which means the swap
					// took effect.
					current = Interlocked.CompareExchange(ref SelectedObjectsChangedEvent, updated, expected);
				}
				while (current != expected);
			}
			remove
			{
				// Removal uses the same retry loop with Delegate.Remove. Removing a handler that
				// was never added leaves the delegate unchanged.
				SelectedObjectsChangedEventHandler current = SelectedObjectsChangedEvent;
				SelectedObjectsChangedEventHandler expected;
				do
				{
					expected = current;
					SelectedObjectsChangedEventHandler updated = (SelectedObjectsChangedEventHandler)Delegate.Remove(expected, value);
					current = Interlocked.CompareExchange(ref SelectedObjectsChangedEvent, updated, expected);
				}
				while (current != expected);
			}
		}

		public event SelectedObjectsEditedEventHandler SelectedObjectsEdited
		{
			add
			{
				SelectedObjectsEditedEventHandler current = SelectedObjectsEditedEvent;
				SelectedObjectsEditedEventHandler expected;
				do
				{
					expected = current;
					SelectedObjectsEditedEventHandler updated = (SelectedObjectsEditedEventHandler)Delegate.Combine(expected, value);
					current = Interlocked.CompareExchange(ref SelectedObjectsEditedEvent, updated, expected);
				}
				while (current != expected);
			}
			remove
			{
				SelectedObjectsEditedEventHandler current = SelectedObjectsEditedEvent;
				SelectedObjectsEditedEventHandler expected;
				do
				{
					expected = current;
					SelectedObjectsEditedEventHandler updated = (SelectedObjectsEditedEventHandler)Delegate.Remove(expected, value);
					current = Interlocked.CompareExchange(ref SelectedObjectsEditedEvent, updated, expected);
				}
				while (current != expected);
			}
		}

		public event FunctionKeyPressEventHandler FunctionKeyPress
		{
			add
			{
				FunctionKeyPressEventHandler current = FunctionKeyPressEvent;
				FunctionKeyPressEventHandler expected;
				do
				{
					expected = current;
					FunctionKeyPressEventHandler updated = (FunctionKeyPressEventHandler)Delegate.Combine(expected, value);
					current = Interlocked.CompareExchange(ref FunctionKeyPressEvent, updated, expected);
				}
				while (current != expected);
			}
			remove
			{
				FunctionKeyPressEventHandler current = FunctionKeyPressEvent;
				FunctionKeyPressEventHandler expected;
				do
				{
					expected = current;
					FunctionKeyPressEventHandler updated = (FunctionKeyPressEventHandler)Delegate.Remove(expected, value);
					current = Interlocked.CompareExchange(ref FunctionKeyPressEvent, updated, expected);
				}
				while (current != expected);
			}
		}

		public virtual GraphicsUserInterface m_UI
		{
			get
			{
				return _m_UI;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				// Undo updates, applied undos, object changes, confirmations, errors and edits
				// reported by the graphics user interface all come back to this manager through
				// these handlers.
				GraphicsUserInterface.UndoUpdatedEventHandler undoUpdatedHandler = new GraphicsUserInterface.UndoUpdatedEventHandler(m_UI_UndoUpdated);
				GraphicsUserInterface.UndoAppliedEventHandler undoAppliedHandler = new GraphicsUserInterface.UndoAppliedEventHandler(m_UI_UndoApplied);
				GraphicsUserInterface.ObjectsChangedEventHandler objectsChangedHandler = new GraphicsUserInterface.ObjectsChangedEventHandler(m_UI_ObjectsChanged);
				GraphicsUserInterface.ShowConfirmationEventHandler showConfirmationHandler = new GraphicsUserInterface.ShowConfirmationEventHandler(m_UI_ShowConfirmation);
				GraphicsUserInterface.ShowErrorEventHandler showErrorHandler = new GraphicsUserInterface.ShowErrorEventHandler(m_UI_ShowError);
				GraphicsUserInterface.ObjectsEditedEventHandler objectsEditedHandler = new GraphicsUserInterface.ObjectsEditedEventHandler(m_UI_ObjectsEdited);
				GraphicsUserInterface uI = _m_UI;
				if (uI != null)
				{
					uI.UndoUpdated -= undoUpdatedHandler;
					uI.UndoApplied -= undoAppliedHandler;
					uI.ObjectsChanged -= objectsChangedHandler;
					uI.ShowConfirmation -= showConfirmationHandler;
					uI.ShowError -= showErrorHandler;
					uI.ObjectsEdited -= objectsEditedHandler;
				}
				_m_UI = value;
				uI = _m_UI;
				if (uI != null)
				{
					uI.UndoUpdated += undoUpdatedHandler;
					uI.UndoApplied += undoAppliedHandler;
					uI.ObjectsChanged += objectsChangedHandler;
					uI.ShowConfirmation += showConfirmationHandler;
					uI.ShowError += showErrorHandler;
					uI.ObjectsEdited += objectsEditedHandler;
				}
			}
		}

		public virtual RibbonSplitButton m_Undo
		{
			get
			{
				return _m_Undo;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				// Both undo buttons, the small one and the big one, rebuild their drop-down in
				// m_Undo_DropDown and undo one step on click.
				EventHandler dropDownHandler = new EventHandler(m_Undo_DropDown);
				EventHandler clickHandler = new EventHandler(m_Undo_Click);
				RibbonSplitButton ribbonSplitButton = _m_Undo;
				if (ribbonSplitButton != null)
				{
					((RibbonDropDownBase)ribbonSplitButton).DropDown -= dropDownHandler;
					ribbonSplitButton.Click -= clickHandler;
				}
				_m_Undo = value;
				ribbonSplitButton = _m_Undo;
				if (ribbonSplitButton != null)
				{
					((RibbonDropDownBase)ribbonSplitButton).DropDown += dropDownHandler;
					ribbonSplitButton.Click += clickHandler;
				}
			}
		}

		public virtual RibbonSplitButton m_Redo
		{
			get
			{
				return _m_Redo;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				// Redo buttons share the undo drop-down handler. ConfigureUndoDropdown compares
				// the sender with m_Redo and m_RedoBig to list redo items instead.
				EventHandler dropDownHandler = new EventHandler(m_Undo_DropDown);
				EventHandler clickHandler = new EventHandler(m_Redo_Click);
				RibbonSplitButton ribbonSplitButton = _m_Redo;
				if (ribbonSplitButton != null)
				{
					((RibbonDropDownBase)ribbonSplitButton).DropDown -= dropDownHandler;
					ribbonSplitButton.Click -= clickHandler;
				}
				_m_Redo = value;
				ribbonSplitButton = _m_Redo;
				if (ribbonSplitButton != null)
				{
					((RibbonDropDownBase)ribbonSplitButton).DropDown += dropDownHandler;
					ribbonSplitButton.Click += clickHandler;
				}
			}
		}

		public virtual RibbonButton m_Cut
		{
			get
			{
				return _m_Cut;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				// All nine cut, copy and paste controls (ribbon, big ribbon and context menu) are
				// wired to m_Cut_Click, which picks the action by comparing the sender.
				EventHandler val = new EventHandler(m_Cut_Click);
				RibbonButton ribbonButton = _m_Cut;
				if (ribbonButton != null)
				{
					((RibbonItem)ribbonButton).Click -= val;
				}
				_m_Cut = value;
				ribbonButton = _m_Cut;
				if (ribbonButton != null)
				{
					((RibbonItem)ribbonButton).Click += val;
				}
			}
		}

		public virtual RibbonButton m_Copy
		{
			get
			{
				return _m_Copy;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler val = new EventHandler(m_Cut_Click);
				RibbonButton ribbonButton = _m_Copy;
				if (ribbonButton != null)
				{
					((RibbonItem)ribbonButton).Click -= val;
				}
				_m_Copy = value;
				ribbonButton = _m_Copy;
				if (ribbonButton != null)
				{
					((RibbonItem)ribbonButton).Click += val;
				}
			}
		}

		public virtual RibbonButton m_Paste
		{
			get
			{
				return _m_Paste;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler val = new EventHandler(m_Cut_Click);
				RibbonButton ribbonButton = _m_Paste;
				if (ribbonButton != null)
				{
					((RibbonItem)ribbonButton).Click -= val;
				}
				_m_Paste = value;
				ribbonButton = _m_Paste;
				if (ribbonButton != null)
				{
					((RibbonItem)ribbonButton).Click += val;
				}
			}
		}

		public virtual RibbonSplitButton m_UndoBig
		{
			get
			{
				return _m_UndoBig;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler dropDownHandler = new EventHandler(m_Undo_DropDown);
				EventHandler clickHandler = new EventHandler(m_Undo_Click);
				RibbonSplitButton ribbonSplitButton = _m_UndoBig;
				if (ribbonSplitButton != null)
				{
					((RibbonDropDownBase)ribbonSplitButton).DropDown -= dropDownHandler;
					ribbonSplitButton.Click -= clickHandler;
				}
				_m_UndoBig = value;
				ribbonSplitButton = _m_UndoBig;
				if (ribbonSplitButton != null)
				{
					((RibbonDropDownBase)ribbonSplitButton).DropDown += dropDownHandler;
					ribbonSplitButton.Click += clickHandler;
				}
			}
		}

		public virtual RibbonSplitButton m_RedoBig
		{
			get
			{
				return _m_RedoBig;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler dropDownHandler = new EventHandler(m_Undo_DropDown);
				EventHandler clickHandler = new EventHandler(m_Redo_Click);
				RibbonSplitButton ribbonSplitButton = _m_RedoBig;
				if (ribbonSplitButton != null)
				{
					((RibbonDropDownBase)ribbonSplitButton).DropDown -= dropDownHandler;
					ribbonSplitButton.Click -= clickHandler;
				}
				_m_RedoBig = value;
				ribbonSplitButton = _m_RedoBig;
				if (ribbonSplitButton != null)
				{
					((RibbonDropDownBase)ribbonSplitButton).DropDown += dropDownHandler;
					ribbonSplitButton.Click += clickHandler;
				}
			}
		}

		public virtual RibbonButton m_CutBig
		{
			get
			{
				return _m_CutBig;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler val = new EventHandler(m_Cut_Click);
				RibbonButton ribbonButton = _m_CutBig;
				if (ribbonButton != null)
				{
					((RibbonItem)ribbonButton).Click -= val;
				}
				_m_CutBig = value;
				ribbonButton = _m_CutBig;
				if (ribbonButton != null)
				{
					((RibbonItem)ribbonButton).Click += val;
				}
			}
		}

		public virtual RibbonButton m_CopyBig
		{
			get
			{
				return _m_CopyBig;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler val = new EventHandler(m_Cut_Click);
				RibbonButton ribbonButton = _m_CopyBig;
				if (ribbonButton != null)
				{
					((RibbonItem)ribbonButton).Click -= val;
				}
				_m_CopyBig = value;
				ribbonButton = _m_CopyBig;
				if (ribbonButton != null)
				{
					((RibbonItem)ribbonButton).Click += val;
				}
			}
		}

		public virtual RibbonButton m_PasteBig
		{
			get
			{
				return _m_PasteBig;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler val = new EventHandler(m_Cut_Click);
				RibbonButton ribbonButton = _m_PasteBig;
				if (ribbonButton != null)
				{
					((RibbonItem)ribbonButton).Click -= val;
				}
				_m_PasteBig = value;
				ribbonButton = _m_PasteBig;
				if (ribbonButton != null)
				{
					((RibbonItem)ribbonButton).Click += val;
				}
			}
		}

		public virtual ToolStripItem m_CutMenu
		{
			get
			{
				return _m_CutMenu;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler val = new EventHandler(m_Cut_Click);
				ToolStripItem toolStripItem = _m_CutMenu;
				if (toolStripItem != null)
				{
					toolStripItem.Click -= val;
				}
				_m_CutMenu = value;
				toolStripItem = _m_CutMenu;
				if (toolStripItem != null)
				{
					toolStripItem.Click += val;
				}
			}
		}

		public virtual ToolStripItem m_CopyMenu
		{
			get
			{
				return _m_CopyMenu;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler clickHandler = new EventHandler(m_Cut_Click);
				ToolStripItem toolStripItem = _m_CopyMenu;
				if (toolStripItem != null)
				{
					toolStripItem.Click -= clickHandler;
				}
				_m_CopyMenu = value;
				toolStripItem = _m_CopyMenu;
				if (toolStripItem != null)
				{
					toolStripItem.Click += clickHandler;
				}
			}
		}

		public virtual ToolStripItem m_PasteMenu
		{
			get
			{
				return _m_PasteMenu;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler val = new EventHandler(m_Cut_Click);
				ToolStripItem toolStripItem = _m_PasteMenu;
				if (toolStripItem != null)
				{
					toolStripItem.Click -= val;
				}
				_m_PasteMenu = value;
				toolStripItem = _m_PasteMenu;
				if (toolStripItem != null)
				{
					toolStripItem.Click += val;
				}
			}
		}

		/// <summary>
		/// Read-only access to the graphics user interface obtained in the constructor.
		/// </summary>
		public GraphicsUserInterface UI
		{
			get
			{
				return m_UI;
			}
		}

		/// <summary>
		/// The composition is detached from the object list before the base disposal runs.
		/// </summary>
		protected override void DisposeInternal()
		{
			m_ObjectsList.Composition = null;
			base.DisposeInternal();
		}

		/// <summary>
		/// m_UI is assigned first so its events are connected before the other controls are
		/// attached.
		/// </summary>
		public UIObjectsManager(GraphicsFactory fac, UIRenderTarget rt, UIObjectList ol, UIButton addLayer, UIButton removeLayer, C1Ribbon rb, RibbonLabel pos, RibbonSplitButton undo, RibbonSplitButton redo, RibbonButton cut, RibbonButton copy, RibbonButton paste, RibbonSplitButton undoBig, RibbonSplitButton redoBig, RibbonButton cutBig, RibbonButton copyBig, RibbonButton pasteBig)
		{
			m_UI = fac.Device.GetUserInterface();
			m_Position = pos;
			m_RenderTarget = rt;
			m_ObjectsList = ol;
			m_AddLayer = addLayer;
			m_RemoveLayer = removeLayer;
			m_Ribbon = rb;
			m_Cut = cut;
			m_Copy = copy;
			m_Paste = paste;
			// The four undo/redo buttons must be assigned before UpdateUndo, which sets their
			// Enabled flags. With no selected layer, all four start disabled.
			m_Undo = undo;
			m_Redo = redo;
			m_CutBig = cutBig;
			m_CopyBig = copyBig;
			m_PasteBig = pasteBig;
			m_UndoBig = undoBig;
			m_RedoBig = redoBig;
			UpdateUndo();
		}

		/// <summary>
		/// Keeps the menu for ShowContextMenu and adds localized Cut, Copy and Paste items. Their
		/// setters connect them to m_Cut_Click.
		/// </summary>
		public override void SetupContextMenu(ContextMenuStrip ctx)
		{
			m_ContextMenu = ctx;
			m_CutMenu = ctx.Items.Add(Lang.GetText("Cut"));
			m_CopyMenu = ctx.Items.Add(Lang.GetText("Copy"));
			m_PasteMenu = ctx.Items.Add(Lang.GetText("Paste"));
		}

		/// <summary>
		/// Returns the first selected layer's editor when it has selected objects, otherwise the
		/// root editor, whose selection is the layers. Returns null when no layer is selected, so
		/// arrow and Delete keys then do nothing.
		/// </summary>
		private GraphicsEditor GetSelectedEditor()
		{
			GraphicsEditor graphicsEditor = GetLayerEditor();
			if (graphicsEditor != null && graphicsEditor.SelectedCount == 0)
			{
				graphicsEditor = m_Composition.Editor;
			}
			return graphicsEditor;
		}

		/// <summary>
		/// Editor of the composition inside the first selected layer, or null when no layer is
		/// selected.
		/// </summary>
		private GraphicsEditor GetLayerEditor()
		{
			LayerObject firstSelectedLayer = GetFirstSelectedLayer();
			GraphicsEditor result;
			if (firstSelectedLayer != null)
			{
				result = firstSelectedLayer.Composition.Editor;
			}
			else
			{
				result = null;
			}
			return result;
		}

		/// <summary>
		/// Only Home, the four arrows and Delete do anything here. Other keys, including the listed
		/// Select to Insert group, fall through without setting Handled.
		/// </summary>
		private void m_RenderTarget_KeyDown(object sender, KeyEventArgs e)
		{
			switch (e.KeyData)
			{
			default:
				return;
			// If nobody subscribes to FunctionKeyPress, Home is ignored.
			case Keys.Home:
			{
				FunctionKeyPressEventHandler functionKeyPressEvent = FunctionKeyPressEvent;
				if (functionKeyPressEvent != null)
				{
					functionKeyPressEvent.Invoke(this, e);
					return;
				}
				break;
			}
			case Keys.Left:
			case Keys.Up:
			case Keys.Right:
			case Keys.Down:
			case Keys.Delete:
			{
				GraphicsEditor selectedEditor = GetSelectedEditor();
				if (selectedEditor == null)
				{
					break;
				}
				GraphicsCommandKey c;
				// The inner switch maps each key to a GraphicsCommandKey. Only Delete reaches the
				// default branch, so None is never sent in practice.
				switch (e.KeyData)
				{
				default:
					c = GraphicsCommandKey.None;
					if (e.KeyData != Keys.Delete)
					{
						break;
					}
					c = GraphicsCommandKey.Delete;
					break;
				case Keys.Left:
					c = GraphicsCommandKey.Left;
					break;
				case Keys.Up:
					c = GraphicsCommandKey.Up;
					break;
				case Keys.Right:
					c = GraphicsCommandKey.Right;
					break;
				case Keys.Down:
					c = GraphicsCommandKey.Down;
					break;
				}
				selectedEditor.CommandPress(c);
				// Marking the key handled keeps the control from processing the arrow or Delete
				// key itself after the editor has moved or deleted the selection.
				e.Handled = true;
				// The command may move or remove selected objects, so the list selection is
				// rebuilt from the editors.
				UpdateSelectedObjects();
				return;
			}
			case Keys.Select:
			case Keys.Print:
			case Keys.Execute:
			case Keys.Snapshot:
			case Keys.Insert:
				break;
			}
		}

		private void m_RenderTarget_PreviewKeyDown(object sender, PreviewKeyDownEventArgs e)
		{
			// Keys.Left to Keys.Down is the four arrow keys. Marking them as input keys makes
			// WinForms deliver them to KeyDown instead of using them to move focus.
			if (e.KeyCode >= Keys.Left && e.KeyCode <= Keys.Down)
			{
				e.IsInputKey = true;
			}
		}

		/// <summary>
		/// Must be called before any mouse or key input reaches the handlers. The list is pointed
		/// at the new composition, listeners are told the selection changed, and the undo buttons
		/// are refreshed for it.
		/// </summary>
		public void SetInstance(GraphicsInstance c)
		{
			m_Instance = c;
			m_Composition = c.Composition;
			m_ObjectsList.Composition = m_Composition;
			OnSelectedObjectsChanged();
			UpdateUndo();
		}

		protected void OnSelectedObjectsChanged()
		{
			// The delegate is copied to a local so a concurrent unsubscribe cannot make it null
			// between the check and the call.
			SelectedObjectsChangedEventHandler selectedObjectsChangedEvent = SelectedObjectsChangedEvent;
			if (selectedObjectsChangedEvent != null)
			{
				selectedObjectsChangedEvent.Invoke(this, EventArgs.Empty);
			}
		}

		public void Refresh()
		{
			OnSelectedObjectsChanged();
		}

		public GraphicsObject[] GetSelectedObjects()
		{
			return m_ObjectsList.SelectedObjects;
		}

		public GraphicsObject[] GetSelectedLayers()
		{
			return m_ObjectsList.SelectedLayers;
		}

		/// <summary>
		/// Prefers the first selected object inside a layer. Only when none is selected does it
		/// return the first selected layer, and null when neither exists.
		/// </summary>
		public GraphicsObject GetFirstSelectedObject()
		{
			GraphicsObject result;
			foreach (GraphicsObject graphicsObject in GetSelectedObjects())
			{
				result = graphicsObject;
				return result;
			}
			foreach (GraphicsObject graphicsObject2 in GetSelectedLayers())
			{
				result = graphicsObject2;
				return result;
			}
			result = null;
			return result;
		}

		public void UpdateSelectedObjects()
		{
			m_ObjectsList.UnselectAll();
			// When the root editor has no selected layer, the first object of the composition is
			// selected so a layer stays active. If the composition has no objects, the selection
			// stays empty.
			if (m_Composition.Editor.SelectedCount == 0)
			{
				GraphicsObject[] objects = m_Composition.Objects;
				if (objects != null)
				{
					if (objects.Length != 0)
					{
						m_Composition.Editor.SelectObject(objects[0]);
					}
				}
			}
			// The loop treats each object selected in the root editor as a LayerObject. It selects
			// the layer in the list and then every object selected inside that layer's own editor.
			foreach (LayerObject layerObject in m_Composition.Editor.SelectedObjects)
			{
				m_ObjectsList.SelectObject(layerObject);
				foreach (GraphicsObject graphicsObject in layerObject.Composition.Editor.SelectedObjects)
				{
					m_ObjectsList.SelectObject(graphicsObject);
				}
			}
			// Raises SelectedObjectsChanged and then calls UpdateUI on the base.
			DoSelectedObjectsChanged();
		}

		public void DoSelectedObjectsChanged()
		{
			OnSelectedObjectsChanged();
			UpdateUI();
		}

		/// <summary>
		/// Collects objects selected inside every selected layer whose runtime type is t or derives
		/// from t. For example, with t = typeof(GraphicsObject), every selected object in every
		/// selected layer is returned.
		/// </summary>
		public GraphicsObject[] GetSelectedObjectsOfType(Type t)
		{
			List<GraphicsObject> list = new List<GraphicsObject>();
			GraphicsObject[] selectedLayers = m_ObjectsList.SelectedLayers;
			foreach (GraphicsObject graphicsObject in selectedLayers)
			{
				foreach (GraphicsObject selectedObject in ((LayerObject)graphicsObject).Composition.Editor.SelectedObjects)
				{
					if (t.IsAssignableFrom(selectedObject.GetType()))
					{
						list.Add(selectedObject);
					}
				}
			}
			return list.ToArray();
		}

		public LayerObject GetFirstSelectedLayer()
		{
			return m_ObjectsList.GetFirstSelectedLayer();
		}

		/// <summary>
		/// Gives the order in which layers are offered a mouse press. The first selected layer
		/// comes first and then every layer from the end of the Objects array back to the start, so
		/// the first selected layer is listed twice.
		/// </summary>
		public LayerObject[] GetAllLayersSelectionOrder()
		{
			List<LayerObject> list = new List<LayerObject>();
			LayerObject firstSelectedLayer = GetFirstSelectedLayer();
			if (firstSelectedLayer != null)
			{
				list.Add(firstSelectedLayer);
			}
			GraphicsObject[] objects = m_Composition.Objects;
			for (int i = objects.Length - 1; i >= 0; i--)
			{
				if (objects[i] is LayerObject)
				{
					list.Add((LayerObject)objects[i]);
				}
			}
			return list.ToArray();
		}

		private void m_RenderTarget_MouseDown(object sender, MouseEventArgs e)
		{
			Point point = ConvertPoint(e.Location);
			GraphicsVector2 graphicsVector = new GraphicsVector2((float)point.X, (float)point.Y);
			// A hit on the root editor's label notch skips the layer loop entirely, and the press
			// goes straight to the root editor below.
			if (!m_Composition.Editor.LabelNotchHitTest(graphicsVector))
			{
				LayerObject[] allLayersSelectionOrder = GetAllLayersSelectionOrder();
				foreach (LayerObject layerObject in allLayersSelectionOrder)
				{
					GraphicsVector2 graphicsVector2 = graphicsVector;
					// The point is copied because ConvertPoint rewrites it into the layer's own
					// coordinates. A layer is only tried if the point converts and its editor
					// takes the press.
					if (layerObject.ConvertPoint(ref graphicsVector2) && layerObject.Composition.Editor.MouseDown(graphicsVector2, UIHelper.IsShiftKey(), UIHelper.IsCtrlKey()))
					{
						// Pressing inside an unselected layer makes it the only selected layer.
						// Pressing inside an already selected layer keeps it selected but clears
						// object selections and layer selection in every other layer.
						if (!m_Composition.Editor.IsSelected(layerObject))
						{
							SelectSingleLayer(layerObject);
						}
						else
						{
							UnselectAllObjects(layerObject, unselectLayers: true);
						}
						UpdateSelectedObjects();
						return;
					}
				}
			}
			// When no layer editor took the press, the root editor gets the point in composition
			// coordinates. If it handles it, object selections inside every layer are cleared
			// while the layer selection stays.
			if (m_Composition.Editor.MouseDown(graphicsVector, UIHelper.IsShiftKey(), UIHelper.IsCtrlKey()))
			{
				UnselectAllObjects(null, unselectLayers: false);
				UpdateSelectedObjects();
			}
		}

		/// <summary>
		/// Shows in the list the layers currently selected in the root editor, without touching the
		/// object selection.
		/// </summary>
		private void UpdateSelectedLayerUI()
		{
			GraphicsObject[] selectedObjects = m_Composition.Editor.SelectedObjects;
			m_ObjectsList.SelectLayers(selectedObjects);
		}

		protected Point ConvertPoint(Point p)
		{
			return ConvertPoint(m_RenderTarget, p, m_Instance.Target);
		}

		/// <summary>
		/// Maps a control pixel to a point on the render target's surface. The zoomed image of size
		/// control × PanZoom.Z is centred in the control, the offset is removed, the position is
		/// scaled to the surface size, and the pan offset is added.
		/// </summary>
		protected Point ConvertPoint(Control c, Point p, GraphicsRenderTarget dst)
		{
			// In this checked block, a rounded value outside the int range throws
			// OverflowException instead of wrapping.
			checked
			{
				float scaledHeight = c.Height;
				float scaledWidth = c.Width;
				scaledWidth *= dst.PanZoom.Z;
				scaledHeight *= dst.PanZoom.Z;
				// For example, with an 800×600 control and Z = 0.5 the zoomed image is 400×300, so
				// a click at (400,300) becomes (200,150) after the centring margin of (200,150) is
				// removed.
				p.X = (int)Math.Round((float)p.X - ((float)c.Width - scaledWidth) / 2f);
				p.Y = (int)Math.Round((float)p.Y - ((float)c.Height - scaledHeight) / 2f);
				// Continuing that example, the fractions are 200/399 ≈ 0.5013 and 150/299 ≈
				// 0.5017. Subtracting one maps the last pixel to fraction 1.
				float fractionX = p.X / (scaledWidth - 1f);
				float fractionY = p.Y / (scaledHeight - 1f);
				// On a 1920×1080 surface the example gives round(0.5013×1919) = 962 and
				// round(0.5017×1079) = 541, before the pan offset is added.
				p.X = (int)Math.Round(fractionX * (float)(dst.Surface.Size.Width - 1));
				p.Y = (int)Math.Round(fractionY * (float)(dst.Surface.Size.Height - 1));
				p.X = (int)Math.Round((float)p.X + dst.PanZoom.X);
				p.Y = (int)Math.Round((float)p.Y + dst.PanZoom.Y);
				return p;
			}
		}

		private void m_RenderTarget_MouseMove(object sender, MouseEventArgs e)
		{
			Point point = ConvertPoint(e.Location);
			GraphicsVector2 graphicsVector = new GraphicsVector2((float)point.X, (float)point.Y);
			bool shiftKey = UIHelper.IsShiftKey();
			// While the pointer is over the label notch, only the root editor gets the move, using
			// composition coordinates.
			if (m_Composition.Editor.LabelNotchHitTest(graphicsVector))
			{
				m_Composition.Editor.MouseMove(graphicsVector, shiftKey);
				return;
			}
			// With no selected layer, or when the point falls outside that layer, the move is
			// ignored and the position label is not updated.
			LayerObject firstSelectedLayer = GetFirstSelectedLayer();
			if (firstSelectedLayer != null)
			{
				GraphicsVector2 graphicsVector2 = graphicsVector;
				if (firstSelectedLayer.ConvertPoint(ref graphicsVector2))
				{
					m_Position.Text = Conversions.ToString(graphicsVector2.X) + "," + Conversions.ToString(graphicsVector2.Y);
					// The layer editor gets the move first. If it does not handle it, the root
					// editor gets the move in composition coordinates.
					if (!firstSelectedLayer.Composition.Editor.MouseMove(graphicsVector2, shiftKey))
					{
						m_Composition.Editor.MouseMove(graphicsVector, shiftKey);
					}
				}
			}
		}

		private void m_RenderTarget_MouseUp(object sender, MouseEventArgs e)
		{
			// The layer editor finishes its drag first and the list items and selection are
			// refreshed. The root editor's MouseUp then runs in every case, even when no layer is
			// selected.
			LayerObject firstSelectedLayer = GetFirstSelectedLayer();
			if (firstSelectedLayer != null)
			{
				firstSelectedLayer.Composition.Editor.MouseUp(UIHelper.IsShiftKey(), UIHelper.IsCtrlKey());
				m_ObjectsList.UpdateItems();
				UpdateSelectedObjects();
			}
			m_Composition.Editor.MouseUp(UIHelper.IsShiftKey(), UIHelper.IsCtrlKey());
			// Releasing the right button opens the context menu at the release point.
			if (e.Button == MouseButtons.Right)
			{
				ShowContextMenu(sender, e);
			}
		}

		protected void ShowContextMenu(object sender, MouseEventArgs e)
		{
			// The menu is shown only when SetupContextMenu has supplied one and a layer is
			// selected, since its commands act on the first selected layer.
			if (GetFirstSelectedLayer() != null && m_ContextMenu != null)
			{
				m_ContextMenu.Show((Control)sender, e.Location);
			}
		}

		/// <summary>
		/// Typed characters go only to the first selected layer's editor. The selection is rebuilt
		/// only when that editor reports that it used the key.
		/// </summary>
		public void KeyPress(char k)
		{
			GraphicsEditor layerEditor = GetLayerEditor();
			if (layerEditor != null && layerEditor.KeyPress(k))
			{
				UpdateSelectedObjects();
			}
		}

		private void m_RenderTarget_KeyPress(object sender, KeyPressEventArgs e)
		{
			KeyPress(e.KeyChar);
		}

		private void m_AddLayer_Click(object sender, EventArgs e)
		{
			LayerObject layerObject = m_Composition.AddLayer();
			// The list items are refreshed before selection so the new layer is in the list when
			// UpdateSelectedObjects selects it there.
			m_ObjectsList.UpdateItems();
			SelectSingleLayer(layerObject);
			UpdateSelectedObjects();
		}

		private void m_RemoveLayer_Click(object sender, EventArgs e)
		{
			LayerObject firstSelectedLayer = GetFirstSelectedLayer();
			if (firstSelectedLayer != null)
			{
				// Refuses to remove the last layer and shows a localized error. The check runs
				// before the confirmation prompt.
				if (m_Composition.LayerCount <= 1)
				{
					UIHelper.ShowError(Lang.GetText("AtLeastOneLayer"), "RemoveLayer");
					return;
				}
				if (UIHelper.ShowConfirmation(Lang.GetText("DeleteLayer") + firstSelectedLayer.Name + "?"))
				{
					// The removal is recorded in the root undo history before the layer is removed
					// from the composition.
					GraphicsEditorUndo editorUndo = GetEditorUndo();
					if (editorUndo != null)
					{
						editorUndo.Begin("Delete Layer");
						editorUndo.Add(firstSelectedLayer, GraphicsEditorChangeType.RemoveObject);
						editorUndo.Commit(false);
					}
					m_Composition.Remove(firstSelectedLayer, false, true);
					m_ObjectsList.UpdateItems();
					UpdateSelectedObjects();
				}
			}
		}

		/// <summary>
		/// The editor notified is the one for the composition that directly owns the object: the
		/// root for a layer, or the layer's composition for an object inside it.
		/// </summary>
		private void m_Objects_VisibilityChanged(object sender, UIObjectEventArgs e)
		{
			GraphicsObject theObject = e.TheObject;
			GraphicsCompositionRenderBase graphicsCompositionRenderBase = (GraphicsCompositionRenderBase)theObject.OwnerComposition;
			graphicsCompositionRenderBase.Editor.OnVisibilityChanged(theObject);
		}

		private void m_RenderTarget_MouseDoubleClick(object sender, MouseEventArgs e)
		{
			Point point = ConvertPoint(e.Location);
			LayerObject firstSelectedLayer = GetFirstSelectedLayer();
			if (firstSelectedLayer != null)
			{
				GraphicsVector2 graphicsVector = new GraphicsVector2((float)point.X, (float)point.Y);
				if (firstSelectedLayer.ConvertPoint(ref graphicsVector))
				{
					GraphicsObject graphicsObject = firstSelectedLayer.Composition.HitTest(graphicsVector);
					// Text3DObject, TickerObject and QRObject open a text input window bound to
					// the object. Any other object, or empty space, goes to the layer editor's
					// DoubleClick.
					if (graphicsObject != null && ((graphicsObject is Text3DObject) | (graphicsObject is TickerObject) | (graphicsObject is QRObject)))
					{
						// Only one text input window opened from here stays open. An earlier one
						// is closed before the new window is shown.
						if (m_TextInput != null)
						{
							m_TextInput.Close();
						}
						m_TextInput = new frmTextInput();
						m_TextInput.EditObject = graphicsObject;
						m_TextInput.Show();
					}
					else
					{
						firstSelectedLayer.Composition.Editor.DoubleClick(graphicsVector);
					}
				}
			}
		}

		/// <summary>
		/// Clears the object selection inside every layer except excludeLayer. With unselectLayers
		/// true, each of those layers is also removed from the root editor's selection. Pass null
		/// to affect all layers.
		/// </summary>
		public void UnselectAllObjects(GraphicsObject excludeLayer, bool unselectLayers)
		{
			GraphicsObject[] objects = m_Composition.Objects;
			foreach (GraphicsObject graphicsObject in objects)
			{
				if (graphicsObject is LayerObject)
				{
					LayerObject layerObject = (LayerObject)graphicsObject;
					// The comparison is by reference, so only the identical layer instance is
					// skipped.
					if ((object)layerObject != (object)excludeLayer)
					{
						layerObject.Composition.Editor.UnselectAll(null);
						if (unselectLayers)
						{
							m_Composition.Editor.UnselectObject(layerObject);
						}
					}
				}
			}
		}

		/// <summary>
		/// Leaves l as the only selected layer. Object selections in other layers are cleared,
		/// while the objects selected inside l stay selected.
		/// </summary>
		public void SelectSingleLayer(LayerObject l)
		{
			UnselectAllObjects(l, unselectLayers: false);
			m_Composition.Editor.UnselectAll(null);
			m_Composition.Editor.SelectObject(l);
		}

		private void m_Objects_ObjectClick(object sender, UIObjectEventArgs e)
		{
			if (e.SrcObjects != null)
			{
				foreach (GraphicsObject graphicsObject in e.SrcObjects)
				{
					GraphicsEditor graphicsEditor;
					// A clicked layer goes to the root editor after objects in all layers are
					// unselected. A clicked object goes to the editor of the layer that owns it,
					// and that layer becomes the only selected layer.
					if (graphicsObject is LayerObject)
					{
						graphicsEditor = m_Composition.Editor;
						UnselectAllObjects(null, unselectLayers: false);
					}
					else
					{
						// An object below the root is expected to sit in a composition whose owner
						// is a LayerObject. The cast relies on that.
						LayerObject layerObject = (LayerObject)graphicsObject.OwnerComposition.GetOwner();
						graphicsEditor = layerObject.Composition.Editor;
						SelectSingleLayer(layerObject);
					}
					if (graphicsEditor != null)
					{
						graphicsEditor.ObjectClick(graphicsObject, UIHelper.IsShiftKey(), UIHelper.IsCtrlKey());
					}
				}
				// The selection is rebuilt once, after all clicked objects have been passed to
				// their editors.
				UpdateSelectedObjects();
			}
		}

		/// <summary>
		/// Sends the release to the same editor that got the click, by the same layer-or-owner
		/// rule, and does not change which layer is selected.
		/// </summary>
		private void m_ObjectsList_ObjectClickUp(object sender, UIObjectEventArgs e)
		{
			GraphicsEditor graphicsEditor;
			if (e.TheObject is LayerObject)
			{
				graphicsEditor = m_Composition.Editor;
			}
			else
			{
				LayerObject layerObject = (LayerObject)e.TheObject.OwnerComposition.GetOwner();
				graphicsEditor = layerObject.Composition.Editor;
			}
			if (graphicsEditor != null)
			{
				graphicsEditor.ObjectClickUp(e.TheObject);
				UpdateSelectedObjects();
			}
		}

		/// <summary>
		/// Returns the undo history of the root composition above the first selected layer. When no
		/// layer is selected it returns null, which disables undo and redo and skips undo recording
		/// in callers that check for it.
		/// </summary>
		public override GraphicsEditorUndo GetEditorUndo()
		{
			LayerObject firstSelectedLayer = GetFirstSelectedLayer();
			GraphicsEditorUndo result;
			if (firstSelectedLayer != null)
			{
				result = ((GraphicsComposition)firstSelectedLayer.OwnerComposition.GetRootComposition()).Undo;
			}
			else
			{
				result = null;
			}
			return result;
		}

		private void m_Undo_DropDown(object sender, EventArgs e)
		{
			ConfigureUndoDropdown((RibbonSplitButton)sender);
		}

		/// <summary>
		/// Rebuilds the drop-down every time it opens, so its list matches the history at that
		/// moment.
		/// </summary>
		private void ConfigureUndoDropdown(RibbonSplitButton rb)
		{
			GraphicsEditorUndo editorUndo = GetEditorUndo();
			if (editorUndo != null)
			{
				EventHandler value = UndoItemClick;
				// For either redo button, the redo history from GetRedo is listed and its entries
				// call RedoItemClick. If GetRedo returns null, the list is just emptied.
				if (rb == m_Redo || rb == m_RedoBig)
				{
					editorUndo = editorUndo.GetRedo();
					value = RedoItemClick;
				}
				// Handlers are detached from the old entries before they are cleared.
				foreach (RibbonButton item in ((RibbonDropDownBase)rb).Items)
				{
					item.Click -= value;
				}
				((RibbonDropDownBase)rb).Items.Clear();
				if (editorUndo != null)
				{
					GraphicsEditorChangeSet[] items = editorUndo.GetItems();
					// The entries are reversed, so the last change set GetItems returns appears at
					// the top of the drop-down.
					Array.Reverse(items);
					foreach (GraphicsEditorChangeSet graphicsEditorChangeSet in items)
					{
						RibbonButton ribbonButton = (RibbonButton)((RibbonDropDownBase)rb).Items.Add(graphicsEditorChangeSet.GetFriendlyName());
						// Each entry carries its change set in Tag, so the click handler knows
						// which entry was picked.
						ribbonButton.Tag = graphicsEditorChangeSet;
						ribbonButton.Click += value;
					}
				}
			}
		}

		/// <summary>
		/// Passes the change set stored on the clicked entry to the undo history. Nothing happens
		/// if no layer is selected or the entry has no change set.
		/// </summary>
		private void UndoItemClick(object sender, EventArgs e)
		{
			RibbonButton ribbonButton = (RibbonButton)sender;
			GraphicsEditorUndo editorUndo = GetEditorUndo();
			if (editorUndo != null)
			{
				GraphicsEditorChangeSet graphicsEditorChangeSet = (GraphicsEditorChangeSet)ribbonButton.Tag;
				if (graphicsEditorChangeSet != null)
				{
					editorUndo.Undo(graphicsEditorChangeSet);
				}
			}
		}

		private void RedoItemClick(object sender, EventArgs e)
		{
			RibbonButton ribbonButton = (RibbonButton)sender;
			GraphicsEditorUndo editorUndo = GetEditorUndo();
			if (editorUndo != null)
			{
				GraphicsEditorChangeSet graphicsEditorChangeSet = (GraphicsEditorChangeSet)ribbonButton.Tag;
				if (graphicsEditorChangeSet != null)
				{
					editorUndo.Redo(graphicsEditorChangeSet);
				}
			}
		}

		/// <summary>
		/// Clears the object list and rebuilds the selection from the editors.
		/// </summary>
		private void UpdateObjects()
		{
			m_ObjectsList.Clear();
			UpdateSelectedObjects();
		}

		/// <summary>
		/// Undoes or redoes one step through the current undo history. Button states update through
		/// the UndoUpdated and UndoApplied events, not here.
		/// </summary>
		private void m_Undo_Click(object sender, EventArgs e)
		{
			GraphicsEditorUndo editorUndo = GetEditorUndo();
			if (editorUndo != null)
			{
				editorUndo.Undo();
			}
		}

		private void m_Redo_Click(object sender, EventArgs e)
		{
			GraphicsEditorUndo editorUndo = GetEditorUndo();
			if (editorUndo != null)
			{
				editorUndo.Redo();
			}
		}

		private void UpdateUndo()
		{
			GraphicsEditorUndo editorUndo = GetEditorUndo();
			if (editorUndo != null)
			{
				// Small and big buttons are kept in step. Without an undo history, all four are
				// disabled.
				m_Redo.Enabled = editorUndo.CanRedo();
				m_Undo.Enabled = editorUndo.CanUndo();
				m_RedoBig.Enabled = editorUndo.CanRedo();
				m_UndoBig.Enabled = editorUndo.CanUndo();
			}
			else
			{
				m_Redo.Enabled = false;
				m_Undo.Enabled = false;
				m_RedoBig.Enabled = false;
				m_UndoBig.Enabled = false;
			}
		}

		private void m_UI_UndoUpdated(object sender, EventArgs e)
		{
			UpdateUndo();
		}

		/// <summary>
		/// An applied undo may add, remove or change objects, so the object list is rebuilt as well
		/// as the button states.
		/// </summary>
		private void m_UI_UndoApplied(object sender, EventArgs e)
		{
			UpdateUndo();
			UpdateObjects();
		}

		private void m_UI_ObjectsChanged(object sender, EventArgs e)
		{
			// ObjectsChanged may arrive on a thread other than the one that owns the render
			// target. The rebuild is then queued to that thread with BeginInvoke, without waiting.
			if (m_RenderTarget.InvokeRequired)
			{
				m_RenderTarget.BeginInvoke(new ErrorDelegate(() => UpdateObjects()));
			}
			else
			{
				UpdateObjects();
			}
		}

		/// <summary>
		/// With no selected layer, every cut, copy and paste is ignored. Otherwise the first
		/// selected layer's editor is used unless the branch below switches to the root editor.
		/// </summary>
		private void m_Cut_Click(object sender, EventArgs e)
		{
			LayerObject firstSelectedLayer = GetFirstSelectedLayer();
			if (firstSelectedLayer != null)
			{
				GraphicsEditor graphicsEditor = firstSelectedLayer.Composition.Editor;
				if (m_Cut == sender || m_CutBig == sender || m_CutMenu == sender)
				{
					// With no objects selected, Cut and Copy act on the root editor and so on the
					// selected layers.
					if (GetSelectedObjects().Length == 0)
					{
						graphicsEditor = m_Composition.Editor;
					}
					// A cut is refused when the first selected layer is selected in the chosen
					// editor and its owning composition holds at most one item. For example, in a
					// composition with a single layer and nothing selected inside it, Cut does
					// nothing.
					if (graphicsEditor.IsSelected(firstSelectedLayer) && ((GraphicsCompositionRenderBase)firstSelectedLayer.OwnerComposition).Count <= 1)
					{
						return;
					}
					graphicsEditor.Cut();
				}
				else if (m_Copy == sender || m_CopyBig == sender || m_CopyMenu == sender)
				{
					// Copy uses the same choice of editor as Cut, but has no last-layer check.
					if (GetSelectedObjects().Length == 0)
					{
						graphicsEditor = m_Composition.Editor;
					}
					graphicsEditor.Copy();
				}
				else
				{
					// Paste always goes into the first selected layer's editor, whatever is
					// selected.
					graphicsEditor.Paste();
				}
				// Only the layer selection in the list is synced here, from the root editor.
				UpdateSelectedLayerUI();
			}
		}

		/// <summary>
		/// Handles a drag inside the object list. The first source object decides whether layers or
		/// objects are being moved, so at least one source object is needed.
		/// </summary>
		private void m_ObjectsList_ObjectDragged(object sender, UIObjectEventArgs e)
		{
			GraphicsObject[] srcObjects = e.SrcObjects;
			GraphicsObject destObject = e.DestObject;
			GraphicsCompositionRenderBase srcComposition = (GraphicsCompositionRenderBase)srcObjects[0].OwnerComposition;
			GraphicsCompositionRenderBase destComposition = (GraphicsCompositionRenderBase)destObject.OwnerComposition;
			int index = destObject.ZIndex;
			// Dropping objects on a layer moves them into that layer's composition at index 0. If
			// they already belong to that layer, nothing happens.
			if (destObject is LayerObject)
			{
				if (!(srcObjects[0] is LayerObject))
				{
					destComposition = ((LayerObject)destObject).Composition;
					index = 0;
					if ((object)srcComposition == (object)destComposition)
					{
						return;
					}
				}
			}
			else if (srcObjects[0] is LayerObject)
			{
				// Dropping layers on an object inside a layer reorders the layers in the root. The
				// target becomes the layer that owns that object, and the layers go to its
				// position.
				destComposition = srcComposition;
				destObject = destObject.OwnerComposition.GetOwner();
				index = destObject.ZIndex;
			}
			// All moves are recorded under one "ChangeOrder" entry in the undo history, which is
			// committed after the selection is rebuilt.
			GraphicsEditorUndo editorUndo = GetEditorUndo();
			editorUndo.Begin("ChangeOrder");
			// Begin and End of objects updating are paired through finally, so updating ends even
			// if a move throws.
			m_Instance.Factory.Device.GetUserInterface().BeginObjectsUpdating();
			try
			{
				// Between two compositions, each object is recorded as removed, unselected, moved,
				// recorded again as added, and selected in the destination.
				if ((object)srcComposition != (object)destComposition)
				{
					foreach (GraphicsObject graphicsObject in srcObjects)
					{
						editorUndo.Add(graphicsObject, GraphicsEditorChangeType.RemoveObject);
						srcComposition.Editor.UnselectObject(graphicsObject);
						GraphicsObject movedObject = srcComposition.MoveTo(graphicsObject, destComposition, index);
						editorUndo.Add(movedObject, GraphicsEditorChangeType.AddObject);
						destComposition.Editor.SelectObject(movedObject);
						// The index rises by one per object so the moved objects stay next to each
						// other. Two objects dropped on a layer end up at indexes 0 and 1.
						index++;
					}
					// Once the objects have moved, the layer that receives them becomes the only
					// selected layer.
					LayerObject layerObject = (LayerObject)destComposition.GetOwner();
					if (layerObject != null)
					{
						SelectSingleLayer(layerObject);
					}
				}
				else
				{
					// Within one composition, each object's old position is recorded and it gets
					// consecutive ZIndex values from the target's index onward.
					foreach (GraphicsObject graphicsObject in srcObjects)
					{
						editorUndo.Add(graphicsObject, GraphicsEditorChangeType.MoveObject);
						graphicsObject.ZIndex = index;
						index++;
					}
				}
			}
			finally
			{
				m_Instance.Factory.Device.GetUserInterface().EndObjectsUpdating();
			}
			UpdateSelectedObjects();
			editorUndo.Commit(false);
		}

		private void m_ObjectsList_ObjectNameChanged(object sender, UIObjectEventArgs e)
		{
			try
			{
				// The old name is kept so references to it across the whole root composition can
				// be renamed after the object itself.
				GraphicsComposition graphicsComposition = (GraphicsComposition)((GraphicsCompositionRenderBase)e.TheObject.OwnerComposition).GetRootComposition();
				string name = e.TheObject.Name;
				e.TheObject.Name = e.NewName;
				graphicsComposition.UpdateReferences(name, e.NewName);
				// The rename is recorded under "NameChange" after it has been applied.
				GraphicsEditorUndo editorUndo = GetEditorUndo();
				editorUndo.Begin("NameChange");
				editorUndo.Add(e.TheObject, GraphicsEditorChangeType.RenameObject);
				editorUndo.Commit(false);
			}
			catch (Exception ex)
			{
				// Any failure in renaming, updating references or recording undo is reported as an
				// error and not rethrown.
				UIHelper.ShowError(ex, "NameChange");
			}
		}

		/// <summary>
		/// Right-click menu requests from the object list open the same context menu as the render
		/// target, under the same conditions.
		/// </summary>
		private void m_ObjectsList_MenuClick(object sender, MouseEventArgs e)
		{
			ShowContextMenu(sender, e);
		}

		/// <summary>
		/// Shows the message to the user and writes the answer into e.Confirmed, where the code
		/// raising the event reads it.
		/// </summary>
		private void m_UI_ShowConfirmation(object sender, GraphicsUserInterfaceEventArgs e)
		{
			if (UIHelper.ShowConfirmation(e.Message))
			{
				e.Confirmed = true;
			}
			else
			{
				e.Confirmed = false;
			}
		}

		/// <summary>
		/// Forwards the message and its source to the shared error display.
		/// </summary>
		private void m_UI_ShowError(object sender, GraphicsUserInterfaceEventArgs e)
		{
			UIHelper.ShowError(e.Message, e.Source);
		}

		/// <summary>
		/// The delegate is copied to a local before the null check, as in OnSelectedObjectsChanged.
		/// </summary>
		private void m_UI_ObjectsEdited(object sender, EventArgs e)
		{
			SelectedObjectsEditedEventHandler selectedObjectsEditedEvent = SelectedObjectsEditedEvent;
			if (selectedObjectsEditedEvent != null)
			{
				selectedObjectsEditedEvent.Invoke(sender, e);
			}
		}

		private void m_ObjectsList_SizeChanged(object sender, EventArgs e)
		{
		}
	}
}
