/*
 * Hooks a host application window by replacing its window procedure, and uses custom messages to
 * coordinate with other hooks on the same window. WndProc sees each message first. It answers the
 * custom messages itself: adding, activating and deleting forms in the owner's container, reading
 * and writing region size and state, and reporting positions. It also reworks WM_WINDOWPOSCHANGING
 * so the window lands at ScreenPos. Anything it does not consume goes on to OldWindowProc.
 * OldWindowProc, NewWindowProc and MainPos are the state every branch shares.
 * SetCurrentProcToOldWindowProc reads the window's current procedure, so it records the prior
 * procedure only if called before SetNewWindowProc installs this one. RestoreWndProc, SwapWndProc
 * and IntSwapWndProc later take this hook back out of the chain, directly or by asking the other
 * hooks to splice it out.
 */
namespace ObroVik.Extensions
{
    using System;
    using System.Runtime.InteropServices;

    internal class ObdelixAppWindow : ObdelixAppWindowCustom
    {
        /// <summary>
        /// Win32 message IDs and SWP_* bit values; the SWP_* bits are tested against
        /// WINDOWPOS.flags in WndProc.
        /// </summary>
        private const int WM_SETREDRAW = 0x000B;
        private const int WM_THEMECHANGED = 0x031A;
        private const int SWP_NOSIZE = 0x0001;
        private const int SWP_NOMOVE = 0x0002;
        private const int SWP_NOREDRAW = 0x0008;
        private const int SWP_DRAWFRAME = 0x0020;
        private const int SWP_SHOWWINDOW = 0x0040;
        private const int SWP_HIDEWINDOW = 0x0080;

        /// <summary>
        /// Form this hook serves; cleared in Dispose, and most WndProc branches read it without a
        /// null check.
        /// </summary>
        private OBDELIXForm fOwner = null;
        /// <summary>
        /// Cache for the Pane property, filled on first access that finds a pane on the owner.
        /// </summary>
        private ObdelixContainerPane fPane = null;
        /// <summary>
        /// WS_CLIPSIBLINGS/WS_CLIPCHILDREN bits the window had before SetClippingStyle, put back by
        /// RestoreClippingStyle.
        /// </summary>
        private ObroVik.Extensions.WindowsAPI.WindowStyles clipStyles = ObroVik.Extensions.WindowsAPI.WindowStyles.WS_OVERLAPPED;

        /// <summary>
        /// Last known window position: set from WM_WINDOWPOSCHANGING, msgSetContainer and
        /// msgSetMainPos, returned for msgGetAppWindowPos, and used by ObdelixRefresh when no
        /// refresh position is found.
        /// </summary>
        internal WindowsAPI.WINDOWPOS MainPos = new WindowsAPI.WINDOWPOS();
        /// <summary>
        /// Written over the caller's WINDOWPOS during a sized WM_WINDOWPOSCHANGING, after
        /// ContainerPane.RecalcScreenPosition runs; whatever it holds then is what the chained
        /// procedure receives.
        /// </summary>
        internal WindowsAPI.WINDOWPOS ScreenPos = new WindowsAPI.WINDOWPOS();
        /// <summary>
        /// Copy of ScreenPos taken just before it is recalculated in a sized WM_WINDOWPOSCHANGING.
        /// </summary>
        internal WindowsAPI.WINDOWPOS OldScreenPos = new WindowsAPI.WINDOWPOS();
        /// <summary>
        /// Refreshed from IsWindowUnicode each time Handle is assigned.
        /// </summary>
        internal bool WindowUnicode = true;
        /// <summary>
        /// While true, WndProc passes every message straight to OldWindowProc with no other
        /// handling.
        /// </summary>
        public bool GettingAddress = false;

        // OL2007
        private AppWindowMessageHandler negotiateWindowMessage = null;
        internal event AppWindowMessageHandler OnNegotiateWindowMessage
        {
            add { this.negotiateWindowMessage += value; }
            remove { this.negotiateWindowMessage -= value; }
        }

        public ObdelixAppWindow(OBDELIXForm owner)
        {
            fOwner = owner;
        }

        /// <summary>
        /// Only the owner reference is dropped here, so a pane already cached in fPane is still
        /// returned by Pane afterwards.
        /// </summary>
        public override void Dispose()
        {
            fOwner = null;
            base.Dispose();
        }

        /// <summary>
        /// Assigning a handle also refreshes Parent and WindowUnicode, so both stay in step with
        /// the hooked window.
        /// </summary>
        internal override IntPtr Handle
        {
            get { return fHandle; }
            set
            {
                fHandle = value;
                Parent = WindowsAPI.GetParent(fHandle);
                // OL2007
                WindowUnicode = WindowsAPI.IsWindowUnicode(fHandle);
            }
        }

        /// <summary>
        /// Filled lazily: while the owner has no ContainerPane the lookup is repeated on every
        /// access; once a pane is found it is kept.
        /// </summary>
        internal ObdelixContainerPane Pane
        {
            get
            {
                if (fPane == null && fOwner != null)
                    fPane = fOwner.ContainerPane;
                return fPane;
            }
        }

        internal OBDELIXForm Owner
        {
            get { return fOwner; }
        }

        /// <summary>
        /// Requires a non-null owner; does nothing while the owner has no container pane.
        /// </summary>
        internal void ResizeTaskPane()
        {
            if (fOwner.ContainerPane != null)
                fOwner.ContainerPane.DoResize();
        }

        #region overrided window message proc

        /// <summary>
        /// Returns the chained procedure's result unless a branch consumes the message and returns
        /// its own answer. Most custom-message branches that do not match this owner fall through
        /// to the forward at the end. Any exception is logged, and the message then goes to
        /// DefWindowProc instead of the chain.
        /// </summary>
        internal override int WndProc(IntPtr hwnd, int uMsg, IntPtr wParam, IntPtr lParam)
        {
            int result = 0;
            int SetFormResult = 0;

            try
            {
                // workaround
                if (uMsg == 0)
                {
                    // Logged, then forwarded unchanged before any other check.
                    Log.AddMessage("AppWindow.WndProc: Message = NULL");
                    return (int)WindowsAPI.CallWindowProc(OldWindowProc, hwnd, uMsg, wParam, lParam);
                }

                // Passes every message straight to the chain while GettingAddress is set.
                if (GettingAddress)
                {
                    return (int)WindowsAPI.CallWindowProc(OldWindowProc, hwnd, uMsg, wParam, lParam);
                }

                // The behaviour hook runs first; the message still reaches the chained procedure
                // through the final forward.
                if (uMsg == WindowsAPI.WM_DESTROY)
                {
                    Log.AddMessage("AppWindow.WM_DESTROY: send msgObdelixDestroyEmbededWindow");
                    ObdelixAppWindowBehaviour.Singleton.WM_DESTROY(hwnd, uMsg, wParam, lParam, this);
                }
                else if (uMsg == WindowsAPI.WM_CLOSE)
                {
                    // Only logged; the final forward still passes WM_CLOSE down the chain.
                    Log.AddMessage("AppWindow.WM_CLOSE");
                    // do nothing
                }
                else if (uMsg == WindowsAPI.WM_SHOWWINDOW)
                {
                    // For WM_SHOWWINDOW a zero wParam means the window is being hidden.
                    bool ishide = (int)wParam == 0;
                    if (ishide)
                    {
                        ObdelixAppWindowBehaviour.Singleton.WM_SHOWWINDOW_HIDE(hwnd, uMsg, wParam, lParam, this);
                    }
                    else
                    {
                        ObdelixAppWindowBehaviour.Singleton.WM_SHOWWINDOW_SHOW(hwnd, uMsg, wParam, lParam, this);
                    }
                    Log.AddMessage("AppWindow.WM_SHOWWINDOW " + wParam.ToString());
                }
                else if (uMsg == WM_SETREDRAW)
                {
                    // Returning 0 without calling the chain drops WM_SETREDRAW(FALSE) for item
                    // type 10 when HostVersion is below 14. Every other WM_SETREDRAW goes on to
                    // the chain.
                    if (wParam == IntPtr.Zero && fOwner.ItemType == 10 &&
                        fOwner.HostVersion < 14)
                        return 0;
                }
                else if (uMsg == WindowsAPI.WM_PARENTNOTIFY)
                {
                    // Shifting left then arithmetically right by 16 keeps the sign-extended low
                    // word, which for WM_PARENTNOTIFY carries the event. For example, wParam
                    // 0x00050002 gives 0x00020000 and then 2, which is WM_DESTROY; the child id in
                    // the high word is dropped.
                    int curNotify = ((int)wParam << 16) >> 16;
                    if (curNotify == WindowsAPI.WM_DESTROY)
                    {
                        /* Excel 2007: KB 001601 */
                        if (ObdelixAppWindowBehaviour.Singleton != null)
                        {
                            ObdelixAppWindowBehaviour.Singleton.
                                WM_PARENTNOTIFY_DESTROY(hwnd, uMsg, wParam, lParam, this);
                        }
                    }
                }
                else if (uMsg == (int)SubclassMessages.msgRemovingWndProc)
                {
                    // Another hook is leaving the chain. If the procedure it passes in lParam is
                    // the one this hook forwards to, this hook adopts the procedure in wParam and
                    // answers 1; SwapWndProc, IntSwapWndProc and RestoreWndProc treat 1 as
                    // "spliced out".
                    if (lParam == OldWindowProc)
                    {
                        OldWindowProc = wParam;
                        return 1;
                    }
                }
                else if (uMsg == (int)SubclassMessages.msgUpdateClipRegion)
                {
                    // The owner updates its region, and the message still goes down the chain so
                    // lower hooks see it. msgResult is returned whatever they answer.
                    if (Owner != null)
                        Owner.UpdateRegion(wParam, lParam);
                    WindowsAPI.CallWindowProc(OldWindowProc, hwnd, uMsg, wParam, lParam);
                    return OBDELIXWindowMessage.msgResult;
                }
                else
                {
                    WindowsAPI.WINDOWPOS windowPos;
                    if (uMsg == WindowsAPI.WM_WINDOWPOSCHANGING)
                    {
                        // Works on a managed copy; the caller's structure changes only through
                        // SaveToExistsPtr below.
                        windowPos = ObdelixMarshal.PtrToWINDOWPOS(lParam);
                        // Zero width and height means the change carries no size; e.g. cx=0, cy=0
                        // gives false.
                        bool hasSize = windowPos.cx + windowPos.cy > 0;
                        // False only when both SWP_NOSIZE and SWP_NOMOVE are set: flags 0x0003
                        // fail both tests, while 0x0001 alone still passes.
                        bool mayResize = ((windowPos.flags & SWP_NOSIZE) <= 0 ||
                                        (windowPos.flags & SWP_NOMOVE) <= 0);
                        // A change with no size that can still move or size the window only
                        // updates MainPos, then falls through to the show/hide checks.
                        if (!hasSize && mayResize)
                        {
                            MainPos = windowPos;
                        }
                        // False only when both SWP_NOREDRAW and SWP_DRAWFRAME are set.
                        bool mayMove = ((windowPos.flags & SWP_NOREDRAW) <= 0 ||
                            (windowPos.flags & SWP_DRAWFRAME) <= 0);
                        // Sized path. It records MainPos, recomputes the screen position and
                        // replaces the caller's WINDOWPOS with ScreenPos. It then resizes the task
                        // pane and lets the chain handle the rewritten structure, and returns
                        // early, skipping the final forward.
                        if (hasSize && mayMove)
                        {
                            MainPos = windowPos;
                            OldScreenPos = ScreenPos;
                            if (fOwner.ContainerPane != null)
                                fOwner.ContainerPane.RecalcScreenPosition();
                            // Overwrites the structure lParam points to, so the chained call below
                            // positions the window at ScreenPos rather than at the requested
                            // place.
                            ObdelixMarshal.SaveToExistsPtr(ScreenPos, lParam);
                            ResizeTaskPane();
                            result = (int)WindowsAPI.CallWindowProc(OldWindowProc, hwnd, uMsg, wParam, lParam);
                            // Unmanaged copy of ScreenPos for the message below; released in the
                            // finally block.
                            IntPtr screenPos = ObdelixMarshal.NewPtr(ScreenPos);
                            try
                            {
                                // Another instance lower in the chain answers msgExists with
                                // msgResult; only when none does is msgWMISetPos sent down the
                                // chain with the screen position.
                                if ((int)WindowsAPI.CallWindowProc(OldWindowProc, hwnd,
                                    (int)SubclassMessages.msgExists, IntPtr.Zero, IntPtr.Zero) != OBDELIXWindowMessage.msgResult)
                                    WindowsAPI.CallWindowProc(OldWindowProc, hwnd,
                                        (int)SubclassMessages.msgWMISetPos, IntPtr.Zero, screenPos);
                            }
                            finally { Marshal.FreeHGlobal(screenPos); }
                            return result;
                        }
                        // Show/hide flags trigger the behaviour hooks only when a behaviour
                        // singleton exists; the message then reaches the chain through the final
                        // forward.
                        bool hasPos = (windowPos.flags & SWP_SHOWWINDOW) > 0;
                        bool hasHide = (windowPos.flags & SWP_HIDEWINDOW) > 0;
                        if (ObdelixAppWindowBehaviour.Singleton != null) // Client
                        {
                            // Implementation of SHOW_WHEN_WINDOWPOSCHANGING
                            if (hasPos)
                            {
                                ObdelixAppWindowBehaviour.Singleton.SHOW_WHEN_WINDOWPOSCHANGING(this);
                            }
                            // Implementation of HIDE_WHEN_WINDOWPOSCHANGING
                            if (hasHide)
                            {
                                ObdelixAppWindowBehaviour.Singleton.HIDE_WHEN_WINDOWPOSCHANGING(this);
                            }
                        }
                    }
                    else if (uMsg == WindowsAPI.WM_WINDOWPOSCHANGED)
                    {
                        // The chain runs first so the window has already moved when the pane
                        // updates its scroll bar.
                        result = (int)WindowsAPI.CallWindowProc(OldWindowProc, hwnd, uMsg, wParam, lParam);
                        if (Pane != null)
                            Pane.UpdateAppScrollBar();
                        return result;
                    }
                    else if (uMsg == WM_THEMECHANGED)
                    {
                        // Refreshes the owner's theme, then the message is still forwarded.
                        fOwner.fTheme.Refresh();
                    }
                    else if (uMsg == (int)SubclassMessages.msgUpdateFormParam)
                    {
                        //lParam - ObdelixFormParam
                        if (fOwner.Container != null)
                        {
                            // lParam is handed over as a raw pointer for UpdateParam to read.
                            fOwner.ContainerForm.UpdateParam(lParam);
                        }
                    }
                    else if (uMsg == (int)SubclassMessages.msgExists)
                    {
                        // A zero wParam matches any item type; otherwise only this owner's item
                        // type. For example, wParam 10 with ItemType 12 yields 0. The answer is
                        // never forwarded.
                        result = OBDELIXWindowMessage.msgResult;
                        if (wParam != IntPtr.Zero && (int)wParam != Owner.ItemType)
                            result = 0;
                        return result;
                    }
                    else if (uMsg == (int)SubclassMessages.msgExistsLayout)
                    {
                        // wParam carries a layout. On a match for a non-client layout, the pane's
                        // handle is written through lParam; otherwise the query travels on so a
                        // lower hook can answer.
                        if ((int)wParam == (int)fOwner.ObdelixLayout && !Owner.IsClientLayout)
                        {
                            Marshal.WriteIntPtr(lParam, Pane.ObdelixHandle);
                            return OBDELIXWindowMessage.msgResult;
                        }
                    }
                    else if (uMsg == (int)SubclassMessages.msgExistServiceForm)
                    {
                        // Answered here only for a client-layout owner whose container already has
                        // a client layout; otherwise forwarded.
                        if (fOwner.ObdelixLayout == OBDELIXWindowLayout.Client &&
                            fOwner.ContainerForm != null)
                        {
                            if (fOwner.ContainerForm.ExistClientLayout())
                                return OBDELIXWindowMessage.msgResult;
                        }
                    }
                    else if (uMsg == (int)SubclassMessages.msgHideAllRegionForms)
                    {
                        //wParam - not usage
                        //lParam - not usage
                        result = (int)WindowsAPI.CallWindowProc(OldWindowProc, hwnd, uMsg, wParam, lParam);
                        if (fOwner.ContainerForm != null)
                            fOwner.ContainerForm.HideAllForm();
                        return result;
                    }
                    else if (uMsg == (int)SubclassMessages.msgGetTypeSublass)
                    {
                        // Tells a querying hook which kind of subclass sits here.
                        return Utils.obdelixMessage_IsNET_Subclass;
                    }
                    else if (uMsg == (int)SubclassMessages.msgAddForm)
                    {
                        //wParam - not usage
                        ObdelixFormParam addMsgParam = ObdelixMarshal.PtrToObdelixFormParam(lParam);
                        if (fOwner.ItemType == addMsgParam.ItemType &&
                            fOwner.ObdelixLayout == addMsgParam.Layout)
                        {
                            // The container is created on demand, and the owner's own form is
                            // registered first if it is still empty, so the owner's form comes
                            // first in a new container.
                            if (fOwner.fContainer == null)
                            {
                                fOwner.fContainer = new ObdelixContainer(fOwner);
                            }
                            // Rebuilds FormParam so the owner's entry reflects its current state
                            // before it may be added.
                            fOwner.InitFormParamStructure();
                            if (fOwner.fContainer.Count <= 0)
                            {
                                fOwner.fContainer.AddForm(fOwner.FormParam);
                            }
                            // The owner's own handle is not added twice. In that case 0 is
                            // returned and, since the layout matched, the message is not
                            // forwarded.
                            if (addMsgParam.FormHandle != fOwner.Handle)
                            {
                                fOwner.fContainer.AddForm(addMsgParam);
                                fOwner.fContainerPane.SetItemsList();
                                fOwner.fContainerPane.Show();
                                SetFormResult = OBDELIXWindowMessage.msgResult;
                            }
                            return SetFormResult;
                        }
                    }
                    else if (uMsg == (int)SubclassMessages.msgSetActivate)
                    {
                        // Activates the matching form by its index in the container; a form not
                        // found there (index below 0) falls through to the chain.
                        ObdelixFormParam activateParam = ObdelixMarshal.PtrToObdelixFormParam(lParam);
                        if (fOwner.ItemType == activateParam.ItemType &&
                            fOwner.ObdelixLayout == activateParam.Layout)
                        {
                            if (fOwner.fContainer != null)
                            {
                                int idOnConainer = fOwner.fContainer.GetIndex(activateParam);
                                if (idOnConainer >= 0)
                                {
                                    // The region is set back to normal state before the form is
                                    // extracted.
                                    fOwner.FormRegion.fState = ObdelixInternalRegionState.ssNormal;
                                    fOwner.ObdelixExtract(idOnConainer);
                                    return OBDELIXWindowMessage.msgResult;
                                }
                            }
                        }
                    }
                    else if (uMsg == (int)SubclassMessages.msgSetContainer)
                    {
                        // Adopts the container and position sent by another instance with the same
                        // item type and layout.
                        ObdelixFormParam containerParam = ObdelixMarshal.PtrToObdelixFormParam(lParam);
                        if (fOwner.ItemType == containerParam.ItemType &&
                            fOwner.ObdelixLayout == containerParam.Layout)
                        {
                            // The list is moved and the pane shown only when the sender's count
                            // reaches MinFormOnContainerWhenShowHeader. Injected is set and
                            // MainPos taken on every match.
                            if (containerParam.Count >= fOwner.MinFormOnContainerWhenShowHeader)
                            {
                                if (fOwner.fContainer == null)
                                {
                                    fOwner.fContainer = new ObdelixContainer(fOwner);
                                }
                                fOwner.ContainerForm.MoveList(containerParam.List, containerParam.Count);
                                fOwner.fContainerPane.Show();
                            }
                            fOwner.fInjected = true;
                            result = OBDELIXWindowMessage.msgResult;
                            MainPos = containerParam.MainPos;
                            if (wParam != IntPtr.Zero)
                            {
                                // An optional region parameter in wParam carries the size and
                                // state to apply.
                                ObdelixRegionParam regionParam = (ObdelixRegionParam)Marshal.PtrToStructure(wParam, typeof(ObdelixRegionParam));
                                // The size becomes the user size only when the owner does not
                                // allow sizing.
                                if (!fOwner.EnableSize) fOwner.SetUserSize(regionParam.Size);
                                fOwner.FormRegion.Size = regionParam.Size;
                                // Only the two low bits of State are kept; e.g. 6 becomes 2.
                                int oState = ((int)regionParam.State & 3);
                                fOwner.FormRegion.fState = (ObdelixInternalRegionState)oState;
                            }
                            fOwner.ShowOnTop();
                            return result;
                        }
                    }
                    else if (uMsg == (int)SubclassMessages.msgDeleteForm)
                    {	// Hide current region; show other form
                        // Removes the sender's form from this owner's container and refreshes the
                        // pane's list; empty or absent containers pass the message on.
                        ObdelixFormParam deleteFormParam = ObdelixMarshal.PtrToObdelixFormParam(lParam);
                        if (fOwner.ItemType == deleteFormParam.ItemType &&
                            fOwner.ObdelixLayout == deleteFormParam.Layout)
                        {
                            if (fOwner.fContainer != null)
                            {
                                if (fOwner.ContainerForm.Count > 0)
                                {
                                    fOwner.ContainerForm.DeleteForm(deleteFormParam);
                                    fOwner.ContainerPane.SetItemsList();
                                    return OBDELIXWindowMessage.msgResult;
                                }
                            }
                        }
                    }
                    else if (uMsg == (int)SubclassMessages.msgGetAppWindowPos)
                    {
                        // A non-zero wParam asks for a given non-client layout. A zero wParam is
                        // answered only when the window's current procedure is this hook's,
                        // meaning no other hook sits above it.
                        if (wParam != IntPtr.Zero)
                        {
                            if (!fOwner.IsClientLayout && (int)wParam == (int)fOwner.ObdelixLayout)
                            {
                                ObdelixMarshal.SaveToExistsPtr(MainPos, lParam);
                                return OBDELIXWindowMessage.msgResult;
                            }
                        }
                        else
                        {
                            //if has no other subclass
                            IntPtr curAddress = WindowsAPI.GetWindowLongCheckUnicode(Handle, WindowsAPI.GWL_WNDPROC);
                            if (curAddress == NewWindowProc)
                            {
                                ObdelixMarshal.SaveToExistsPtr(MainPos, lParam);
                                return OBDELIXWindowMessage.msgResult;
                            }
                        }
                    } //GetRegionParam
                    else if (uMsg == (int)SubclassMessages.msgGetRegionParam)
                    {
                        // lParam carries the layout and wParam the structure to fill; UpdateParam
                        // runs first so State and Size are current.
                        if ((int)fOwner.ObdelixLayout == (int)lParam)
                        {
                            if (wParam != IntPtr.Zero)
                            {
                                ObdelixRegionParam param = new ObdelixRegionParam();
                                fOwner.FormRegion.UpdateParam();
                                param.State = fOwner.FormRegion.State;
                                param.Size = fOwner.FormRegion.Size;
                                Marshal.StructureToPtr(param, wParam, false);
                                return OBDELIXWindowMessage.msgResult;
                            }
                        }
                    } //SetRegionParam
                    else if (uMsg == (int)SubclassMessages.msgSetRegionParam)
                    {
                        // On a layout match with a structure given, msgResult is returned and the
                        // message stops here. The values are applied only once the owner is
                        // injected.
                        if ((int)fOwner.ObdelixLayout == (int)lParam)
                        {
                            if (wParam != IntPtr.Zero)
                            {
                                ObdelixRegionParam param = (ObdelixRegionParam)Marshal.
                                    PtrToStructure(wParam, typeof(ObdelixRegionParam));
                                if (fOwner.Injected)
                                {
                                    fOwner.FormRegion.State = param.State;
                                    fOwner.FormRegion.Size = param.Size;
                                }
                                return OBDELIXWindowMessage.msgResult;
                            }
                        }
                    }
                    else if (uMsg == (int)SubclassMessages.msgGetRegionSize)
                    {
                        // Reports the pane's user size. For Top, Bottom, DockTop and DockBottom
                        // layouts with a visible header, the header is added: size 100 with
                        // HeaderHeight 24 reports 124.
                        if ((int)fOwner.ObdelixLayout == (int)lParam && Pane != null)
                        {
                            if (wParam != IntPtr.Zero)
                            {
                                ObdelixRegionParam param = new ObdelixRegionParam();
                                fOwner.FormRegion.UpdateParam();
                                if (Pane != null)
                                    fPane.GetUserSize(ref param.Size);
                                if ((Owner.ObdelixLayout == OBDELIXWindowLayout.Top ||
                                     Owner.ObdelixLayout == OBDELIXWindowLayout.Bottom ||
                                     Owner.ObdelixLayout == OBDELIXWindowLayout.DockTop ||
                                     Owner.ObdelixLayout == OBDELIXWindowLayout.DockBottom) &&
                                     fPane.IsHeaderVisible())
                                    param.Size = param.Size + fPane.HeaderHeight;
                                param.State = fOwner.FormRegion.State;
                                Marshal.StructureToPtr(param, wParam, false);
                                return OBDELIXWindowMessage.msgResult;
                            }
                        }
                    }
                        // >>> OL2007
                    else if (uMsg == (int)SubclassMessages.msgSetLatestProc)
                    {	// wParam - New, lParam - Old
                        // wParam and lParam each point to a procedure address. A non-client owner
                        // with no instance below hands its OldWindowProc back through lParam and
                        // then forwards to the address read from wParam, placing the sender's
                        // procedure next in its chain.
                        if (fOwner.ObdelixLayout != OBDELIXWindowLayout.Client)
                        {
                            if (OBDELIXWindowMessage.msgResult !=
                                    (int)WindowsAPI.CallWindowProc(OldWindowProc, hwnd, (int)SubclassMessages.msgExists,
                                                     IntPtr.Zero, IntPtr.Zero))
                            {
                                Marshal.WriteIntPtr(lParam, OldWindowProc);
                                /* 77 - show that addin window ok! */
                                OldWindowProc = Marshal.ReadIntPtr(wParam);
                                return OBDELIXWindowMessage.msgResult;
                            }
                        }
                        else
                        {
                            // save for restore
                            IntPtr newAddress = Marshal.ReadIntPtr(wParam);
                            // Both addresses are kept so the catch block can put them back if the
                            // exchange fails.
                            IntPtr oldAddress = Marshal.ReadIntPtr(lParam);
                            // we are going to packed our first procadress
                            Marshal.WriteIntPtr(lParam, NewWindowProc);
                            // Pack of function address
                            try
                            {
                                // The client path sends msgSetNewProc to the window itself, with
                                // pointers to NewWindowProc and to the sender's new procedure. A
                                // non-msgResult answer counts as failure and returns 0.
                                IntPtr wParamNew = Marshal.AllocHGlobal(IntPtr.Size);
                                Marshal.WriteIntPtr(wParamNew, NewWindowProc);
                                //	Here we need be sure that nobody else would intersect
                                if (OBDELIXWindowMessage.msgResult !=
                                    (int)WindowsAPI.SendMessage(hwnd,
                                        (int)SubclassMessages.msgSetNewProc, wParamNew, wParam))
                                    throw new Exception("SendMessage(WM_ADXSETNEWPROC)");
                                Marshal.FreeHGlobal(wParamNew);
                            }
                            catch
                            {
                                Marshal.WriteIntPtr(wParam, newAddress);
                                Marshal.WriteIntPtr(lParam, oldAddress);
                                return 0;
                            }
                            return OBDELIXWindowMessage.msgResult;
                        }
                    }
                    // <<< OL2007
                    else if (uMsg == (int)SubclassMessages.msgSetMainPos)
                    {
                        // Copies the WINDOWPOS lParam points to into MainPos and stops the message
                        // here.
                        windowPos = ObdelixMarshal.PtrToWINDOWPOS(lParam);
                        MainPos = windowPos;
                        return OBDELIXWindowMessage.msgResult;
                    }
                    else if (uMsg == (int)SubclassMessages.msgGetContainerForm)
                    {
                        if (fOwner != null)
                        {
                            // Reports whether this owner holds one form or a container of forms
                            // for a matching item type and layout.
                            ObdelixFormParam ContainParam = ObdelixMarshal.PtrToObdelixFormParam(lParam);
                            if (fOwner.ItemType == ContainParam.ItemType &&
                                fOwner.ObdelixLayout == ContainParam.Layout)
                            {
                                SetFormResult = Utils.obdelixMessage_IsOneForm;
                                if (fOwner.fContainer != null)
                                {
                                    if (fOwner.fContainer.Count > 0)
                                    {
                                        SetFormResult = Utils.obdelixMessage_IsContainer;
                                    }
                                }
                                return SetFormResult;
                            }
                        }
                    }
                    else if (uMsg == (int)SubclassMessages.msgDelProc)
                    {
                        // wParam and lParam point to procedure addresses. The hook whose
                        // OldWindowProc equals the first takes the second and stops the message;
                        // others forward it down the chain.
                        IntPtr curHandle = Marshal.ReadIntPtr(wParam);
                        if (OldWindowProc == curHandle)
                        {
                            IntPtr newHandle = Marshal.ReadIntPtr(lParam);
                            OldWindowProc = newHandle;
                            return OBDELIXWindowMessage.msgResult;
                        }
                    }
                    else if (uMsg == (int)SubclassMessages.msgSetNewProc)
                    {
                        // Same exchange as msgDelProc; the client branch of msgSetLatestProc sends
                        // this message.
                        IntPtr curHandle = Marshal.ReadIntPtr(wParam);
                        if (OldWindowProc == curHandle)
                        {
                            IntPtr newHandle = Marshal.ReadIntPtr(lParam);
                            OldWindowProc = newHandle;
                            return OBDELIXWindowMessage.msgResult;
                        }
                    }
                }
                // Every message not consumed above reaches the previous window procedure here.
                result = (int)WindowsAPI.CallWindowProc(OldWindowProc, hwnd, uMsg, wParam, lParam);

                return result;
            }
            catch (Exception e)
            {
                // Logs the message and parameters in hexadecimal alongside the exception text.
                Log.AddException(e.Message, string.Format("AppWindow.WndProc({0:x}; {1:x}; {2:x})",
                    uMsg, (int)wParam, (int)lParam));
                // After a failure the message goes to DefWindowProc, not to the chain.
                return (int)WindowsAPI.DefWindowProc(hwnd, uMsg, wParam, lParam);
            }
        }

        #endregion

        /// <summary>
        /// Forces a repositioning of the hooked window, then invalidates it. A failing reposition
        /// is logged as a warning; other errors are logged and rethrown.
        /// </summary>
        public void ObdelixRefresh()
        {
            // Do not delete this code!!!!
            using (LogIndent ilog = new LogIndent("ObdelixRefresh"))
                try
                {
                    int[] dxWithoutVersion = new int[] { 
                   12, 14, 16, 33, 15, 17, 19, 32, 4, 1, 2, 3, 11, 21, 41, 51
                };
                    // && binds tighter than ||: item type 10 qualifies only with host version 11,
                    // 12 or 14, while any type in the list always qualifies. For example, type 10
                    // with version 15 gives false.
                    bool mayRefresh = (fOwner.fItemType == 10 &&
                        (fOwner.fHostVersion == 11 ||
                          fOwner.fHostVersion == 12 || fOwner.fHostVersion == 14)
                         || Array.IndexOf<int>(dxWithoutVersion, fOwner.fItemType) >= 0);

                    // Runs only for a valid handle when the host window is visible or mayRefresh
                    // holds.
                    if (Handle != IntPtr.Zero &&
                        (WindowsAPI.IsWindowVisible(fOwner.fHostHandle) || mayRefresh))
                    {
                        WindowsAPI.WINDOWPOS _rPos = new WindowsAPI.WINDOWPOS();
                        ObdelixContainerPane pane = Pane;
                        if (pane != null)
                            pane.NeedResize();
                        // A position from GetRefreshPos wins; otherwise MainPos is used.
                        if (Utils.GetRefreshPos(Handle, ref _rPos))
                        {
                            try
                            {
                                WindowsAPI.SetWindowPosAndRestoreStyle(Handle, IntPtr.Zero, _rPos.x, _rPos.y, _rPos.cx, _rPos.cy, 20);
                            }
                            catch (Exception ex)
                            {
                                Log.AddWarning("AppWindow.ObdelixRefresh.SetWindowPosAndRestoreStyle 1: " + ex.Message);
                            }
                        }
                        else
                        {
                            try
                            {
                                WindowsAPI.SetWindowPosAndRestoreStyle(Handle, IntPtr.Zero, MainPos.x, MainPos.y, MainPos.cx, MainPos.cy, 20);
                            }
                            catch (Exception ex)
                            {
                                Log.AddWarning("AppWindow.ObdelixRefresh.SetWindowPosAndRestoreStyle 2: " + ex.Message);
                            }

                            // With fEmulateWindow set, MainPos is also sent to the window as
                            // msgWMISetPos in an unmanaged copy freed right after.
                            if ((int)fOwner.fEmulateWindow > 0)
                            {
                                IntPtr curScreenPos = ObdelixMarshal.NewPtr(MainPos);
                                WindowsAPI.SendMessage(Handle, (int)SubclassMessages.msgWMISetPos, IntPtr.Zero, curScreenPos);
                                Marshal.FreeHGlobal(curScreenPos);
                            }
                        }
                        WindowsAPI.Invalidate(Handle);
                    }
                }
                catch (Exception e)
                {
                    Log.AddException(e.Message, "AppWindow.ObdelixRefresh");
                    throw;
                }
        }

        internal void SetClippingStyle()
        {
            // Saves just the two clip bits from the current style, then sets both clip bits.
            int currentStyle = (int)WindowsAPI.GetWindowLongCheckUnicode(Handle, WindowsAPI.GWL_STYLE);
            clipStyles = (WindowsAPI.WindowStyles)((uint)currentStyle &
                ((uint)WindowsAPI.WindowStyles.WS_CLIPSIBLINGS | (uint)WindowsAPI.WindowStyles.WS_CLIPCHILDREN));
            WindowsAPI.SetWinAPIProperty(fHandle, WindowsAPI.WindowStyles.WS_CLIPSIBLINGS |
                WindowsAPI.WindowStyles.WS_CLIPCHILDREN);
        }

        internal void RestoreClippingStyle()
        {
            // Applies the clip bits saved by SetClippingStyle; before that call they hold
            // WS_OVERLAPPED.
            WindowsAPI.SetWinAPIProperty(fHandle, clipStyles);
        }

        #region subclassing

        /// <summary>
        /// FunctionPtr and DelegatePtr each hold a single pointer-sized field, so SetAddress can
        /// read one back as the other.
        /// </summary>
        struct FunctionPtr
        {
            public IntPtr addr;
        }

        struct DelegatePtr
        {
            public Delegate addr;
        }

        /// <summary>
        /// The marshaller stores a delegate field as a native function pointer, so reading the same
        /// memory back as FunctionPtr yields that pointer. The result becomes NewWindowProc.
        /// </summary>
        public IntPtr SetAddress(IntPtr AnyWindowHandle)
        {
            DelegatePtr del;
            FunctionPtr func;
            func.addr = IntPtr.Zero;
            del.addr = NewWindowProcDelegate;
            IntPtr ptr = Marshal.AllocHGlobal(Marshal.SizeOf(del));
            try
            {
                Marshal.StructureToPtr(del, ptr, false);
                func = (FunctionPtr)Marshal.PtrToStructure(ptr, typeof(FunctionPtr));
                NewWindowProc = func.addr;
            }
            finally
            {
                Marshal.FreeHGlobal(ptr);
            }
            return NewWindowProc;
        }

        /// <summary>
        /// Fills MainPos only for a positive Handle and Parent, preferring GetRefreshPos. Otherwise
        /// the window rectangle is shifted into the parent's client coordinates: a window at
        /// (300,200) in a parent whose client area starts at (100,50) gives (200,150).
        /// </summary>
        internal void InitMainPos()
        {
            if ((int)Handle > 0 && (int)Parent > 0)
            {
                if (!Utils.GetRefreshPos(Handle, ref MainPos))
                {
                    WindowsAPI.RECT WinRect;
                    WindowsAPI.WINDOWINFO WinInfo;

                    WindowsAPI.GetWindowRect(Handle, out WinRect);
                    WindowsAPI.GetWindowInfo(Parent, out WinInfo);
                    WindowsAPI.OffsetRect(ref WinRect, -WinInfo.rcClient.Left, -WinInfo.rcClient.Top);
                    WindowsAPI.RectToWindowPos(WinRect, ref MainPos);
                }
            }
        }

        /// <summary>
        /// Asks the chain to splice itself from oldProc to newProc. True means a hook answered 1.
        /// False means none did, and GWL_WNDPROC was set to newProc directly.
        /// </summary>
        internal bool SwapWndProc(IntPtr newProc, IntPtr oldProc)
        {
            bool Result = true;
            if (SubclassMessages.msgRemovingWndProc.SendMessage(Handle, newProc, oldProc) != (IntPtr)1)
            {
                Result = false;
                WindowsAPI.SetWindowLongCheckUnicode(Handle, WindowsAPI.GWL_WNDPROC, newProc);
            }
            return Result;
        }

        /// <summary>
        /// If no hook acknowledges removal, sends msgDelProc with pointers to NewWindowProc and
        /// OldWindowProc so the hook chaining to this one forwards to OldWindowProc instead.
        /// </summary>
        internal void IntSwapWndProc()
        {
            if (SubclassMessages.msgRemovingWndProc.SendMessage(Handle, OldWindowProc, NewWindowProc) != (IntPtr)1)
            {
                IntPtr curAddress = Marshal.AllocHGlobal(
                            Marshal.SizeOf(NewWindowProc));
                Marshal.WriteIntPtr(curAddress, NewWindowProc);
                IntPtr oldAddress = Marshal.AllocHGlobal(
                            Marshal.SizeOf(OldWindowProc));
                Marshal.WriteIntPtr(oldAddress, OldWindowProc);
                SubclassMessages.msgDelProc.SendMessage(Handle, curAddress, oldAddress);
                Marshal.FreeHGlobal(curAddress);
                Marshal.FreeHGlobal(oldAddress);
            }
        }

        /// <summary>
        /// If this hook is the window's current procedure, OldWindowProc is written back. Otherwise
        /// removal is requested; if no hook answers 1, GWL_WNDPROC is still overwritten with
        /// OldWindowProc.
        /// </summary>
        internal void RestoreWndProc()
        {
            bool curProcEqual = WindowsAPI.GetWindowLongCheckUnicode(Handle, WindowsAPI.GWL_WNDPROC) == NewWindowProc;
            if (!curProcEqual)
            {
                curProcEqual = SubclassMessages.msgRemovingWndProc.SendMessage(Handle, OldWindowProc, NewWindowProc) != (IntPtr)1;
            }
            if (curProcEqual)
                WindowsAPI.SetWindowLongCheckUnicode(Handle, WindowsAPI.GWL_WNDPROC, OldWindowProc);
        }
        #endregion

        /// <summary>
        /// Returns 0 when no handler is attached; with several handlers the last one's return value
        /// is used.
        /// </summary>
        internal int DoNegotiateWindowMessage(int uMsg, IntPtr wParam, IntPtr lParam)
        {
            if (negotiateWindowMessage != null) return negotiateWindowMessage(uMsg, wParam, lParam);
            return 0;
        }

        #region SoloMode

        /// <summary>
        /// True only while no other hook has been installed above this one.
        /// </summary>
        public bool CurrentProcEqualMyNewProc()
        {
            return WindowsAPI.GetWindowLongCheckUnicode(Handle, WindowsAPI.GWL_WNDPROC) == NewWindowProc;
        }

        /// <summary>
        /// Writes OldWindowProc back without checking which procedure is current.
        /// </summary>
        public void RestoreOldWindowProc()
        {
            Log.AddMessage(string.Format("<<< RestoreOldWindowProc[FormHandle:{0:X}][WindowHandle:{1:X}][RestoreToAddr:{2:X}]",
                (int)fOwner.Handle, (int)Handle, (long)OldWindowProc));
            WindowsAPI.SetWindowLongCheckUnicode(Handle, WindowsAPI.GWL_WNDPROC, OldWindowProc);
        }

        /// <summary>
        /// NewWindowProc is read back from the window, so the comparisons in WndProc and
        /// RestoreWndProc use the value the window reports.
        /// </summary>
        public void SetNewWindowProc()
        {
            Log.AddMessage(string.Format(">>> SetNewWindowProc[FormHandle:{0:X}][WindowHandle:{1:X}]",
                (int)fOwner.Handle, (int)Handle));
            WindowsAPI.SetWindowProcCheckUnicode(Handle, WindowsAPI.GWL_WNDPROC, NewWindowProcDelegate);
            NewWindowProc = WindowsAPI.GetWindowLongCheckUnicode(Handle, WindowsAPI.GWL_WNDPROC);
            Log.AddMessage(string.Format(">>> NewWindowProcPointer = {0:X}",
                        (long)NewWindowProc));
        }

        /// <summary>
        /// Records whatever procedure the window has at the moment of the call.
        /// </summary>
        public void SetCurrentProcToOldWindowProc()
        {
            Log.AddMessage(string.Format("> > SetCurrentProcToOldWindowProc[FormHandle:{0:X}][WindowHandle:{1:X}]",
                (int)fOwner.Handle, (int)Handle));
            OldWindowProc = WindowsAPI.GetWindowLongCheckUnicode(Handle, WindowsAPI.GWL_WNDPROC);
            Log.AddMessage(string.Format("> > SetCurrentProcToOldWindowProc = {0:X}",
                        (long)OldWindowProc));
        }

        #endregion
    }
}
