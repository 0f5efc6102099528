/*
 * Installs a WH_MOUSE hook on the calling thread or on the thread owning a given window, and
 * removes it in Dispose when installed. The default callback passes every event to the next hook,
 * so later hooks in the chain still run.
 */
using System;

namespace ObroVik.Extensions {

  internal class OBDELIXMouseHook {
    protected WindowsAPI.HookProc CallbackDelegate = null;
    protected IntPtr HookHandle = IntPtr.Zero;
    /// <summary>
    /// Filled by derived callbacks from lParam; OBDELIXFormMouseHook stores each HC_ACTION event
    /// here.
    /// </summary>
    protected WindowsAPI.MOUSEHOOKSTRUCT msg = new WindowsAPI.MOUSEHOOKSTRUCT();

    public OBDELIXMouseHook() {
      this.CallbackDelegate = new WindowsAPI.HookProc(this.CallbackFunction);
      this.HookHandle = WindowsAPI.SetWindowsHookEx(
        WindowsAPI.HookType.WH_MOUSE, this.CallbackDelegate, IntPtr.Zero, (int)WindowsAPI.GetCurrentThreadId());
    }

    public OBDELIXMouseHook(IntPtr HandleWindowOfThread) {
      uint processId;
      int threadId = (int)WindowsAPI.GetWindowThreadProcessId(HandleWindowOfThread, out processId);
      this.CallbackDelegate = new WindowsAPI.HookProc(this.CallbackFunction);
      this.HookHandle = WindowsAPI.SetWindowsHookEx(
        WindowsAPI.HookType.WH_MOUSE, this.CallbackDelegate, IntPtr.Zero, threadId);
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
