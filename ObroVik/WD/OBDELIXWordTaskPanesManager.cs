/*
 * Embeds task-pane forms into Word document windows through one component that lives as a
 * process-wide singleton next to several shared static helpers. SetOwner binds the component to an
 * add-in module and subscribes to that module's events. DoAddinInitialize then creates, in order,
 * the Word application wrapper, the receiver window, the Word event sink and the hook, and
 * processes the windows of any documents already open. Context changes reach
 * DoProcessContextWindow, which purges stale panes, filters out some documents and calls
 * DoShowForm for each collection item while the host window is locked. Begin-shutdown deletes all
 * forms and disposes the component, and FullFinalizeClass tears everything down and clears the
 * static singletons.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Reflection;
using System.Runtime.InteropServices;

namespace ObroVik.WD
{

/// <summary>
/// Constructing an instance registers it as the static Singleton and replaces any earlier one. The
/// exception manager, window-behaviour and find-window singletons are created only when none exists
/// yet.
/// </summary>
[Guid("ADE6F0D5-1005-406d-B1BF-F9879F000001")]
[ToolboxBitmap(typeof(OBDELIXWordTaskPanesManager), "OBDELIXWordTaskPanesManager.ico")]
[Designer("ObroVik.WD.Design.OBDELIXWordTaskPanesManagerDesigner, ObroVik.WD.2005.Design")]
[ComVisible(true)]
[DesignTimeVisible(true)]
[ToolboxItem(false)]
public sealed class OBDELIXWordTaskPanesManager : Component {
	/// <summary>
	/// Set in InitializeClass and cleared in FullFinalizeClass whatever instance it holds at that
	/// moment.
	/// </summary>
	private static OBDELIXWordTaskPanesManager singleton = null;

	/// <summary>
	/// Gives other classes in this assembly access to the protected Component.DesignMode.
	/// </summary>
	internal bool DesignModeInternal { get { return base.DesignMode; } }
	internal static OBDELIXWordTaskPanesManager Singleton { get { return singleton; } }
	
	private bool disposed = false;

	/// <summary>
	/// Created by DoAddinInitialize. Its handle is handed to each pane through
	/// AppWindowProperty.ReceiverHandle and is IntPtr.Zero until the window exists.
	/// </summary>
	private ObroVik.Extensions.ADXXReceiverWindow receiverWindow = null;
	/// <summary>
	/// Host handle of the last window that passed every filter in DoProcessContextWindow.
	/// DoWindowActivate compares against it to detect a switch between windows, and zero means no
	/// window has been processed yet.
	/// </summary>
	internal IntPtr lastProcessedContextWindow = IntPtr.Zero;

	private ObroVik.Extensions.AddinModuleWrapper addinModuleWrapper = null;
	/// <summary>
	/// Created only when AddinModuleWrapper.HostType equals 2; otherwise it stays null, and
	/// WordVersion reports vUnknown.
	/// </summary>
	private WordApplicationWrapper _wordApplication = null;

	/// <summary>
	/// Cached value of Word's show-windows-in-taskbar property, read during initialization and
	/// refreshed by UpdateShowWindowsInTaskbarFlag.
	/// </summary>
	private bool showWindowsInTaskbarFlag = false;
	
	/// <summary>
	/// Created in the constructor and disposed in FullFinalizeClass. The public Items setter swaps
	/// the reference without disposing the previous collection.
	/// </summary>
	private OBDELIXWordTaskPanesCollection items = null;
	private System.ComponentModel.Container components = null;

	/// <summary>
	/// DisposeAddinModuleEvents disconnects this connector before it disposes the sink.
	/// </summary>
	private ConnectionPointConnector addinModuleConnector = null;
	private AddinEvents addinModuleEvents = null;
	
	/// <summary>
	/// Same pairing for Word application events; DisposeWordEvents disconnects the connector before
	/// it disposes the sink.
	/// </summary>
	private ConnectionPointConnector wordApplicationConnector = null;
	private WordApplicationEvents wordApplicationEvents = null;
	
	/// <summary>
	/// Built after the Word event sink from the integer value of WordVersion, so the Word wrapper
	/// must exist first.
	/// </summary>
	private ObroVik.Extensions.ADXWDHook wordHook = null;
	/// <summary>
	/// Assembly that called SetOwner. CreateForm instantiates pane classes by name from it and
	/// returns null while it is unset.
	/// </summary>
	private Assembly callingAssembly = null;
	
	/// <summary>
	/// Static flags shared by every instance. Restore clears them at the start of
	/// DoAddinInitialize, isAddinInitialize is true only while that method runs, and
	/// WasAddinInitialize turns true when it ends, even after a failure. isShutdown is true only
	/// while DoAddinBeginShutdown deletes forms.
	/// </summary>
	internal class State {
		public static Boolean isShutdown = false;
		public static Boolean WasAddinInitialize = false;
		public static Boolean isAddinInitialize = false;
		public static void Restore() {
			isShutdown = false;
			WasAddinInitialize = false;
			isAddinInitialize = false;
		}
	}
	
	/// <summary>
	/// Both constructors run InitializeClass, so each new instance becomes the static Singleton.
	/// </summary>
	public OBDELIXWordTaskPanesManager() : base() {
		this.InitializeClass();
	}

	/// <summary>
	/// When a container is given, the component is added to it first, so disposing the container
	/// disposes this component too.
	/// </summary>
	public OBDELIXWordTaskPanesManager(System.ComponentModel.IContainer container): base() {
		if (container != null) container.Add(this);
		this.InitializeClass();
	}

	/// <summary>
	/// The disposed flag makes this run once per instance. Outside design mode, FullFinalizeClass
	/// releases Word-side and static resources whatever the value of disposing, which only controls
	/// the components container.
	/// </summary>
	protected override void Dispose(bool disposing) {
		if (!this.disposed) {
			this.disposed = true;
			if (!DesignMode) {
				this.FullFinalizeClass();
			}
			if (disposing) {
				if (components != null) {
					components.Dispose();
				}
			}
			base.Dispose(true);
		}
	}
	
	private void SetCallingAssembly(Assembly assembly) {
		Log.AddMessage("SetCallingAssembly");
		callingAssembly = assembly;
	}
	
	private void ReleaseCallingAssembly() {
		Log.AddMessage("ReleaseCallingAssembly");
		callingAssembly = null;
	}
	
	/// <summary>
	/// The collection receives this manager as its owner.
	/// </summary>
	private void CreateItems() {
		Log.AddMessage("CreateItems");
		items = new OBDELIXWordTaskPanesCollection(this);
	}

	private void DisposeItems() {
		if (items != null) {
			Log.AddMessage("DisposeItems");
			items.Dispose();
			items = null;
		}
	}

	/// <summary>
	/// Installs the Word exception manager only when no shared instance exists. If another one was
	/// set first, it is kept and only a warning is logged. Skipped in design mode.
	/// </summary>
	private void CreateExceptionManager() {
		if (!DesignMode) {
			Log.AddMessage("CreateExceptionManager");
			if (ObroVik.Extensions.ExceptionManager.Instance == null) {
				ObroVik.Extensions.ExceptionManager.Instance = new ADXXWdExceptionManager(this);
			}
			else {
				Log.AddWarning("ExceptionManager.Instance != null");
			}
		}
	}
	
	/// <summary>
	/// Disposes and clears the shared exception manager, whichever code created it.
	/// </summary>
	private void DisposeExceptionManager() {
		if (ObroVik.Extensions.ExceptionManager.Instance != null) {
			Log.AddMessage("DisposeExceptionManager");
			ObroVik.Extensions.ExceptionManager.Instance.Dispose();
			ObroVik.Extensions.ExceptionManager.Instance = null;
		}
	}
	
	/// <summary>
	/// Same create-only-if-absent rule as the exception manager, but this step also runs in design
	/// mode.
	/// </summary>
	private void CreateObdelixAppWindowBehaviour() {
		if (ObroVik.Extensions.ObdelixAppWindowBehaviour.Singleton == null) {
			ObroVik.Extensions.ObdelixAppWindowBehaviour.Singleton = new ObdelixWordAppWindowBehaviour();
		}
		else {
			Log.AddWarning("ObdelixAppWindowBehaviour.Singleton != null");
		}
	}
	
	private void DisposeObdelixAppWindowBehaviour() {
		ObroVik.Extensions.ObdelixAppWindowBehaviour.DisposeSingleton();
	}
	
	/// <summary>
	/// Chooses the sink class and event interface id by Word version; 2003, 2007 and 2010 share one
	/// sink and id. Any other version, including vUnknown, throws. DoAddinInitialize catches that
	/// exception and reports it, so the hook and taskbar steps after this call are skipped.
	/// </summary>
	private void CreateWordEvents() {
		switch (this.WordVersion) {
			case ObroVik.Extensions.OBDELIXWordVersion.v2000:
				this.wordApplicationEvents = new WordApplicationEvents2000(this, this.WordApplication.Object);
				this.wordApplicationConnector = new ConnectionPointConnector(this.wordApplicationEvents, this.WordApplication.Object, new Guid("000209fe-0000-0000-c000-000000000046"));
				break;
			case ObroVik.Extensions.OBDELIXWordVersion.v2002:
				this.wordApplicationEvents = new WordApplicationEvents2002(this, this.WordApplication.Object);
				this.wordApplicationConnector = new ConnectionPointConnector(this.wordApplicationEvents, this.WordApplication.Object, new Guid("00020A00-0000-0000-C000-000000000046"));
				break;
			case ObroVik.Extensions.OBDELIXWordVersion.v2003:
			case ObroVik.Extensions.OBDELIXWordVersion.v2007:
			case ObroVik.Extensions.OBDELIXWordVersion.v2010:
				this.wordApplicationEvents = new WordApplicationEvents2003(this, this.WordApplication.Object);
				this.wordApplicationConnector = new ConnectionPointConnector(this.wordApplicationEvents, this.WordApplication.Object, new Guid("00020A01-0000-0000-C000-000000000046"));
				break;
			default:
				throw new Exception("Unknown PowerPoint Version.");
		}
	}

	/// <summary>
	/// Both fields are set to null afterwards, so repeated calls do nothing.
	/// </summary>
	private void DisposeWordEvents() {
		Log.AddMessage("DisposeWordEvents");
		if (this.wordApplicationConnector != null) {
			Log.AddMessage("wordApplicationConnector.Dispose();");
			this.wordApplicationConnector.Dispose();
			this.wordApplicationConnector = null;
		}
		if (this.wordApplicationEvents != null) {
			Log.AddMessage("wordApplicationEvents.Dispose();");
			this.wordApplicationEvents.Dispose();
			this.wordApplicationEvents = null;
		}
	}

	/// <summary>
	/// SetOwner may dispose this wrapper again right away if the module fails its type check.
	/// </summary>
	private void CreateAddinModuleWrapper(object AddinModule) {
		Log.AddMessage("CreateAddinModuleWrapper");
		this.addinModuleWrapper = new ObroVik.Extensions.AddinModuleWrapper(AddinModule);
	}
	
	private void DisposeAddinModuleWrapper() {
		Log.AddMessage("DisposeAddinModuleWrapper");
		if (this.addinModuleWrapper != null) {
			this.addinModuleWrapper.Dispose();
			this.addinModuleWrapper = null;
		}
	}

	/// <summary>
	/// The hook takes WordVersion as an int, so it is only meaningful after
	/// CreateWordApplicationWrapper has succeeded.
	/// </summary>
	private void CreateHook() {
		Log.AddMessage("CreateHook");
		this.wordHook = new ObroVik.Extensions.ADXWDHook((int)this.WordVersion);
	}
	
	private void DisposeHook() {
		if (this.wordHook != null) {
			Log.AddMessage("DisposeHook");
			this.wordHook.Dispose();
			this.wordHook = null;
		}
	}
	
	/// <summary>
	/// Leaves _wordApplication null for any other host type, and DoAddinInitialize then stops
	/// early.
	/// </summary>
	private void CreateWordApplicationWrapper() {
		if (AddinModuleWrapper.HostType == 2) {
			Log.AddMessage("CreateWordApplicationWrapper");
			_wordApplication = new WordApplicationWrapper(this.AddinModuleWrapper.HostApplication);
		}
	}
	
	private void DisposeWordApplicationWrapper() {
		Log.AddMessage("DisposeWordApplicationWrapper");
		if (_wordApplication != null) {
			Log.AddMessage("DisposeWordApplicationWrapper");
			_wordApplication.Dispose();
			_wordApplication = null;
		}
	}
	
	/// <summary>
	/// Two custom messages are registered: a region close-button click and a may-be-view-changed
	/// check. Each one is built with the new window's handle and this manager, so the window must
	/// be created before ReceiverWindowHandle is read here.
	/// </summary>
	private void CreateReceiverWindow() {
		Log.AddMessage("CreateReceiverWindow");
		receiverWindow = new ObroVik.Extensions.ADXXReceiverWindow("OBDELIXWdReceiverWindowCaption");
		RegionCloseButtonClickMessage message1 = new RegionCloseButtonClickMessage(this.ReceiverWindowHandle, this);
		this.receiverWindow.AddReceiverCustomMessage(message1);
		MayBeViewWasChangedMessage message2 = new MayBeViewWasChangedMessage(this.ReceiverWindowHandle, this);
		this.receiverWindow.AddReceiverCustomMessage(message2);
	}
	
	private void DisposeReceiverWindow() {
		if (this.receiverWindow != null) {
			Log.AddMessage("DisposeReceiverWindow");
			this.receiverWindow.Dispose();
			this.receiverWindow = null;
		}
	}
	
	/// <summary>
	/// Needs AddinModuleWrapper, so it is only called from SetOwner after the wrapper has passed
	/// its type check.
	/// </summary>
	private void CreateAddinModuleEvents() {
		Log.AddMessage("CreateAddinModuleEvents");
		this.addinModuleEvents = new AddinEvents(this);
		this.addinModuleConnector = new ConnectionPointConnector(this.addinModuleEvents, this.AddinModuleWrapper.AddinModuleObj, new Guid("441D6D15-71C6-43f7-89AF-B56EA1516DAE"));
	}
	
	private void DisposeAddinModuleEvents() {
		Log.AddMessage("DisposeAddinModuleEvents");
		if (this.addinModuleConnector != null) {
			Log.AddMessage("DisposeAddinModuleConnector");
			this.addinModuleConnector.Dispose();
			this.addinModuleConnector = null;
		}
		if (this.addinModuleEvents != null) {
			Log.AddMessage("DisposeAddinModuleEvents");
			this.addinModuleEvents.Dispose();
			this.addinModuleEvents = null;
		}
	}
	
	/// <summary>
	/// Undoes what SetOwner set up, inside a log indent scope. Fields that are already null are
	/// skipped.
	/// </summary>
	private void ReleaseOwner() {
		using(new ObroVik.Extensions.LogIndent("ReleaseOwner")) {
			this.ReleaseCallingAssembly();
			this.DisposeAddinModuleWrapper();
			this.DisposeAddinModuleEvents();
		}
	}
	
	/// <summary>
	/// Creates the item collection first and then the shared helpers; only the exception manager is
	/// skipped in design mode. FindWindowFactory receives the Word-specific factory unless another
	/// factory is already present.
	/// </summary>
	private void InitializeClass() {
		CreateItems();
		CreateExceptionManager();
		CreateObdelixAppWindowBehaviour();
		
		singleton = this;
		if (ObroVik.Extensions.FindWindowFactory.Singleton == null) {
			ObroVik.Extensions.FindWindowFactory.Singleton = new FindWordWindowFactory();
		}
		else {
			Log.AddWarning("FindWindowFactory.Singleton != null");
		}
	}
	
	/// <summary>
	/// Items are disposed first, then the Word-side objects: receiver window, hook, owner links,
	/// event sinks and application wrapper. The shared singletons go last. An exception stops the
	/// remaining steps and is passed to ProcessError.
	/// </summary>
	private void FullFinalizeClass() {
		Log.AddMessage("FullFinalizeClass");
		try {
			DisposeItems();
			if (!DesignMode) {
				this.DisposeReceiverWindow();
				this.DisposeHook();
				this.ReleaseOwner();
				this.DisposeWordEvents();
				this.DisposeWordApplicationWrapper();
			}
			DisposeExceptionManager();
			this.DisposeObdelixAppWindowBehaviour();
			
			// Cleared unconditionally, even if another instance had become the singleton in the
			// meantime.
			singleton = null;

			ObroVik.Extensions.FindWindowFactory.DisposeSingleton();
		}
		catch (Exception exc) {
			ObroVik.Extensions.ExceptionManager.ProcessError(exc, this, this.GetType().Name + "." + System.Reflection.MethodBase.GetCurrentMethod().Name);
		}
	}
	
	/// <summary>
	/// Null until SetOwner succeeds and again after ReleaseOwner.
	/// </summary>
	[Browsable(false), Description("Returns the add-in module the component is located on.")]
	public object AddinModule {
		get {
			if (this.AddinModuleWrapper != null) {
				return this.AddinModuleWrapper.AddinModuleObj;
			}
			else {
				return null;
			}
		}
	}

	/// <summary>
	/// A null owner or a second call throws, but the catch below reports both exceptions through
	/// the exception manager, so the caller never sees them. If CheckAddinModuleTypeCompatibility
	/// rejects the module for the four listed names, the wrapper is dropped and the method returns
	/// quietly with no owner. Otherwise the calling assembly is captured and module events are
	/// subscribed.
	/// </summary>
	[Description("This member supports the Add-in Express infrastructure and is not intended to be used directly from your code.")]
	public void SetOwner(object AddinModule) {
		try {
			if (!DesignMode) {
				Log.AddSystemInfo("Start Time: " + DateTime.Now.ToString());
				Log.AddSystemInfo(Globals.ProductVersionAndPackage());

				Log.AddMessage("SetOwner");
				if (AddinModule == null) {
					throw new System.ArgumentException("Can not initialize owner to null");
				}
				if (this.AddinModuleWrapperInitialized) {
					throw new System.Exception("Effort set initialized owner");
				}
				CreateAddinModuleWrapper(AddinModule);
				if (!this.AddinModuleWrapper.CheckAddinModuleTypeCompatibility(new string[] {"OBDELIXAddinModule", "OBDELIXWordModule", "OBDELIXWordAddin", "OBDELIXAddin"})) {
					DisposeAddinModuleWrapper();
					return;
				}
				// Assembly.GetCallingAssembly returns the assembly of the code that invoked
				// SetOwner; CreateForm later resolves pane class names in it.
				SetCallingAssembly(Assembly.GetCallingAssembly());
				CreateAddinModuleEvents();
			}
		}
		catch (Exception exc) {
			ObroVik.Extensions.ExceptionManager.ProcessError(exc, this, this.GetType().Name + "." + System.Reflection.MethodBase.GetCurrentMethod().Name);
		}		
	}

	/// <summary>
	/// Reads WordApplication.Object directly, so it only works after DoAddinInitialize has created
	/// the Word wrapper.
	/// </summary>
	[Browsable(false), Description("Returns a reference to Word.Application (a COM object).")]
	public object WordAppObj { get { return this.WordApplication.Object; } }
	[DesignerSerializationVisibility(DesignerSerializationVisibility.Content), Description("A collection of items that manage form embedding. Every item (of the OBDELIXWordTaskPanesCollectionItem type) specifies the form to be embedded as well as the position and other aspects of form embedding.")]
	public OBDELIXWordTaskPanesCollection Items { get { return items; } set { items = value; } }

	
	// Front-end events
	
	[Category("Add-in Express"), Description("Occurs before the Word Forms Manager is initialized.")]
	public event ObroVik.WD.OBDELIXInitializeEventHandler OBDELIXInitialize;
	[Category("Add-in Express"), Description("Occurs before a form instance (of the OBDELIXWordTaskPane Type) is created. Allows preventing the creation of the instance. ")]
	public event ObroVik.WD.OBDELIXBeforeTaskPaneInstanceCreateEventHandler OBDELIXBeforeTaskPaneInstanceCreate;
	[Category("Add-in Express"), Description("Occurs when the OBDELIXWordTaskPanesManager generates an exception.")]
	public event ObroVik.WD.OBDELIXErrorEventHandler OBDELIXError;
	
	internal WordApplicationWrapper WordApplication { get { return _wordApplication; } }
	
	/// <summary>
	/// vUnknown whenever no Word wrapper exists, and CreateWordEvents rejects that value.
	/// </summary>
	internal ObroVik.Extensions.OBDELIXWordVersion WordVersion {
		get {
			if (this.WordApplication != null) {
				return this.WordApplication.WordVersion;
			}
			else {
				return ObroVik.Extensions.OBDELIXWordVersion.vUnknown;
			}
		}
	}

	internal Assembly CallingAssembly { get { return callingAssembly; } }
	
	/// <summary>
	/// An item is considered only if it has a known position, a non-empty pane class name and is
	/// enabled. SetAppWindowProperty fills in the target window for this context. An existing pane
	/// for the context's host window is reused; otherwise BeforeTaskPaneInstanceCreate handlers may
	/// cancel creation. A pane is shown only if it is invisible, not marked hidden by the developer
	/// (as DoRegionCloseButtonClick marks it), and not injected.
	/// </summary>
	internal void DoShowForm(OBDELIXWordTaskPanesCollectionItem Item, WordContextArgs ContextArgs) {
		Log.AddMessage("DoShowForm");
		Boolean PropertiesIsSetToShowUpForm = Item.Position != OBDELIXWordTaskPanePosition.Unknown && Item.TaskPaneClassName.Length > 0 && Item.Enabled;
		if (!PropertiesIsSetToShowUpForm) {
			Log.AddMessage("!PropertiesIsSetToShowUpForm");
		}
		else {
			try {
				ObroVik.Extensions.AppWindowProperty appwindowproperty = new ObroVik.Extensions.AppWindowProperty();
				Item.SetAppWindowProperty(ContextArgs, ref appwindowproperty);
				appwindowproperty.ReceiverHandle = this.ReceiverWindowHandle;
				// The handle is read as an Int32, so zero or any value that reads as negative
				// counts as no window, and nothing is shown.
				Boolean CanUpForm = (int)appwindowproperty.WindowHandle > 0;
				if (CanUpForm) {
					OBDELIXWordTaskPane TaskPaneInstance = Item.FindForm(ContextArgs.HostHandle);
					if (TaskPaneInstance == null) {
						// The args are disposed once the decision is made. If a handler cancels,
						// TaskPaneInstance stays null and the show step below is skipped.
						using (OBDELIXBeforeTaskPaneInstanceCreateEventArgs e = new OBDELIXBeforeTaskPaneInstanceCreateEventArgs(Item)) {
							OnOBDELIXBeforeFormInstanceCreate(e);
							if (!e.Cancel) {
								TaskPaneInstance = Item.CreateTaskPane();
								if (TaskPaneInstance == null) {
									Log.AddWarning(string.Format("A {0} form has not been created.", Item.AssemblyTaskPaneClassName));
									// Thrown into the catch below, so the failure is reported
									// through the exception manager rather than passed to the
									// caller.
									throw new Exception(string.Format("A {0} form has not been created.", Item.TaskPaneClassName));
								}
							}
						}
					}
					if (TaskPaneInstance != null && !TaskPaneInstance.Visible && !TaskPaneInstance.IsHiddenByDeveloper && !TaskPaneInstance.Injected) {
						TaskPaneInstance.SetContext(ContextArgs, appwindowproperty);
						TaskPaneInstance.ObdelixWdShow(appwindowproperty, true);
					}
				}
			}
			catch(Exception exc) {
				ObroVik.Extensions.ExceptionManager.ProcessError(exc, this, this.GetType().Name + "." + System.Reflection.MethodBase.GetCurrentMethod().Name);
			}
		}
	}

	/// <summary>
	/// Linear search over every instance of every item. Returns the first pane with a matching
	/// window handle, or null.
	/// </summary>
	internal OBDELIXWordTaskPane FindFormByHandle(IntPtr formHandle) {
		for (Int32 i = 0; i < Items.Count; i++) {
			foreach (OBDELIXWordTaskPane taskPane in Items[i].taskPaneInstances) {
				if (taskPane.Handle == formHandle) {
					return taskPane;
				}
			}
		}
		return null;
	}
	
	/// <summary>
	/// A handle that matches no pane passes null on; the overload's try block then catches the
	/// failing call and reports it.
	/// </summary>
	internal void DoRegionCloseButtonClick(IntPtr formHandle) {
		OBDELIXWordTaskPane TaskPaneInstance = FindFormByHandle(formHandle);
		DoRegionCloseButtonClick(TaskPaneInstance);
	}

	/// <summary>
	/// Forms tied to the destroyed window are hidden across all add-ins first, then each item hides
	/// its own forms for the host window.
	/// </summary>
	internal void DoHideFormWhenWindowIsDestroyed(IntPtr HostHandle, IntPtr WindowHandle) {
		ObroVik.Extensions.ObdelixAppWindowBehaviour.HideAllFormsInAllAddins(WindowHandle);
		for (Int32 i = 0; i < Items.Count; i++) {
			Items[i].HideFormsByHostHandle(HostHandle);
		}
	}

	/// <summary>
	/// Each item drops panes whose host window is no longer visible; called at the start of every
	/// context pass.
	/// </summary>
	internal void DeleteFormsForNotVisibleHostHandle() {
		for (Int32 i = 0; i < Items.Count; i++) {
			Items[i].DeleteFormsForNotVisibleHostHandle();
		}
	}
	
	internal void DeleteFormsByHostHandle(IntPtr HostHandle) {
		for (Int32 i = 0; i < Items.Count; i++) {
			Items[i].DeleteFormsByHostHandle(HostHandle);
		}
	}

	/// <summary>
	/// Items are processed in collection order, so earlier items are embedded first.
	/// </summary>
	internal void DoShowForms(WordContextArgs Context) {
		for (Int32 i = 0; i < Items.Count; i++) {
			DoShowForm(Items[i], Context);
		}
	}

	internal void DoDocumentChange(WordContextArgs Context) {
		this.DoProcessContextWindow(Context);
	}
	
	/// <summary>
	/// ForceUpdate is set only when a different, earlier-processed window exists. The first
	/// activation, or activating the same window again, processes just that window. Example: panes
	/// were last laid out for window A; activating B processes B, then walks every visible Word
	/// window, A included.
	/// </summary>
	internal void DoWindowActivate(WordContextArgs Context) {
		Boolean ForceUpdate = false;
		if (this.lastProcessedContextWindow != Context.HostHandle) {
			if (this.lastProcessedContextWindow != IntPtr.Zero) {
				ForceUpdate = true;
			}
		}
		Context.ContextCause = ContextCause.WindowActivate;
		this.DoProcessContextWindow(Context);
		if (ForceUpdate) {
			DoProcessAllWordWindows();
		}
	}
	
	/// <summary>
	/// Runs a context pass only for a visible host; an invisible one is only logged. The context
	/// args are disposed right after the pass.
	/// </summary>
	internal void DoCheckMayBeViewWasChangedMessage(IntPtr hostHandle) {
		using(new ObroVik.Extensions.LogIndent("DoCheckMayBeViewWasChangedMessage")) {
			if (ObroVik.Extensions.WindowsAPI.IsWindowVisible(hostHandle)) {
				using(WordContextArgs wContext = new WordContextArgs(this, hostHandle)) {
						this.DoProcessContextWindow(wContext);
				}
			}
			else {
				Log.AddMessage(string.Format("HostHandle is not visible {0:X}", hostHandle.ToInt64()));
			}
		}
	}
	
	/// <summary>
	/// Stale panes are purged before any filter, so even rejected contexts clean up. Unknown or
	/// e-mail documents, and contexts not valid for pane creation, stop here and leave
	/// lastProcessedContextWindow unchanged.
	/// </summary>
	internal void DoProcessContextWindow(WordContextArgs Context) {
		Log.AddMessage("DoProcessActiveAPIWindow " + Context.DocumentType.ToString());
		DeleteFormsForNotVisibleHostHandle();
		if (Context.DocumentType == WordDocumentType.Unknown) {
			Log.AddMessage("return " + Context.DocumentType.ToString());
			return;
		}
		else if (Context.DocumentType == WordDocumentType.WordEmailDocument) {
			Log.AddMessage("return " + Context.DocumentType.ToString());
			return;
		}
		else if (!Context.IsValidForTaskPaneCreating) {
			Log.AddMessage("return not IsValidForTaskPaneCreating");
			return;
		}
		try {
			// The host handle is locked while every item is shown. Passing IntPtr.Zero in finally
			// releases the lock even if showing throws.
			ObroVik.Extensions.WindowsAPI.APILockWindowUpdate(Context.HostHandle);
			this.DoShowForms(Context);
		}
		finally {
			ObroVik.Extensions.WindowsAPI.APILockWindowUpdate(IntPtr.Zero);
		}
		// Recorded only after the show pass completes, so an exception escaping DoShowForms keeps
		// the previous window recorded.
		this.lastProcessedContextWindow = Context.HostHandle;
	}
	
	/// <summary>
	/// Uses the same lock-and-release pattern around hiding the destroyed window's forms in all
	/// add-ins. Unlike DoHideFormWhenWindowIsDestroyed, it does not ask items to hide by host
	/// handle.
	/// </summary>
	internal void DoDestroyAppWindowHandle(IntPtr HostHandle, IntPtr WindowHandle) {
		ObroVik.Extensions.WindowsAPI.APILockWindowUpdate(HostHandle);
		try {
			ObroVik.Extensions.ObdelixAppWindowBehaviour.HideAllFormsInAllAddins(WindowHandle);
		}
		finally {
			ObroVik.Extensions.WindowsAPI.APILockWindowUpdate(IntPtr.Zero);
		}
	}

	/// <summary>
	/// Raises the pane's close-button event with fresh args. CloseForm marks the pane hidden by the
	/// developer before hiding it, which keeps DoShowForm from showing it again. DisableItem turns
	/// off the pane's whole item, so DoShowForm skips the item. Both flags may be set together.
	/// </summary>
	internal void DoRegionCloseButtonClick(OBDELIXWordTaskPane form) {
		try {
			using (OBDELIXCloseButtonClickEventArgs e = new OBDELIXCloseButtonClickEventArgs()) {
				form.OnOBDELIXCloseButtonClick(e);
				if (e.CloseForm) {
					form.MarkHiddenByDeveloper(true);
					form.ObdelixWdHide(true);
				}
				if (e.DisableItem) {
					ObroVik.WD.OBDELIXWordTaskPanesCollectionItem item = form.Item;
					item.Enabled = false;
				}
			}
		}
		catch(Exception exc) {
			ObroVik.Extensions.ExceptionManager.ProcessError(exc, this, this.GetType().Name + "." + System.Reflection.MethodBase.GetCurrentMethod().Name);
		}
	}
	
	/// <summary>
	/// Returns WDDocument for every item, whatever its settings.
	/// </summary>
	internal ObroVik.Extensions.ObdelixItemType GetObdelixItemType(OBDELIXWordTaskPanesCollectionItem Item) {
		return ObroVik.Extensions.ObdelixItemType.WDDocument;
	}
	
	/// <summary>
	/// Maps the item's pane position to the matching layout; Unknown or any other position throws.
	/// </summary>
	internal ObroVik.Extensions.OBDELIXWindowLayout GetObdelixLayout(OBDELIXWordTaskPanesCollectionItem Item, ObroVik.Extensions.ObdelixItemType ItemType) {
		switch (Item.Position) {
			case OBDELIXWordTaskPanePosition.Top:
				return ObroVik.Extensions.OBDELIXWindowLayout.Top;
			case OBDELIXWordTaskPanePosition.Bottom:
				return ObroVik.Extensions.OBDELIXWindowLayout.Bottom;
			case OBDELIXWordTaskPanePosition.Right:
				return ObroVik.Extensions.OBDELIXWindowLayout.Right;
			case OBDELIXWordTaskPanePosition.Left:
				return ObroVik.Extensions.OBDELIXWindowLayout.Left;
			default:
				throw new Exception("GetObdelixLayout: The accordance not found.");
		}
	}

	/// <summary>
	/// Zero before CreateReceiverWindow and after DisposeReceiverWindow.
	/// </summary>
	internal IntPtr ReceiverWindowHandle {
		get { 
			if (receiverWindow == null) {
				return IntPtr.Zero;
			}
			else {
				return this.receiverWindow.Handle; 
			}
		}
	}

	/// <summary>
	/// Any position without a direct counterpart, Unknown included, yields Unknown, so this method
	/// never throws.
	/// </summary>
	internal static OBDELIXWordAllowedDropPositions ConvertPositionToAllowedDropPosition(OBDELIXWordTaskPanePosition Position) {
		switch (Position) {
			case OBDELIXWordTaskPanePosition.Bottom:
				return OBDELIXWordAllowedDropPositions.Bottom;
			case OBDELIXWordTaskPanePosition.Left:
				return OBDELIXWordAllowedDropPositions.Left;
			case OBDELIXWordTaskPanePosition.Right:
				return OBDELIXWordAllowedDropPositions.Right;
			case OBDELIXWordTaskPanePosition.Top:
				return OBDELIXWordAllowedDropPositions.Top;
			case OBDELIXWordTaskPanePosition.Unknown:
				return OBDELIXWordAllowedDropPositions.Unknown;
			default:
				return OBDELIXWordAllowedDropPositions.Unknown;
		}
	}
	
	/// <summary>
	/// Only items that allow drag and drop restore a saved position. DoAddinInitialize calls this
	/// before OBDELIXInitialize is raised.
	/// </summary>
	internal void LoadPositionsFromRegistry() {
		Log.AddMessage("LoadPositionsFromRegistry");
		foreach (OBDELIXWordTaskPanesCollectionItem item in Items) {
			if (item.IsDragDropAllowed) {
				item.LoadPositionFromRegistry();
			}
		}
	}

	/// <summary>
	/// True if any single edge is both allowed for the item and equal to the requested layout;
	/// edges are tried bottom, left, right, top. Example: allowed Left|Top with layout Top: Bottom
	/// is not allowed, Left is allowed but maps to Left, and Top passes.
	/// </summary>
	internal Boolean CheckAllowedDropPosition(OBDELIXWordTaskPanesCollectionItem Item, ObroVik.Extensions.OBDELIXWindowLayout WindowLayout) {
		if (this.CompareAllowedDropPositionsAndWindowLayout(Item, WindowLayout, OBDELIXWordAllowedDropPositions.Bottom)) return true;
		else if (this.CompareAllowedDropPositionsAndWindowLayout(Item, WindowLayout, OBDELIXWordAllowedDropPositions.Left)) return true;
		else if (this.CompareAllowedDropPositionsAndWindowLayout(Item, WindowLayout, OBDELIXWordAllowedDropPositions.Right)) return true;
		else if (this.CompareAllowedDropPositionsAndWindowLayout(Item, WindowLayout, OBDELIXWordAllowedDropPositions.Top)) return true;
		else return false;
	}
	
	internal Boolean CompareAllowedDropPositionsAndWindowLayout(OBDELIXWordTaskPanesCollectionItem Item, ObroVik.Extensions.OBDELIXWindowLayout WindowLayout, OBDELIXWordAllowedDropPositions AllowedDropPosition) {
		// Every bit of AllowedDropPosition must be set in the item's mask; because callers pass
		// single edges, this works as a membership test.
		if ((Item.AllowedDropPositions & AllowedDropPosition) == AllowedDropPosition) {
			ObroVik.Extensions.OBDELIXWindowLayout x = this.GetOBDELIXWindowLayout(AllowedDropPosition);
			if (x == WindowLayout) {
				return true;
			}
		}
		return false;
	}
	
	/// <summary>
	/// Only single-edge values map; combined values and Unknown throw.
	/// </summary>
	internal ObroVik.Extensions.OBDELIXWindowLayout GetOBDELIXWindowLayout(OBDELIXWordAllowedDropPositions AllowedDropPosition) {
		switch (AllowedDropPosition) {
			case OBDELIXWordAllowedDropPositions.Top:
				return ObroVik.Extensions.OBDELIXWindowLayout.Top;
			case OBDELIXWordAllowedDropPositions.Bottom:
				return ObroVik.Extensions.OBDELIXWindowLayout.Bottom;
			case OBDELIXWordAllowedDropPositions.Right:
				return ObroVik.Extensions.OBDELIXWindowLayout.Right;
			case OBDELIXWordAllowedDropPositions.Left:
				return ObroVik.Extensions.OBDELIXWindowLayout.Left;
			default:
				throw new Exception("GetObdelixLayout: The OBDELIXWindowLayout is not found.");
		}
	}
	
	/// <summary>
	/// Only WDMain items have a mapping, and a layout without a case returns Unknown. Any other
	/// item type throws.
	/// </summary>
	internal OBDELIXWordTaskPanePosition GetPosition(ObroVik.Extensions.ObdelixItemType ItemType, ObroVik.Extensions.OBDELIXWindowLayout WindowLayout) {
		switch (ItemType) {
			case ObroVik.Extensions.ObdelixItemType.WDMain:
				switch (WindowLayout) {
					case ObroVik.Extensions.OBDELIXWindowLayout.Bottom:
						return OBDELIXWordTaskPanePosition.Bottom;
					case ObroVik.Extensions.OBDELIXWindowLayout.Left:
						return OBDELIXWordTaskPanePosition.Left;
					case ObroVik.Extensions.OBDELIXWindowLayout.Right:
						return OBDELIXWordTaskPanePosition.Right;
					case ObroVik.Extensions.OBDELIXWindowLayout.Top:
						return OBDELIXWordTaskPanePosition.Top;
					default:
						return OBDELIXWordTaskPanePosition.Unknown;
				}
		}
		throw new Exception("GetPosition: The OBDELIXWordTaskPanePosition is not found.");
	}
	
	/// <summary>
	/// Reads the saved size for a position from the per-user key, under the position key followed
	/// by the size suffix. The GetValue default is 0, so a missing value returns 0, and finally
	/// closes the key on every path. The stored value is unboxed as int, so a value of another type
	/// throws InvalidCastException to the caller.
	/// </summary>
	internal int GetPositionSize(OBDELIXWordTaskPanePosition Position) {
		int value = 0;
		Microsoft.Win32.RegistryKey key = null;
		Object regkeyValue = null;
		try {
			string PositionKey = OBDELIXWordTaskPane.GetPositionKey(Position);
			key = ObdelixRegistryKey();
			if (key != null) {
				// The default returned when the value is missing is the local value, which is
				// still 0 here.
				regkeyValue = key.GetValue(PositionKey + ObroVik.Extensions.OBDELIXForm.SizeKeyValue, value);
				if (regkeyValue != null) {
					return (int)regkeyValue;
				}
			}
		}
		finally {
			if (key != null) {
				key.Close();
			}
		}
		return value;
	}
	
	/// <summary>
	/// Opens or creates HKEY_CURRENT_USER\Software\Microsoft\Office\Word\AddIns followed by the
	/// Globals.ADXWDForm name; each CreateSubKey creates a missing level. The caller must close the
	/// returned key.
	/// </summary>
	internal static Microsoft.Win32.RegistryKey ObdelixRegistryKey() {
		Microsoft.Win32.RegistryKey x = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software").CreateSubKey("Microsoft").CreateSubKey("Office");
		x = x.CreateSubKey("Word").CreateSubKey("AddIns").CreateSubKey(ObroVik.WD.Globals.ADXWDForm);
		return x;
	}
	
	/// <summary>
	/// Null without an owner or when the module wrapper returns no key. Otherwise the same subkey
	/// name is used under the add-in's own key, and it is created if missing.
	/// </summary>
	internal Microsoft.Win32.RegistryKey ObdelixLocalRegistryKey() {
		if (this.AddinModule != null) {
			Microsoft.Win32.RegistryKey x = ObroVik.Extensions.AddinModuleWrapper.GetRegistryKey(this.AddinModule);
			if (x != null) {
				return x.CreateSubKey(ObroVik.WD.Globals.ADXWDForm);
			}
		}
		return null;
	}

	/// <summary>
	/// Reads the shared static flag, so it reflects whichever instance last ran DoAddinInitialize.
	/// </summary>
	internal Boolean WasAddinInitialize { 
		get {
			return OBDELIXWordTaskPanesManager.State.WasAddinInitialize;
		}
	}

	
	#region Proccessing windows
	/// <summary>
	/// Runs a full context pass for each visible window of the Word window class and disposes each
	/// context afterwards. Used at start-up when documents are open and when activation moves to
	/// another window.
	/// </summary>
	private void DoProcessAllWordWindows() {
		ObroVik.Extensions.WindowsAPI.FindWindowUtil fw = new ObroVik.Extensions.WindowsAPI.FindWindowUtil(IntPtr.Zero, 0, Globals.WordWindowClassName, string.Empty);
		foreach (IntPtr handle in fw.Handles) {
			if (ObroVik.Extensions.WindowsAPI.IsWindowVisible(handle)) {
				using (WordContextArgs wContext = new WordContextArgs(this, handle)) {
					this.DoProcessContextWindow(wContext);
				}
			}
		}
	}
	
	/// <summary>
	/// Called from DoAddinInitialize when Word already has documents open.
	/// </summary>
	private void ProcessEnableByCOMAddinsDialog() {
		DoProcessAllWordWindows();
	}
	
	internal Boolean ShowWindowsInTaskbar {
		get {
			return showWindowsInTaskbarFlag;
		}
	}

	/// <summary>
	/// Re-reads Word's property, so WordApplication must exist.
	/// </summary>
	internal void UpdateShowWindowsInTaskbarFlag() {
		Log.AddMessage("UpdateShowWindowsInTaskbarFlag");
		Boolean tempFlag = this.WordApplication.GetShowWindowsInTaskbarProperty();
		if (showWindowsInTaskbarFlag != tempFlag) {
			showWindowsInTaskbarFlag = tempFlag;
		}
	}
	#endregion

	#region Handling Add-in Events
	/// <summary>
	/// The Word wrapper must exist before any Word-specific step. Positions are loaded before
	/// OBDELIXInitialize is raised, and the receiver window is created before the event sink and
	/// the hook. A non-Word host returns after the wrapper check, and finally still sets
	/// WasAddinInitialize. Any exception skips the remaining steps and is reported.
	/// </summary>
	internal void DoAddinInitialize(Object sender, EventArgs ea) {
		Log.AddMessage("DoAddinInitialize");
		try {
			OBDELIXWordTaskPanesManager.State.Restore();
			OBDELIXWordTaskPanesManager.State.isAddinInitialize = true;
			
			CreateWordApplicationWrapper();
			if (this.WordApplication == null) {
				Log.AddMessage("This application is not Word");
				return;
			}
			this.LoadPositionsFromRegistry();
			this.OnOBDELIXInitialize();
			this.CreateReceiverWindow();
			this.CreateWordEvents();
			this.CreateHook();
			this.InitializeShowWindowsInTaskbarFlag();
			this.UpdateShowWindowsInTaskbarFlag();
			// With documents already open, every visible Word window is processed immediately
			// instead of waiting for a Word event.
			if (this.WordApplication.DocumensCount > 0) {
				this.ProcessEnableByCOMAddinsDialog();
			}
		}
		catch (Exception exc) {
			ObroVik.Extensions.ExceptionManager.ProcessError(exc, this, this.GetType().Name + "." + System.Reflection.MethodBase.GetCurrentMethod().Name);
		}
		finally {
			OBDELIXWordTaskPanesManager.State.isAddinInitialize = false;
			OBDELIXWordTaskPanesManager.State.WasAddinInitialize = true;
		}
	}
	
	internal void DoAddinStartupComplete(Object sender, EventArgs ea) {
		Log.AddMessage("DoAddinStartupComplete");
		System.Windows.Forms.Form f = new System.Windows.Forms.Form();
		f.Dispose();
	}
	
	/// <summary>
	/// isShutdown is true only while forms are deleted. The finally block clears the flag and
	/// disposes this manager even if deletion throws; outside design mode, disposing runs
	/// FullFinalizeClass.
	/// </summary>
	internal void DoAddinBeginShutdown(Object sender, EventArgs e) {
		Log.AddMessage("DoAddinBeginShutdown");
		try {
			OBDELIXWordTaskPanesManager.State.isShutdown = true;
			DeleteAllForms();
		}
		finally {
			OBDELIXWordTaskPanesManager.State.isShutdown = false;
			this.Dispose();
		}
	}

	internal void DoAddinFinalize(Object sender, EventArgs e) {
		Log.AddMessage("DoAddinFinalize");
	}
	
	/// <summary>
	/// OBDELIXError subscribers get the first chance. The shared handler receives the exception
	/// only when no subscriber sets Handled.
	/// </summary>
	internal void DoProcessError(Exception e, object sender, string whereHappened) {
		Log.AddWarning(string.Format("ProcessError {0}", whereHappened));
		using(OBDELIXErrorEventArgs ea = new OBDELIXErrorEventArgs(e)) {
			this.OnOBDELIXError(ea);
			if (!ea.Handled) {
				ObroVik.Extensions.OBDELIXExceptionManager.DoError(e, this, whereHappened);
			}
		}
	}

	#endregion
	

	/// <summary>
	/// Does nothing for a visible pane. Otherwise it builds a context from the manager alone and
	/// runs DoShowForm for the pane's item, so that context decides the target window.
	/// </summary>
	internal void TryShow(OBDELIXWordTaskPane form) {
		if (! form.Visible) {
			using(WordContextArgs wContext = new WordContextArgs(this)) {
				this.DoShowForm(form.Item, wContext);
			}
		}
	}

	#region private add-in express
	private Boolean GetShowWindowsInTaskbarFlag() {
		return showWindowsInTaskbarFlag;
	}

	private void InitializeShowWindowsInTaskbarFlag() {
		showWindowsInTaskbarFlag = this.WordApplication.GetShowWindowsInTaskbarProperty();
	}
	
	
	
	private ObroVik.Extensions.ADXXReceiverWindow ReceiverWindow { 
		get {
			return this.receiverWindow;
		}
	}

	private Boolean AddinModuleWrapperInitialized { get { return ! (this.addinModuleWrapper == null); } }
	private ObroVik.Extensions.AddinModuleWrapper AddinModuleWrapper { get { return addinModuleWrapper; } }
	
	/// <summary>
	/// Copying the delegate to a local keeps a concurrent unsubscribe from nulling it between the
	/// check and the call. A throwing handler is reported, and later handlers in the chain do not
	/// run.
	/// </summary>
	private void OnOBDELIXInitialize() {
		ObroVik.WD.OBDELIXInitializeEventHandler OBDELIXInitializeEvent = this.OBDELIXInitialize;
		if (OBDELIXInitializeEvent != null) {
			try {
				using (OBDELIXInitializeEventArgs eventArgs = new OBDELIXInitializeEventArgs()) {
					Log.AddMessage("Before OBDELIXInitialize");
					OBDELIXInitializeEvent(this, eventArgs);
					Log.AddMessage("After OBDELIXInitialize");
				}
			}
			catch(Exception exc) {
				ObroVik.Extensions.ExceptionManager.ProcessError(exc, this, this.GetType().Name + "." + System.Reflection.MethodBase.GetCurrentMethod().Name);
			}
		}
	}

	/// <summary>
	/// Handlers run inside an OBDELIXEventRaising scope with LockRegionState. If a handler throws,
	/// the exception is reported and e.Cancel keeps its value, so creation goes ahead unless the
	/// event was already cancelled.
	/// </summary>
	private void OnOBDELIXBeforeFormInstanceCreate(ObroVik.WD.OBDELIXBeforeTaskPaneInstanceCreateEventArgs e) {
		ObroVik.WD.OBDELIXBeforeTaskPaneInstanceCreateEventHandler OBDELIXBeforeFormInstanceCreateEvent = this.OBDELIXBeforeTaskPaneInstanceCreate;
		if (OBDELIXBeforeFormInstanceCreateEvent != null) {
			try {
				using(new ObroVik.Extensions.OBDELIXEventRaising("OBDELIXBeforeTaskPaneInstanceCreate", ObroVik.Extensions.EventOptions.LockRegionState)) {
					OBDELIXBeforeFormInstanceCreateEvent(this, e);
				}
			}
			catch(Exception exc) {
				ObroVik.Extensions.ExceptionManager.ProcessError(exc, this, this.GetType().Name + "." + System.Reflection.MethodBase.GetCurrentMethod().Name);
			}
		}
	}

	/// <summary>
	/// Overload that raises the event with caller-supplied args inside an event-raising scope;
	/// DoAddinInitialize uses the parameterless overload.
	/// </summary>
	private void OnOBDELIXInitialize(ObroVik.WD.OBDELIXInitializeEventArgs e) {
		ObroVik.WD.OBDELIXInitializeEventHandler OBDELIXInitializeEvent = this.OBDELIXInitialize;
		if (OBDELIXInitializeEvent != null) {
			try {
				using(new ObroVik.Extensions.OBDELIXEventRaising("OBDELIXInitialize", ObroVik.Extensions.EventOptions.LockRegionState)) {
					OBDELIXInitializeEvent(this, e);
				}
			}
			catch(Exception exc) {
				ObroVik.Extensions.ExceptionManager.ProcessError(exc, this, this.GetType().Name + "." + System.Reflection.MethodBase.GetCurrentMethod().Name);
			}
		}
	}
	
	private void OnOBDELIXError(ObroVik.WD.OBDELIXErrorEventArgs e) {
		ObroVik.WD.OBDELIXErrorEventHandler OBDELIXErrorEvent = this.OBDELIXError;
		if (OBDELIXErrorEvent != null) {
			try {
				using(new ObroVik.Extensions.OBDELIXEventRaising("OBDELIXError", ObroVik.Extensions.EventOptions.LockRegionState)) {
					OBDELIXErrorEvent(this, e);
				}
			}
			catch(Exception exc) {
				ObroVik.Extensions.ExceptionManager.ProcessError(exc, this, this.GetType().Name + "." + System.Reflection.MethodBase.GetCurrentMethod().Name);
			}
		}
	}
	
	
	/// <summary>
	/// Returns null for a null item, a missing calling assembly, a class name not found in that
	/// assembly, or an object that is not a pane. Assembly.CreateInstance needs a public
	/// parameterless constructor.
	/// </summary>
	private OBDELIXWordTaskPane CreateForm(OBDELIXWordTaskPanesCollectionItem Item) {
		if (Item == null) return null;
		if (this.CallingAssembly == null) return null;
		Object taskPaneObj = this.CallingAssembly.CreateInstance(Item.AssemblyTaskPaneClassName);
		if (taskPaneObj == null) return null;
		else if (taskPaneObj is OBDELIXWordTaskPane) {
			return taskPaneObj as OBDELIXWordTaskPane;
		}
		else return null;
	}
	
	/// <summary>
	/// Two passes over the items: first each item hides its non-active forms, then all its forms.
	/// Across items, non-active panes are therefore hidden before any active one.
	/// </summary>
	private void HideAllForms() {
		Int32 i = 0;
		for (; i < Items.Count; i++) {
			Items[i].HideAllNotActiveForms();
		}
		i = 0;
		for (; i < Items.Count; i++) {
			Items[i].HideAllForms();
		}
	}
	
	/// <summary>
	/// Hides all forms before deleting them. Called during shutdown while State.isShutdown is set.
	/// </summary>
	private void DeleteAllForms() {
		this.HideAllForms();
		for (Int32 i = 0; i < Items.Count; i++) {
			Items[i].DeleteAllForms();
		}
	}
	#endregion
}

}
