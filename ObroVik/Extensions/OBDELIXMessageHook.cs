/*
 * Installs a WH_CALLWNDPROC hook, which sees each message sent to a window before its window
 * procedure runs, and removes it in Dispose. The hook goes either on the calling thread or on the
 * thread that owns a given window. The default callback only passes events on. Because the module
 * handle is zero, the hooked thread must belong to this process.
 */
using System;

namespace ObroVik.Extensions {

  internal class OBDELIXMessageHook {
    protected WindowsAPI.HookProc CallbackDelegate = null;
    protected IntPtr HookHandle = IntPtr.Zero;

    public OBDELIXMessageHook() {
      this.CallbackDelegate = new WindowsAPI.HookProc(this.CallbackFunction);
      this.HookHandle = WindowsAPI.SetWindowsHookEx(WindowsAPI.HookType.WH_CALLWNDPROC,
        this.CallbackDelegate, IntPtr.Zero, (int)WindowsAPI.GetCurrentThreadId());
    }

    public OBDELIXMessageHook(IntPtr HandleWindowOfThread) {
      uint processId;
      int threadId = (int)WindowsAPI.GetWindowThreadProcessId(HandleWindowOfThread, out processId);
      this.CallbackDelegate = new WindowsAPI.HookProc(this.CallbackFunction);
      this.HookHandle = WindowsAPI.SetWindowsHookEx(WindowsAPI.HookType.WH_CALLWNDPROC,
        this.CallbackDelegate, IntPtr.Zero, threadId);
    }

    public virtual void Dispose() {
      if (this.HookHandle != IntPtr.Zero) {
        WindowsAPI.UnhookWindowsHookEx(this.HookHandle);
      }
    }

    protected virtual int CallbackFunction(int code, IntPtr wParam, IntPtr lParam) {
      return WindowsAPI.CallNextHookEx(this.HookHandle, code, wParam, lParam);
    }
  }

}
