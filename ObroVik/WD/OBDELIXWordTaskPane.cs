/*
 * Hosts a borderless Windows Forms pane inside Word and connects it to a task-pane manager and a
 * collection item, which Initialize stores and Dispose clears. Public Show hands off to the
 * manager's TryShow, and the manager then drives ObdelixWdShow and ObdelixWdHide. Those two
 * methods raise the before-show, after-show and after-hide events around the base form's show and
 * hide. LockVisible and the isHiddenByDeveloper flag carry state between these calls, so a
 * before-show handler can veto the show by hiding the form. Events live in private delegate fields
 * with synchronized add and remove. Drag-and-drop, splitter, border and registry overrides answer
 * base-class queries from Item and the manager.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using ObroVik.Extensions;
using System.Collections;
using System.Drawing;
using System.Reflection;
using Microsoft.Win32;

namespace ObroVik.WD
{
	/// <summary>
	///  <b>Add-in Express OBDELIXWordTaskPane Component</b>
	/// </summary>
	[ToolboxItem(false), DesignTimeVisible(false)]
	[CLSCompliant(true)]
	public class OBDELIXWordTaskPane: OBDELIXForm
	{
		#region NET events declarations
		/// <summary>
		/// Arguments for a splitter drag: NewRegionSize is the proposed size, and a handler sets
		/// Cancel to reject it, which OnOBDELIXSplitterMove turns into a false return value.
		/// </summary>
		public class OBDELIXSplitterMoveEventArgs: IDisposable
		{
			public System.Drawing.Size NewRegionSize
			{
				get
				{ return newRegionSize; }
			}
			public bool Cancel
			{
				get
				{ return cancel; }
				set { cancel = value; }
			}

			#region IDisposable Members
			private System.Drawing.Size newRegionSize = new System.Drawing.Size();
			private bool cancel = false;
			/// <summary>
			/// Internal, so only this assembly builds it; OnOBDELIXSplitterMove always passes false
			/// for the initial Cancel.
			/// </summary>
			internal OBDELIXSplitterMoveEventArgs(System.Drawing.Size ARegionSize, bool ACancel)
			{
				newRegionSize = ARegionSize;
				cancel = ACancel;
			}
			/// <summary>
			/// Empty Dispose exists so the raising code can scope the arguments with a using block.
			/// </summary>
			void IDisposable.Dispose()
			{}

			#endregion
		}

		/// <summary>
		/// Drag arguments for a minimized pane, adding Expand to the standard DragEventArgs;
		/// OnDragOverMinimized copies Effect and Expand back into its ref parameters after the
		/// handlers run.
		/// </summary>
		public class OBDELIXDragOverMinimizedEventArgs: DragEventArgs, IDisposable
		{
			public bool Expand
			{
				get
				{return _expand;}
				set 
				{_expand = value;}
			}
			private bool _expand = false;

			#region IDisposable Members
			internal OBDELIXDragOverMinimizedEventArgs(IDataObject data, int keyState, int x, int y, DragDropEffects allowedEffect, DragDropEffects effect, bool expand)
				: base (data, keyState, x, y, allowedEffect, effect)
			{
				_expand = expand;
			}
			void IDisposable.Dispose()
			{}
			#endregion
		}

		public delegate void OBDELIXSplitterMoveEventHandler(object sender, OBDELIXSplitterMoveEventArgs e);
		[ComVisible(false)]
		public delegate void DragOverMinimized_EventHandler(object sender, OBDELIXDragOverMinimizedEventArgs e);

		/// <summary>
		/// Backing delegates for the custom event accessors below; each raiser copies its field
		/// into a local before the null check, so a removal between the check and the call cannot
		/// null the delegate being invoked.
		/// </summary>
		private OBDELIXBeforeTaskPaneShowEventHandler WhenBeforeFormShow;
		private OBDELIXAfterTaskPaneShowEventHandler WhenAfterFormShow;
		private OBDELIXAfterTaskPaneHideEventHandler WhenAfterFormHide;
		private OBDELIXEnterEventHandler WhenEnter;
		private OBDELIXLeaveEventHandler WhenLeave;
		private OBDELIXPostMessageReceivedEventHandler WhenPostMessageReceived;
		private OBDELIXCloseButtonClickEventHandler WhenCloseButtonClick;
		private OBDELIXSplitterMoveEventHandler WhenSplitterMove;
		private DragOverMinimized_EventHandler WhenDragOverMinimized;
		#endregion

		/// <summary>
		/// Stays "Unknown" until UpdateObdelixLayoutKey replaces it with the name of Item.Position
		/// during ObdelixWdShow; ObdelixLayoutKey returns it to the base class.
		/// </summary>
		internal string obdelixLayoutKey = "Unknown";

        /// <summary>
        /// Word window handle set through SetContext and reset to zero in Dispose; exposed as both
        /// CurrentWordWindowHandle and HostHandle.
        /// </summary>
        private nint hostHandle = IntPtr.Zero;
		private OBDELIXWordTaskPanesCollectionItem item = null;
		private OBDELIXWordTaskPanesManager manager = null;
		/// <summary>
		/// Guards OnLoad so that base.OnLoad runs at most once per instance.
		/// </summary>
		private bool wasLoad = false;
		/// <summary>
		/// Set by Hide, by HideByManager when it hides through the Visible property, and when a
		/// before-show handler leaves the form invisible; cleared by Show; readable through
		/// IsHiddenByDeveloper.
		/// </summary>
		private bool isHiddenByDeveloper = false;
		private OBDELIXWordCachedTaskPanesCollection collection = null;

		#region Designer Code
		System.ComponentModel.Container components = null;
		public OBDELIXWordTaskPane()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing) 
		{
			// Outside design mode the pane is hidden first, through the overridden Hide, which
			// raises after-hide if the pane was shown. Its references are dropped only afterwards,
			// because the hide path still reads Item.
			Log.AddMessage($"OBDELIXWordTaskPane.Dispose({disposing})");
			if (!DesignMode)
			{
				if (this.Visible)
				{
					Hide();
				}
				ReleaseFormsManager();
				ReleaseItem();
				ReleaseHostHandle();
				ReleaseWordObjects();
				ReleaseCollection();
				// The designer container is disposed only on an explicit dispose, not from a
				// finalizer pass where disposing is false.
				if (disposing) 
				{
					if (components != null) 
					{
						components.Dispose();
						components = null;
					}
				}
				base.Dispose(disposing);
			}
			else
				base.Dispose(disposing);
		}
		internal void SetCollection(OBDELIXWordCachedTaskPanesCollection collection)
		{
			this.collection = collection;
		}
		private void ReleaseCollection()
		{
			collection = null;
		}

		/// <summary>
		/// Order matters: the base Initialize runs before the manager and item are stored. Both
		/// must be set before ObdelixWdShow, which logs a warning and returns when either is null.
		/// </summary>
		internal void Initialize(OBDELIXWordTaskPanesManager formsManager, OBDELIXWordTaskPanesCollectionItem item)
		{
			Initialize();
			SetFormsManager(formsManager);
			SetItem(item);
		}

		/// <summary>
		/// Copies the caller's window properties into fAppWindowProperty by ref, which the drag
		/// code and the WM_PARENTNOTIFY handler later read for the Word window handle.
		/// </summary>
		internal void SetContext(WordContextArgs contextArgs, ObroVik.Extensions.AppWindowProperty appWindowProperty)
		{
			SetHostHandle(contextArgs.HostHandle);
			SetWordObjects(contextArgs);
			Utils.CopyAppWindowProperty(ref  this.fAppWindowProperty, appWindowProperty);
		}

		private void ReleaseContext()
		{
			ReleaseWordObjects();
		}

		private void SetHostHandle(nint hostHandle)
		{
			this.hostHandle = hostHandle;
		}

		private void ReleaseHostHandle()
		{
            this.hostHandle = IntPtr.Zero;
		}

		private void SetFormsManager(OBDELIXWordTaskPanesManager formsManager)
		{
			this.manager = formsManager;
		}

		private void ReleaseFormsManager()
		{
			this.manager = null;
		}

		private void SetItem(OBDELIXWordTaskPanesCollectionItem item)
		{
			this.item = item;
		}

		private void ReleaseItem()
		{
			this.item = null;
		}

		private void SetWordObjects(WordContextArgs contextArgs)
		{
		}

		private void ReleaseWordObjects()
		{
		}

		/// <summary>
		/// Borderless, scrollable, hidden from the taskbar, with a 292 by 266 client area; the
		/// pane's real placement is applied later from the app window properties.
		/// </summary>
		private void InitializeComponent()
		{
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.AutoScroll = true;
			this.BackColor = SystemColors.Control;
			this.ClientSize = new System.Drawing.Size(292, 266);
			this.FormBorderStyle = FormBorderStyle.None;
			this.Name = "OBDELIXWordTaskPane";
			this.ShowInTaskbar = false;
			this.Text = "OBDELIXWordTaskPane";
		}
		#endregion

		#region Public properties & methods
		[Browsable(false)]
		public IntPtr CurrentWordWindowHandle
		{
			get { return hostHandle; }
		}

		/// <summary>
		/// While LockVisible is set, which happens during a before-show handler, setting Visible is
		/// enough to keep the show in progress. Otherwise the manager decides through TryShow. Any
		/// error, including a call made before Initialize has stored a manager, goes to
		/// ExceptionManager.ProcessError instead of propagating.
		/// </summary>
		public override void Show()
		{
			try
			{
				Log.AddMessage("OBDELIXWordTaskPane.Show");
				this.isHiddenByDeveloper = false;
				if (LockVisible)
				{
					Visible = true;
					return;
				}
				WordTaskPanesManager.TryShow(this);
			}
			catch (Exception ex)
			{
				ExceptionManager.ProcessError(ex, this, this.GetType().Name + "." + MethodBase.GetCurrentMethod().Name);
			}
		}
		/// <summary>
		/// Marks the hide as developer-requested before hiding with events, so the manager can tell
		/// it apart from a hide it caused itself.
		/// </summary>
		public override void Hide()
		{
			isHiddenByDeveloper = true;
			ObdelixWdHide(true);
		}

		public void OBDELIXPostMessage(IntPtr wParam, IntPtr lParam)
		{
			base.OBDELIXPostMessage(wParam, lParam);
		}

		/// <summary>
		/// Returns null until Initialize has set a manager.
		/// </summary>
		[Description("Returns a reference to the Word.Application in the context of which the add-in works.")]
		[Browsable(false)]
		public object WordAppObj
		{
			get
			{
				if (manager != null)
					return manager.WordAppObj;
				else
					return null;
			}
		}

		[Browsable(false)]
		[Description("Returns a reference to the Word Forms Manager")]
		public OBDELIXWordTaskPanesManager WordTaskPanesManager
		{
			get { return manager; }
		}
		[Browsable(false)]
		[Description("Returns the add-in module.")]
		public object AddinModule
		{
			get
			{
				if (manager != null)
					return manager.AddinModule;
				else
					return null;
			}
		}

		[Description("Returns a reference to the item of the OBDELIXWordTaskPanesManager.Items collection that controls the form.")]
		[Browsable(false)]
		public OBDELIXWordTaskPanesCollectionItem Item
		{
			get { return this.item; }
		}

		/// <summary>
		/// An internal state of ssUnknown falls back to Item.DefaultRegionState; any other value is
		/// cast straight to the public enum. The casts in both directions rely on the two enums
		/// sharing numeric values.
		/// </summary>
		[Browsable(false)]
		[Description("Returns or sets the state of a region for a visible OBDELIXWordTaskPane.")]
		public OBDELIXRegionState RegionState
		{
			get
			{
				ObdelixInternalRegionState retVal = GetRegionState();
				return (retVal == ObdelixInternalRegionState.ssUnknown) ?
					this.Item.DefaultRegionState : (OBDELIXRegionState)retVal;
			}
			set
			{
				SetRegionState((ObdelixInternalRegionState)value);
			}
		}


		#endregion

		#region Public events
		[Category("Add-in Express")]
		[Description("Occurs before the OBDELIXWordTaskPane is displayed.")]
		public event OBDELIXBeforeTaskPaneShowEventHandler OBDELIXBeforeTaskPaneShow
		{
			// MethodImplOptions.Synchronized locks on this instance, so concurrent subscribe and
			// unsubscribe calls on the pane are serialized; the same applies to every accessor
			// below.
			[MethodImpl(MethodImplOptions.Synchronized)]
			add{WhenBeforeFormShow += value;}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove{WhenBeforeFormShow -= value;}
		}
		[Category("Add-in Express")]
		[Description("Occurs after the OBDELIXWordTaskPane is displayed.")]
		public event OBDELIXAfterTaskPaneShowEventHandler OBDELIXAfterTaskPaneShow
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add{WhenAfterFormShow += value;}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove{WhenAfterFormShow -= value;}
		}
		[Category("Add-in Express")]
		[Description("Occurs just after the OBDELIXWordTaskPane is hidded.")]
		public event OBDELIXAfterTaskPaneHideEventHandler OBDELIXAfterTaskPaneHide
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add{WhenAfterFormHide += value;}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove{WhenAfterFormHide -= value;}
		}
		[Category("Add-in Express")]
		[Description("Occurs when the task pane is entered.")]
		public event OBDELIXEnterEventHandler OBDELIXEnter
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add{WhenEnter += value;}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove{WhenEnter -= value;}
		}
		[Category("Add-in Express")]
		[Description("Occurs when the input focus leaves the task pane.")]
		public event OBDELIXLeaveEventHandler OBDELIXLeave
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add{WhenLeave += value;}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove{WhenLeave -= value;}
		}
		[Category("Add-in Express")]
		[Description("Occurs after the OBDELIXPostMessage method is called.")]
		public event OBDELIXPostMessageReceivedEventHandler OBDELIXPostMessageReceived
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add{WhenPostMessageReceived += value;}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove{WhenPostMessageReceived -= value;}
		}
		[Category("Add-in Express")]
		[Description("Occurs when the user clicks on the Close button.")]
		public event OBDELIXCloseButtonClickEventHandler OBDELIXCloseButtonClick
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add{WhenCloseButtonClick += value;}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove{WhenCloseButtonClick -= value;}
		}
		[Category("Add-in Express")]
		[Description("Occurs when the user drags the splitter.")]
		public event OBDELIXSplitterMoveEventHandler OBDELIXSplitterMove
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add{WhenSplitterMove += value;}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove{WhenSplitterMove -= value;}
		}
		[Category("Add-in Express")]
		[Description("Occurs when an object is dragged over the OBDELIXWordTaskPane and the OBDELIXWordTaskPane is minimised.")]
		public event DragOverMinimized_EventHandler OBDELIXDragOverMinimized
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add{WhenDragOverMinimized += value;}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove{WhenDragOverMinimized -= value;}
		}
		#endregion

		#region Internal
		internal override bool IsExpandFromMinimizedState()
		{
			return Item.RestoreFromMinimizedState;
		}
		/// <summary>
		/// Raises Enter inside an OBDELIXEventRaising scope named after the event with
		/// LockRegionState. A handler exception is only written to the log via Log.AddException,
		/// unlike the show and hide events, which go to ExceptionManager.
		/// </summary>
		internal override void OnOBDELIXEnter()
		{
			OBDELIXEnterEventHandler del = this.WhenEnter;
			if (del != null)
			{
				try
				{
					using (OBDELIXEnterEventArgs e = new OBDELIXEnterEventArgs())
					{
						using (new OBDELIXEventRaising("OBDELIXEnter", EventOptions.LockRegionState))
						{
							del(this,e);
						}
					}
				}
				catch(Exception ex)
				{
					Log.AddException("OnOBDELIXEnter: " + ex.Message, ex.StackTrace + " " + ex.Source);
				}
			}
		}
		internal override void OnOBDELIXLeave()
		{
			OBDELIXLeaveEventHandler del = this.WhenLeave;
			if (del != null)
			{
				try
				{
					using (OBDELIXLeaveEventArgs e = new OBDELIXLeaveEventArgs())
					{
						using (new OBDELIXEventRaising("OBDELIXLeave", EventOptions.LockRegionState))
						{
							del(this,e);
						}
					}
				}
				catch(Exception ex)
				{
					Log.AddException("OnOBDELIXLeave: " + ex.Message, ex.StackTrace + " " + ex.Source);
				}
			}
		}
		/// <summary>
		/// The hide itself always raises events; only the hidden-by-developer flag depends on
		/// whether the manager acted through the Visible property.
		/// </summary>
		internal override void HideByManager(bool UsingVisibleProperty)
		{
			if (UsingVisibleProperty)
				this.isHiddenByDeveloper = true;
			ObdelixWdHide(true);
		}

		internal override void OnOBDELIXPostMessageReceived(IntPtr wParam, IntPtr lParam)
		{
			OBDELIXPostMessageReceivedEventHandler del = this.WhenPostMessageReceived;
			if (del != null)
			{
				try
				{
					using (OBDELIXPostMessageReceivedEventArgs e = new OBDELIXPostMessageReceivedEventArgs(wParam, lParam))
					{
						using (new OBDELIXEventRaising("OBDELIXPostMessageReceived", EventOptions.LockRegionState))
						{
							del(this,e);
						}
					}
				}
				catch(Exception ex)
				{
					Log.AddException("OnOBDELIXPostMessageEvent: " + ex.Message, ex.StackTrace + " " + ex.Source);
				}
			}
		}
		/// <summary>
		/// Each CreateSubKey opens the subkey if it exists or creates it, so the path
		/// HKCU\Software\Microsoft\Office\Word\AddIns\ADXWDForm is built on first use.
		/// </summary>
		internal override RegistryKey ObdelixRegistryKey()
		{
			return Registry.CurrentUser.CreateSubKey("Software").CreateSubKey("Microsoft").CreateSubKey("Office").CreateSubKey("Word").CreateSubKey("AddIns").CreateSubKey("ADXWDForm");
		}
		/// <summary>
		/// AddinModule is non-null only when a manager is set, so the check also guarantees
		/// WordTaskPanesManager is usable here; without it the result is null.
		/// </summary>
		internal override RegistryKey ObdelixLocalRegistryKey()
		{
			if (this.AddinModule != null)
				return WordTaskPanesManager.ObdelixLocalRegistryKey();
			else
				return null;
		}
		internal override ObdelixInternalRegionState GetDefaultRegionState()
		{
			return (ObdelixInternalRegionState)this.Item.DefaultRegionState;
		}


		/// <summary>
		/// fContainer must be created before fContainerPane, which is constructed over it.
		/// </summary>
		internal override void CreateObdelixObjectInstances()
		{
			this.fFormRegion = new ObdelixFormRegion(this);
			this.fTheme = new ObdelixTheme();
			this.fAppWindow = new ObdelixAppWindow(this);
			this.fContainer = new ObdelixContainer(this);
			this.fContainerPane = new ObdelixContainerPaneWD(this.fContainer);
		}

		internal override string ObdelixLayoutKey()
		{
			return obdelixLayoutKey;
		}

		/// <summary>
		/// Draws nothing when BorderSize is zero or below. Host versions 9 and 10 use the simple
		/// frame with flag 0x2, and 11, 12 and 14 use the themed frame with 0x4. Any other version
		/// value, such as 13, falls through the switch without drawing.
		/// </summary>
		internal override void DrawBorder()
		{
			if (this.BorderSize > 0)
			{
				switch (this.fHostVersion)
				{
					case 9:
					case 10:
						fTheme.DrawFrameAPI(this.ObdelixHandle, this.BorderSize, Extensions.DrawMode.drwSimple, 0x2, this.BorderSides);
						break;
					case 11:
					case 12:
					case 14:
						fTheme.DrawFrameAPI(this.ObdelixHandle, this.BorderSize, Extensions.DrawMode.drwThemed, 0x4, this.BorderSides);
						break;
				}
			}
		}

        internal override nint PositionInZOrder
        {
            get {
                return new IntPtr(1);
            }
        }
		/// <summary>
		/// Lets the base class skip drag-over-minimized handling when nobody has subscribed.
		/// </summary>
		internal override bool EnableOverDragMinimizeEvent()
		{
			return this.WhenDragOverMinimized != null;
		}
		/// <summary>
		/// For WM_PARENTNOTIFY the low word of wParam names the child event, and for WM_DESTROY
		/// lParam is the child window. Only the destruction of the window stored in
		/// fAppWindowProperty asks the manager to hide the pane for that host.
		/// </summary>
		internal override void DoAppWindowProcessWM_PARENTNOTIFY(IntPtr hwnd, int uMsg, IntPtr wParam, IntPtr lParam)
		{
			int low = WindowsAPI.LOWORD(wParam.ToInt32());
			if (low == WindowsAPI.WM_DESTROY)
			{
                AppWindowProperty prop = this.fAppWindowProperty;
				if (prop.WindowHandle == lParam)
				{
					if (manager != null) manager.DoHideFormWhenWindowIsDestroyed(prop.HostHandle, hwnd);
				}
			}
		}

		/// <summary>
		/// Adds one WDMain drag target for a layout, but only when every bit of the given position
		/// is allowed and a Word window handle is known. For example, with AllowedDropPositions of
		/// Left|Right, the Bottom check gives (Left|Right)&amp;Bottom = 0, which is not Bottom, so
		/// no item is added.
		/// </summary>
		private void SetDragItems(ref ArrayList ADragItems, DragWindowLayouts dragWindowLayouts, OBDELIXWordAllowedDropPositions AllowedDropPosition)
		{
			if ((this.Item.AllowedDropPositions & AllowedDropPosition) == AllowedDropPosition)
			{
				ObdelixItemType itemType = ObdelixItemType.WDMain;

                nint iWindowHandle = fAppWindowProperty.WindowHandle;
                if (iWindowHandle != IntPtr.Zero)
				{
					ObdelixDragItemParams di = new ObdelixDragItemParams();
					di.Disabled = false;
					di.DragLayout = dragWindowLayouts;
					di.ItemType = itemType;
					di.ItemHandle = iWindowHandle;
                    di.Reserved = IntPtr.Zero;
                    ADragItems.Add(di);
				}
			}
		}
		internal static string GetPositionKey(OBDELIXWordTaskPanePosition Position)
		{
			return Position.ToString();
		}
		/// <summary>
		/// Nothing is added while the pane is hidden or drag-drop is off. Targets are appended in
		/// the order Bottom, Top, Left, Right, each filtered by the private overload.
		/// </summary>
		internal override void SetDragItems(ref ArrayList ADragItems)
		{
			if (!this.Visible) return;
			if (!this.Item.IsDragDropAllowed) return;

			WordContextArgs wordContextArgs = new WordContextArgs(this.WordTaskPanesManager);
			using (wordContextArgs)
			{
			}
			SetDragItems(ref ADragItems, DragWindowLayouts.Bottom, OBDELIXWordAllowedDropPositions.Bottom);
			SetDragItems(ref ADragItems, DragWindowLayouts.Top, OBDELIXWordAllowedDropPositions.Top);
			SetDragItems(ref ADragItems, DragWindowLayouts.Left, OBDELIXWordAllowedDropPositions.Left);
			SetDragItems(ref ADragItems, DragWindowLayouts.Right, OBDELIXWordAllowedDropPositions.Right);
		}
		internal override bool IsDragDropAllowed()
		{
			return this.Item.IsDragDropAllowed;
		}
		internal override bool UseOfficeThemeBackColor()
		{
			return this.Item.UseOfficeThemeForBackground;
		}

		/// <summary>
		/// The layout is disabled when the manager rejects it for this item. The size comes from
		/// the live window measurement when that is positive; otherwise it falls back to the
		/// manager's stored size for the matching pane position.
		/// </summary>
		internal override void GetDragLayoutParams(ref ObdelixDragLayoutParams lParams)
		{
			if (!this.Visible) return;
			if (!this.Item.IsDragDropAllowed) return;

			lParams.Disabled = (this.WordTaskPanesManager.CheckAllowedDropPosition(this.Item, lParams.Layout) == false);
			OBDELIXWordTaskPanePosition Position = this.WordTaskPanesManager.GetPosition(lParams.ItemType, lParams.Layout);
			int iDim = Utils.GetSize(lParams.AppHandle, lParams.Layout);
			if (iDim > 0)
				lParams.LayoutSize = iDim;
			else
				lParams.LayoutSize = this.WordTaskPanesManager.GetPositionSize(Position);
		}
		/// <summary>
		/// Window updates to the Word window stay locked while the position changes and are
		/// unlocked in finally with a zero handle, even if the change throws. Activate runs only
		/// when the position actually differs.
		/// </summary>
		internal override void SetDragForm(ObdelixItemType AItemType, OBDELIXWindowLayout ALayout)
		{
			if (this.WordTaskPanesManager.CheckAllowedDropPosition(this.Item, ALayout))
			{
				WindowsAPI.APILockWindowUpdate(this.CurrentWordWindowHandle);
				try
				{
					OBDELIXWordTaskPanePosition Position = this.WordTaskPanesManager.GetPosition(AItemType, ALayout);
					if (this.Item.Position != Position)
					{
						this.Item.Position = Position;
						this.Activate();
					}
				}
				finally
				{
					WindowsAPI.APILockWindowUpdate(IntPtr.Zero);
				}
			}
		}

		/// <summary>
		/// Handlers get the caller's argument object, so their changes to CloseForm and DisableItem
		/// are visible to the caller after this returns.
		/// </summary>
		internal void OnOBDELIXCloseButtonClick(OBDELIXCloseButtonClickEventArgs args)
		{
			OBDELIXCloseButtonClickEventHandler del = this.WhenCloseButtonClick;
			if (del != null)
			{
				try
				{
					using (new OBDELIXEventRaising("OBDELIXCloseButtonClick", EventOptions.LockRegionState))
					{
						del(this, args);
					}
				}
				catch (Exception ex)
				{
					ExceptionManager.ProcessError(ex, this, this.GetType().Name + "." + MethodBase.GetCurrentMethod().Name);
				}
			}
		}

		/// <summary>
		/// Returns true to allow the move unless a handler sets Cancel. If a handler throws, retVal
		/// keeps its initial true, so the move is allowed. With no subscribers the base class
		/// decides.
		/// </summary>
		internal override bool OnOBDELIXSplitterMove(System.Drawing.Size newSize)
		{
			if (this.WhenSplitterMove != null)
			{
				bool retVal = true;
				try
				{
					const bool cancel = false;
					using (OBDELIXWordTaskPane.OBDELIXSplitterMoveEventArgs args = new OBDELIXWordTaskPane.OBDELIXSplitterMoveEventArgs(newSize, cancel))
					{
						using (new OBDELIXEventRaising("OBDELIXSplitterMove", EventOptions.LockRegionState))
						{
							this.WhenSplitterMove(this, args);
						}
						retVal = !args.Cancel;
					}
				}
				catch (Exception ex)
				{
					ExceptionManager.ProcessError(ex, this, this.GetType().Name + "." + MethodBase.GetCurrentMethod().Name);
				}
				return retVal;
			}
			else return base.OnOBDELIXSplitterMove(newSize);
		}

		/// <summary>
		/// Handlers receive a null sender and Move as the allowed effect. Effect and Expand are
		/// written back only after the handlers return normally; on an exception the ref parameters
		/// keep their incoming values and the error goes to OBDELIXExceptionManager.DoError.
		/// </summary>
		internal override void OnDragOverMinimized(System.Windows.Forms.IDataObject dataObject, int keyState, System.Drawing.Point pt, ref DragDropEffects effect, ref bool expand)
		{
			if (this.WhenDragOverMinimized != null)
			{
				try
				{
					using (OBDELIXDragOverMinimizedEventArgs args = new OBDELIXDragOverMinimizedEventArgs(dataObject, keyState, pt.X, pt.Y, DragDropEffects.Move, effect, expand))
					{
						using (new OBDELIXEventRaising("OBDELIXDragOverMinimized", EventOptions.LockRegionState))
						{
							this.WhenDragOverMinimized(null, args);
						}
						effect = args.Effect;
						expand = args.Expand;
					}
				}
				catch (Exception ex)
				{
					OBDELIXExceptionManager.DoError(ex, this, this.GetType().Name + "." + MethodBase.GetCurrentMethod().Name);
				}
			}
		}

		/// <summary>
		/// Runs after before-show handlers so that any change they made to the splitter setting or
		/// the form's Text reaches the window properties.
		/// </summary>
		internal void UpdateAppWindowPropertyAfterBeforeFormShowEvent(ref AppWindowProperty appWindowProperty)
		{
			appWindowProperty.Splitter = (int)this.Item.Splitter;
			appWindowProperty.Caption = this.Text;
		}

		/// <summary>
		/// During a before-show handler (LockVisible set), only Visible is cleared, which
		/// ObdelixWdShow reads as a cancelled show. Otherwise the base form is hidden, and
		/// after-hide is raised only when raiseEvents is true and the form had been both visible
		/// and injected.
		/// </summary>
		internal void ObdelixWdHide(bool raiseEvents)
		{
			try
			{
				Log.AddMessage("OBDELIXWordTaskPane.ObdelixWdHide");
				Log.AddIndent();
				if (!Visible)
				{
					Log.AddWarning("form is hidden");
					return;
				}
				if (this.Item != null)
				{
					Log.AddMessage(this.Item.Position.ToString());
				}
				if (this.LockVisible)
				{
					Visible = false;
				}
				else
				{
					// Must be captured before base.Hide, which makes Visible false.
					bool formIsShown = this.Visible && this.Injected;
					base.Hide();
					ReleaseWordObjects();
					if (raiseEvents && formIsShown)
					{
						using (OBDELIXAfterTaskPaneHideEventArgs args = new OBDELIXAfterTaskPaneHideEventArgs())
						{
							OnOBDELIXAfterFormHide(args);
						}
					}
				}
				Log.RemoveIndent();
			}
			catch (Exception ex)
			{
				ExceptionManager.ProcessError(ex, this, this.GetType().Name + "." + MethodBase.GetCurrentMethod().Name);
			}
		}

		/// <summary>
		/// Sets Visible under LockVisible before raising before-show. A handler that calls Hide
		/// clears Visible, and one that calls Show keeps it set. The resulting Visible decides
		/// whether to initialize, show and raise after-show, or to mark the pane developer-hidden
		/// without showing it.
		/// </summary>
		internal void ObdelixWdShow(AppWindowProperty appWindowProperty, bool raiseEvents)
		{
			try
			{
				Log.AddMessage("OBDELIXWordTaskPane.ObdelixWdShow");
				Log.AddIndent();
				if (this.WordTaskPanesManager == null)
				{
					Log.AddWarning("WordTaskPanesManager == null");
					return;
				}
				if (this.Item == null)
				{
					Log.AddWarning("Item == null");
					return;
				}
				UpdateObdelixLayoutKey((ObdelixItemType)appWindowProperty.ItemType);
				bool result = true;
				// The caption is set here and again after the event, so handlers see the current
				// Text and any change they make still wins.
				appWindowProperty.Caption = this.Text;
				this.LockVisible = true;
				Visible = true;
				if (raiseEvents)
				{
					using (OBDELIXBeforeTaskPaneShowEventArgs e1 = new OBDELIXBeforeTaskPaneShowEventArgs())
					{
						OnOBDELIXBeforeFormShow(e1);
					}
				}
				UpdateAppWindowPropertyAfterBeforeFormShowEvent(ref appWindowProperty);
				// Read after the handlers ran and before LockVisible is cleared, so later Show and
				// Hide calls take their normal path.
				result = Visible;
				LockVisible = false;
				if (result)
				{
					InitProprties(appWindowProperty);
					ShowInternal();
					if (raiseEvents)
					{
						using (OBDELIXAfterTaskPaneShowEventArgs e2 = new OBDELIXAfterTaskPaneShowEventArgs())
						{
							OnOBDELIXAfterFormShow(e2);
						}
					}
				}
				else
				{
					isHiddenByDeveloper = true;
					ReleaseWordObjects();
				}
				Log.RemoveIndent();
			}
			catch (Exception ex)
			{
				ExceptionManager.ProcessError(ex, this, this.GetType().Name + "." + MethodBase.GetCurrentMethod().Name);
			}
		}

		/// <summary>
		/// Sets the key to the name of the current Item.Position; with no item the previous key
		/// stays.
		/// </summary>
		internal void UpdateObdelixLayoutKey(ObdelixItemType ItemType)
		{
			if (Item != null)
			{
				this.obdelixLayoutKey = Item.Position.ToString();
			}
		}

		internal void MarkHiddenByDeveloper(bool value)
		{
			this.isHiddenByDeveloper = value;
		}

        internal nint HostHandle
        {
            get { return this.hostHandle; }
        }
		internal bool IsHiddenByDeveloper
		{
			get { return this.isHiddenByDeveloper; }
		}
		#endregion

		#region Private
		/// <summary>
		/// The base procedure runs first for every message; msgObdelixCommand is matched but needs
		/// no further handling here.
		/// </summary>
		protected override void WndProc(ref System.Windows.Forms.Message m)
		{ 
			base.WndProc(ref m);
			switch (m.Msg)
			{
				case (int)SubclassMessages.msgObdelixCommand:
                    /* Implementation is not required here. */
                    break;
			}
		}

		/// <summary>
		/// wasLoad is set in finally, so even when base.OnLoad throws, later loads skip it; the
		/// exception is passed to ExceptionManager.ProcessError.
		/// </summary>
		protected override void OnLoad(EventArgs e)
		{
			try 
			{
				if (!this.wasLoad)
				{
					try
					{
						base.OnLoad(e);
					}
					finally
					{
						this.wasLoad = true;
					}
				}
			}
			catch(Exception ex)
			{
				ExceptionManager.ProcessError(ex, this, this.GetType().Name + "." + MethodBase.GetCurrentMethod().Name);
			}
		}

		/// <summary>
		/// Before-show and after-show are raised with AvailableRegionState, while after-hide and
		/// the other events use LockRegionState.
		/// </summary>
		private void OnOBDELIXBeforeFormShow(OBDELIXBeforeTaskPaneShowEventArgs e)
		{
			OBDELIXBeforeTaskPaneShowEventHandler del = this.WhenBeforeFormShow;
			if (del != null)
			{
				try
				{
					using (new OBDELIXEventRaising("OBDELIXBeforeTaskPaneShow", EventOptions.AvailableRegionState))
					{
						del(this, e);
					}
				}
				catch (Exception ex)
				{
					ExceptionManager.ProcessError(ex, this, this.GetType().Name + "." + MethodBase.GetCurrentMethod().Name);
				}
			}
		}

		private void OnOBDELIXAfterFormShow(OBDELIXAfterTaskPaneShowEventArgs e)
		{
			OBDELIXAfterTaskPaneShowEventHandler del = this.WhenAfterFormShow;
			if (del != null)
			{
				try
				{
					using (new OBDELIXEventRaising("OBDELIXAfterTaskPaneShow", EventOptions.AvailableRegionState))
					{
						del(this, e);
					}
				}
				catch (Exception ex)
				{
					ExceptionManager.ProcessError(ex, this, this.GetType().Name + "." + MethodBase.GetCurrentMethod().Name);
				}
			}
		}

		private void OnOBDELIXAfterFormHide(OBDELIXAfterTaskPaneHideEventArgs e)
		{
			OBDELIXAfterTaskPaneHideEventHandler del = this.WhenAfterFormHide;
			if (del != null)
			{
				try
				{
					using (new OBDELIXEventRaising("OBDELIXAfterTaskPaneHide", EventOptions.LockRegionState))
					{
						del(this, e);
					}
				}
				catch (Exception ex)
				{
					ExceptionManager.ProcessError(ex, this, this.GetType().Name + "." + MethodBase.GetCurrentMethod().Name);
				}
			}
		}
		#endregion
	}

	#region event args classes
	/// <summary>
	/// Carries no data; the internal constructor and empty Dispose let only this assembly create it
	/// and scope it with using, as with the other argument classes below.
	/// </summary>
	public class OBDELIXBeforeTaskPaneShowEventArgs : System.EventArgs, IDisposable
	{
		internal OBDELIXBeforeTaskPaneShowEventArgs() {}
		void IDisposable.Dispose()
		{}
	}

	public class OBDELIXAfterTaskPaneShowEventArgs : System.EventArgs, IDisposable
	{
		internal OBDELIXAfterTaskPaneShowEventArgs() {}
		void IDisposable.Dispose()
		{}
	}

	public class OBDELIXAfterTaskPaneHideEventArgs : System.EventArgs, IDisposable
	{
		internal OBDELIXAfterTaskPaneHideEventArgs() {}
		void IDisposable.Dispose()
		{}
	}

	public class OBDELIXEnterEventArgs: IDisposable
	{
		internal OBDELIXEnterEventArgs()
		{}
		void IDisposable.Dispose()
		{}
	}

	public class OBDELIXLeaveEventArgs: IDisposable
	{
		internal OBDELIXLeaveEventArgs()
		{}
		void IDisposable.Dispose()
		{}
	}

	/// <summary>
	/// Carries the two message parameters passed to OnOBDELIXPostMessageReceived, read-only to
	/// handlers.
	/// </summary>
	public class OBDELIXPostMessageReceivedEventArgs: IDisposable
	{
        private nint _wParam = IntPtr.Zero;
        private nint _lParam = IntPtr.Zero;
		internal OBDELIXPostMessageReceivedEventArgs(nint wParam, nint lParam)
		{
			_wParam = wParam;
			_lParam = lParam;
		}
		void IDisposable.Dispose()
		{}
        public nint WParam
		{
			get { return _wParam; }
		}
        public nint LParam
		{
			get { return _lParam; }
		}
    }

	/// <summary>
	/// Defaults are CloseForm true and DisableItem false, so a handler that changes nothing lets
	/// the pane close. The setters compare before assigning, which has the same result as a plain
	/// assignment.
	/// </summary>
	public class OBDELIXCloseButtonClickEventArgs : IDisposable
	{
		public bool CloseForm
		{
			get { return this._closeForm; }
			set
			{
				if (value != this._closeForm) this._closeForm = value;
			}
		}
		public bool DisableItem
		{
			get { return this._disableItem; }
			set
			{
				if (value != this._disableItem) this._disableItem = value;
			}
		}

		#region IDisposable Members
		private bool _closeForm = true;
		private bool _disableItem = false;
		internal OBDELIXCloseButtonClickEventArgs()
		{}
		void IDisposable.Dispose()
		{}

		#endregion
	}
	#endregion

}
