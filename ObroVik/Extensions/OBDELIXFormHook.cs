/*
 * Watches a floating form and its container, and sends the container msgContainerHideFloating when
 * the user works elsewhere. OBDELIXFormHook creates a WH_MOUSE hook and a WH_CALLWNDPROC hook on
 * the current thread, and both call back into it. When the form is not in-process it also starts a
 * timer that polls the window under the cursor. The hooks trigger hiding on clicks outside both
 * the form and the container and on application deactivation, and release mouse capture on
 * hit-testing. Dispose hides the form while the container still exists, then removes the hooks and
 * the timer, then releases capture.
 */
using System;
using System.Threading;

namespace ObroVik.Extensions {

  internal class OBDELIXFormHook {
    private bool fMouseCapture = false;
    private bool fInProcess = true;
    private IntPtr fFormHandle = IntPtr.Zero;
    private IntPtr fContainerHandle = IntPtr.Zero;
    private OBDELIXFormMouseHook fMouseHook = null;
    private OBDELIXFormMessageHook fMessageHook = null;
    private OBDELIXFormMouseLeave fMouseLeaveThread = null;

    public OBDELIXFormHook(IntPtr AContainerHandle, IntPtr AFormHandle, bool AInProcess) {
      this.fInProcess = AInProcess;
      this.fFormHandle = AFormHandle;
      this.fContainerHandle = AContainerHandle;
      this.fMouseHook = new OBDELIXFormMouseHook(this);
      this.fMessageHook = new OBDELIXFormMessageHook(this);
      if (!this.fInProcess)
        this.fMouseLeaveThread = new OBDELIXFormMouseLeave(this);
    }

    /// <summary>
    /// Hiding is skipped once the container window is gone, since nothing is left to receive the
    /// message.
    /// </summary>
    public void Dispose() {
      if (WindowsAPI.IsWindow(this.ContainerHandle))
        this.ContainerHideFloating();
      if (this.fMouseHook != null) this.fMouseHook.Dispose();
      if (this.fMessageHook != null) this.fMessageHook.Dispose();
      if (this.fMouseLeaveThread != null) this.fMouseLeaveThread.Dispose();
      if (!this.InProcess) this.MouseCapture = false;
    }

    internal void ContainerHideFloating() {
      SubclassMessages.msgContainerHideFloating.SendMessage(this.ContainerHandle, this.FormHandle, IntPtr.Zero);
    }

    /// <summary>
    /// Only a change of value calls the system: true captures the mouse to FormHandle, and false
    /// releases the capture held by this thread.
    /// </summary>
    internal bool MouseCapture {
      get {
        return this.fMouseCapture;
      }
      set {
        if (this.fMouseCapture != value) {
          this.fMouseCapture = value;
          if (this.fMouseCapture)
            WindowsAPI.SetCapture(this.FormHandle);
          else
            WindowsAPI.ReleaseCapture();
        }
      }
    }

    internal bool InProcess {
      get {
        return this.fInProcess;
      }
    }

    internal IntPtr FormHandle {
      get {
        return this.fFormHandle;
      }
    }

    internal IntPtr ContainerHandle {
      get {
        return this.fContainerHandle;
      }
    }
  }

  /// <summary>
  /// Detects the cursor leaving this process's windows by polling. The timer fires at once and then
  /// every 10 ms on a thread-pool thread until Dispose.
  /// </summary>
  internal class OBDELIXFormMouseLeave {
    private OBDELIXFormHook fParent;
    private bool fMouseLeave = false;
    private uint processID = 0;
    private Timer timer = null;

    public OBDELIXFormMouseLeave(OBDELIXFormHook AParent) {
      this.fParent = AParent;
      this.processID =  WindowsAPI.GetCurrentProcessId();
      this.timer = new System.Threading.Timer(this.TimerCallback, null, 0, 10);
    }

    public void Dispose() {
      this.timer.Dispose();
      this.timer = null;
    }

    internal bool MouseLeave {
      get {
        return this.fMouseLeave;
      }
      // Posts msgObdelixMouseLeave only on the change from false to true, so a cursor resting
      // outside gives one message rather than one per tick; moving back inside rearms it.
      set {
        if (this.fMouseLeave != value) {
          this.fMouseLeave = value;
          if (this.fMouseLeave)
            WindowsAPI.PostMessage(this.fParent.FormHandle, (int)SubclassMessages.msgObdelixMouseLeave, IntPtr.Zero, IntPtr.Zero);
        }
      }
    }

    /// <summary>
    /// Compares the process id of the window under the cursor with this process: any window owned
    /// by another process sets MouseLeave, and a window of this process clears it.
    /// </summary>
    private void TimerCallback(Object state) {
      WindowsAPI.POINT p;
      WindowsAPI.GetCursorPos(out p);
      IntPtr wp = WindowsAPI.WindowFromPoint(p);
      uint windowProcessId = 0;
      WindowsAPI.GetWindowThreadProcessId(wp, out windowProcessId);
      this.MouseLeave = windowProcessId != this.processID ;
    }
  }

  internal class OBDELIXFormMessageHook : OBDELIXMessageHook {
    private OBDELIXFormHook fParent;

    public OBDELIXFormMessageHook(OBDELIXFormHook AParent) {
      this.fParent = AParent;
    }

    /// <summary>
    /// For WH_CALLWNDPROC, lParam points to a CWPSTRUCT describing a message about to be delivered
    /// on this thread. Only HC_ACTION calls are inspected, and every call that does not throw is
    /// passed to the next hook.
    /// </summary>
    protected override int CallbackFunction(int code, IntPtr wParam, IntPtr lParam) {
      try {
        if (code == WindowsAPI.HC_ACTION) {
          WindowsAPI.CWPSTRUCT cwps = (WindowsAPI.CWPSTRUCT)System.Runtime.InteropServices.Marshal.PtrToStructure(lParam, typeof(WindowsAPI.CWPSTRUCT));
          switch (cwps.message) {
            case 0x001C:	// WM_ACTIVATEAPP
              // WM_ACTIVATEAPP with wParam zero means this application is being deactivated, so
              // the floating form is hidden.
              if (cwps.wParam == IntPtr.Zero) this.Parent.ContainerHideFloating();
              break;
            case 0x0084:	// WM_NCHITTEST
              // Any hit-test reaching this thread releases the capture taken through MouseCapture
              // when the form runs out of process.
              if (!this.Parent.InProcess) this.Parent.MouseCapture = false;
              break;
          }
        }
        return base.CallbackFunction(code, wParam, lParam);
      } catch (Exception e) {
        Log.AddException(e.Message, string.Format("OBDELIXFormMessageHook.CallbackFunction code = {0}, wParam = {1},  lParam = {2} \n{3}",
          code, wParam, lParam, e.StackTrace));
        throw e;
      }
    }

    internal OBDELIXFormHook Parent {
      get {
        return this.fParent;
      }
    }
  }

  internal class OBDELIXFormMouseHook : OBDELIXMouseHook {
    private OBDELIXFormHook fParent;
    public OBDELIXFormMouseHook(OBDELIXFormHook AParent) {
      this.fParent = AParent;
    }

    /// <summary>
    /// For WH_MOUSE, wParam is the mouse message and lParam a MOUSEHOOKSTRUCT, which is saved in
    /// the base msg field. Any left, right or middle press, client or non-client, is checked
    /// against the form and container rectangles.
    /// </summary>
    protected override int CallbackFunction(int code, IntPtr wParam, IntPtr lParam) {
      try {
        if (code == WindowsAPI.HC_ACTION) {
          this.msg = (WindowsAPI.MOUSEHOOKSTRUCT)System.Runtime.InteropServices.Marshal.PtrToStructure(lParam, typeof(WindowsAPI.MOUSEHOOKSTRUCT));
          switch ((int)wParam) {
            case 0xA1:	// WM_NCLBUTTONDOWN
            case 0xA4:	// WM_NCRBUTTONDOWN
            case 0xA7:	// WM_NCMBUTTONDOWN
            case 0x201:	// WM_LBUTTONDOWN
            case 0x204:	// WM_RBUTTONDOWN
            case 0x207:	// WM_MBUTTONDOWN
              WindowsAPI.RECT formRect;
              WindowsAPI.GetWindowRect(this.Parent.FormHandle, out formRect);
              WindowsAPI.RECT containerRect;
              WindowsAPI.GetWindowRect(this.Parent.ContainerHandle, out containerRect);
              // The rectangles and the hook point are all in screen coordinates; a press inside
              // either window keeps the form shown, and a press outside both hides it.
              if (!WindowsAPI.PtInRect(ref formRect, this.msg.pt) && !WindowsAPI.PtInRect(ref containerRect, this.msg.pt))
                this.Parent.ContainerHideFloating();
              break;
          }
        }
        return base.CallbackFunction(code, wParam, lParam);
      } catch (Exception e) {
        Log.AddException(e.Message, string.Format("OBDELIXFormMouseHook.CallbackFunction code = {0}, wParam = {1},  lParam = {2} \n{3}",
          code, wParam, lParam, e.StackTrace));
        throw e;
      }
    }

    public OBDELIXFormHook Parent {
      get {
        return this.fParent;
      }
    }

  }

}
