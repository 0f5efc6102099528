/*
 * Installs a WH_CALLWNDPROCRET hook, which is called after a window procedure has handled a sent
 * message, and removes it in Dispose when installed. The hook goes on the calling thread or on the
 * thread owning a given window. The default callback only passes events on.
 */
using System;

namespace ObroVik.Extensions {

  internal class OBDELIXMessageRetHook {
    protected WindowsAPI.HookProc CallbackDelegate = null;
    protected IntPtr HookHandle = IntPtr.Zero;
    /// <summary>
    /// Scratch structures for derived callbacks to unpack lParam and window positions into; this
    /// class never writes them itself.
    /// </summary>
    protected WindowsAPI.CWPRETSTRUCT msg = new WindowsAPI.CWPRETSTRUCT();
    protected WindowsAPI.WINDOWPOS wpos = new WindowsAPI.WINDOWPOS();

    public OBDELIXMessageRetHook() {
      this.CallbackDelegate = new WindowsAPI.HookProc(this.CallbackFunction);
      this.HookHandle = WindowsAPI.SetWindowsHookEx(
        WindowsAPI.HookType.WH_CALLWNDPROCRET, this.CallbackDelegate, IntPtr.Zero, (int)WindowsAPI.GetCurrentThreadId());
    }

    public OBDELIXMessageRetHook(IntPtr HandleWindowOfThread) {
      uint processId;
      int threadId = (int)WindowsAPI.GetWindowThreadProcessId(HandleWindowOfThread, out processId);
      this.CallbackDelegate = new WindowsAPI.HookProc(this.CallbackFunction);
      this.HookHandle = WindowsAPI.SetWindowsHookEx(
        WindowsAPI.HookType.WH_CALLWNDPROCRET, this.CallbackDelegate, IntPtr.Zero, threadId);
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
