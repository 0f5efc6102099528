/*
 * Provides a disposable watcher base with empty redraw-bracket methods, and a subclass that stores
 * a host handle and a window handle given to its constructor. The subclass also holds a StopWatch
 * flag and a WatchEngineIsHook flag (true by default) for callers to read and set. Nothing here
 * acts on the flags or handles; subclasses are left to override ProcessHookEvent and the redraw
 * methods.
 */
using System;
using System.Windows.Forms;

namespace ObroVik.Extensions {
  internal class HookWatchObject : IDisposable {
    public HookWatchObject() {
    }
    /// <summary>
    /// Logs the runtime type name, so a subclass that calls base logs its own name.
    /// </summary>
    public virtual void Dispose() {
      GC.SuppressFinalize(this);
      Log.AddMessage(this.GetType().Name + ".dispose");
    }
    public virtual void START_WM_SETREDRAW(IntPtr window) {
    }
    public virtual void END_WM_SETREDRAW(IntPtr window) {
    }
  }

  internal class ControlHandleHookWatchObject : HookWatchObject, IProcessHookEvent {
    private bool _stopWatch = false;
    private IntPtr _hostHandle = IntPtr.Zero;
    private IntPtr _windowHandle = IntPtr.Zero;
    private bool watchEngineIsHook = true;
    public ControlHandleHookWatchObject(IntPtr hostHandle, IntPtr windowHandle) {
      this._hostHandle = hostHandle;
      this._windowHandle = windowHandle;
    }
    public IntPtr HostHandle {
      get {
        return this._hostHandle;
      }
    }
    public IntPtr WindowHandle {
      get {
        return this._windowHandle;
      }
    }
    public virtual void ProcessHookEvent(IntPtr hWnd, int Message, IntPtr wParam, IntPtr lParam) {
    }
    public bool StopWatch {
      get {
        return this._stopWatch;
      }
      set {
        this._stopWatch = value;
      }
    }

    /// <summary>
    /// Overrides without calling base, so only the two handles are zeroed and no log line is
    /// written for this type.
    /// </summary>
    public override void Dispose() {
      this._hostHandle = IntPtr.Zero;
      this._windowHandle = IntPtr.Zero;
    }

    public bool WatchEngineIsHook {
      get {
        return this.watchEngineIsHook;
      }
      set {
        this.watchEngineIsHook = value;
      }
    }

    public override void START_WM_SETREDRAW(IntPtr window) {
    }

    public override void END_WM_SETREDRAW(IntPtr window) {
    }
  }
}
