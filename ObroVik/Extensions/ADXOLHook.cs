/*
 * Manages a keyboard hook, a message hook, a scroll window created on first use, and an
 * OBDELIXIntResource object that does the work for custom task panes and explorer updates.
 * InitializeInResource creates the resource object. When WindowsAPI.x64 is true, it reuses
 * GetInstance or calls LoadAssembly, registers the object as a sponsor of its own lease, and calls
 * Register. Otherwise it constructs the object directly. AddCTP, DeleteCTP and
 * UpdateOLExplorerParam create the resource on first call. UpdateCTP only works once one of them
 * has run. Dispose releases everything built here.
 */
using System;
using System.Windows.Forms;
using System.Runtime.Remoting.Lifetime;

namespace ObroVik.Extensions
{
	internal class ADXOLHook: OBDELIXCustomHostHook
	{
		private ADXOLKeyboardHook obdelixOlKeyboardHook = null;
		private ADXOLMessageHook obdelixOLMessageHook = null;
		private ObdelixAppScrollWindow obdelixAppScrollWindow = null;
		private OBDELIXIntResource obdelixIntResource = null;
		private AppDomain obdelixExtensionDomain = null;
		private ILease lease = null;
		/// <summary>
		/// Created on first read, so Dispose only has a scroll window to release if this property
		/// was read, for example by UpdateOLScrollBar.
		/// </summary>
		internal ObdelixAppScrollWindow AppScrollWindow
		{
			get
			{
				if (obdelixAppScrollWindow == null)
					obdelixAppScrollWindow = new ObdelixAppScrollWindow();
				return obdelixAppScrollWindow;
			}
		}
        private OBDELIXHostVersion fHostVersion = OBDELIXHostVersion.vUnknown;
		public OBDELIXHostVersion HostVersion {get {return fHostVersion;}}
        /// <summary>
        /// The int is cast to OBDELIXHostVersion without a range check. Both hooks receive this
        /// instance so they can reach it. The message hook starts with IntPtr.Zero as its handle.
        /// The resource object is not created here.
        /// </summary>
        public ADXOLHook(int AHostVersion)
		{
			{
				fHostVersion = (OBDELIXHostVersion) AHostVersion;
				obdelixOlKeyboardHook = new ADXOLKeyboardHook(this);
				obdelixOLMessageHook = new ADXOLMessageHook(IntPtr.Zero, this);
			}
		}
		internal void InitializeInResource()
		{
			Log.AddMessage("InitializeInResource");
			// The x64 path can get its object from LoadAssembly, which also returns an AppDomain
			// kept in obdelixExtensionDomain. The other path just constructs the object in place.
			if(WindowsAPI.x64)
			{
				obdelixIntResource = OBDELIXIntResource.GetInstance();
				if (obdelixIntResource == null)
					obdelixIntResource = OBDELIXIntResource.LoadAssembly(out obdelixExtensionDomain);
				// A null lease is skipped. Otherwise the resource object becomes its own sponsor,
				// which lets it answer its own lease renewals.
				lease = (ILease)obdelixIntResource.GetLifetimeService();
				if (lease != null)
					lease.Register((ISponsor)obdelixIntResource);
				// Register reports failure by returning an exception, which is rethrown here.
				// obdelixIntResource is already assigned by then, so later calls will not run
				// InitializeInResource again.
				Exception E = obdelixIntResource.Register();
				if (E != null)
					throw E;
			}
			else
				obdelixIntResource = new OBDELIXIntResource();
		}
        /// <summary>
        /// Disposes the children in a fixed order: keyboard hook, message hook, scroll window, then
        /// the resource. On x64 the resource is only unregistered and the field keeps its value, so
        /// a later call reuses the same object.
        /// </summary>
        public void Dispose()
		{
            {
                if (obdelixOlKeyboardHook != null)
                {
                    obdelixOlKeyboardHook.Dispose();
                    obdelixOlKeyboardHook = null;
                }
                if (obdelixOLMessageHook != null)
                {
                    obdelixOLMessageHook.Dispose();
                    obdelixOLMessageHook = null;
                }
                if (obdelixAppScrollWindow != null)
                {
                    obdelixAppScrollWindow.Dispose();
                    obdelixAppScrollWindow = null;
                }
                if(obdelixIntResource != null)
                {
                    if(WindowsAPI.x64)
                        obdelixIntResource.Unregister();
                    else
                    {
                        obdelixIntResource.Dispose();
                        obdelixIntResource = null;
                    }
                }
            }
        }
		//===========================================================================
		public void AddHandleHookWatchObject(IProcessHookEvent watchObject)
		{
            {
                // A null watchObject is ignored. A non-null one is flagged as hook-driven even if
                // the message hook has already been disposed and it can't be added.
                if (watchObject != null)
                {
                    watchObject.WatchEngineIsHook = true;
                    if (obdelixOLMessageHook != null)
                    {
                        obdelixOLMessageHook.AddWatchObjects(watchObject);
                    }
                }
            }
		}
		//===========================================================================
		internal void UpdateOLExplorerParam(IntPtr ARegionHandle, IntPtr AWindowPosPtr)
		{
			{
				// The second null test covers the case where InitializeInResource still leaves no
				// object, for example when LoadAssembly returns null.
				if (obdelixIntResource == null)
					InitializeInResource();
				if (obdelixIntResource != null)
					obdelixIntResource.DoUpdateOLExplorerParam(ARegionHandle, AWindowPosPtr);
			}
		}
		//===========================================================================
		public int AddCTP(object CTPFactory, object CTPParentWindow, IntPtr pCTPParam)
		{
			// 1 is returned when no resource object is available.
			int Result = 1;
			using(new LogIndent("OBDELIXOlHook.AddCTP"))
			{
				if (obdelixIntResource == null)
					InitializeInResource();
				if (obdelixIntResource != null)
				{
					Result = obdelixIntResource.DoAddCTP(CTPFactory, CTPParentWindow, pCTPParam);
				}
				return Result;
			}
		}
		//===========================================================================
		public int UpdateCTP(object CTPParentWindow, IntPtr pCTPParam)
		{
			// No lazy initialization here. This returns 1 until AddCTP, DeleteCTP or
			// UpdateOLExplorerParam has created the resource.
			int Result = 1;
			using (new LogIndent("OBDELIXOlHook.UpdateCTP"))
			{
				if (obdelixIntResource != null)
				{
					Result = obdelixIntResource.DoUpdateCTP(CTPParentWindow, pCTPParam);
				}
				return Result;
			}
		}
		//===========================================================================
		public int DeleteCTP(int position, object CTPParentWindow)
		{
			// Returns 1 when no resource object could be obtained.
			if (obdelixIntResource == null)
				InitializeInResource();
			if (obdelixIntResource != null)
				return obdelixIntResource.DoDeleteCTP(position, CTPParentWindow);
			else return 1;
		}
		//===========================================================================
		internal void UpdateOLScrollBar(IntPtr ScrollHandle)
		{
			// Calls the parent window's current window procedure directly with the private
			// msgExists query. The scroll window is only attached when that procedure answers
			// msgResult.
			IntPtr ParHandle = WindowsAPI.GetParent(ScrollHandle);
			IntPtr WindowProc = WindowsAPI.GetWindowLongCheckUnicode(ParHandle, WindowsAPI.GWL_WNDPROC);
			if ((int)WindowsAPI.CallWindowProc(WindowProc, ParHandle, (int)SubclassMessages.msgExists, IntPtr.Zero, IntPtr.Zero) == OBDELIXWindowMessage.msgResult)
			{
				// Handle is cleared before the new handle is assigned, so the setter always sees a
				// change from zero, even when ScrollHandle equals the handle already held.
				AppScrollWindow.Handle = IntPtr.Zero;
				AppScrollWindow.Handle = ScrollHandle;
			}
		}
	}
}
