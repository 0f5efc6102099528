/*
 * Installs a WH_GETMESSAGE hook on the calling thread at construction and removes it in Dispose.
 * The default callback only passes each event down the hook chain, for derived classes to
 * override.
 */
using System;

namespace ObroVik.Extensions {

  internal class OBDELIXGetMessageHook {
    /// <summary>
    /// Kept in a field so the delegate stays reachable for as long as native code may call it.
    /// </summary>
    protected WindowsAPI.HookProc CallbackDelegate = null;
    protected IntPtr HookHandle = IntPtr.Zero;
    protected WindowsAPI.MSG msg = new WindowsAPI.MSG();

    public OBDELIXGetMessageHook() {
      this.CallbackDelegate = new WindowsAPI.HookProc(this.CallbackFunction);
      this.HookHandle = WindowsAPI.SetWindowsHookEx(
        WindowsAPI.HookType.WH_GETMESSAGE, this.CallbackDelegate, IntPtr.Zero, (int)WindowsAPI.GetCurrentThreadId());
    }

    public void Dispose() {
      if (this.HookHandle != IntPtr.Zero)
        WindowsAPI.UnhookWindowsHookEx(this.HookHandle);
    }

    protected virtual int CallbackFunction(int code, IntPtr wParam, IntPtr lParam) {
      return WindowsAPI.CallNextHookEx(this.HookHandle, code, wParam, lParam);
    }

  }

}
