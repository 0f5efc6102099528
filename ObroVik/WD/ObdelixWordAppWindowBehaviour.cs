/*
 * Reacts to window messages of Word's application window by hiding the forms of all add-ins
 * attached to it. On destroy and on hide, painting of the host window is locked while the forms
 * are hidden and unlocked in finally blocks, so an exception cannot leave the host frozen; a hide
 * also posts a message asking the receiver window to recheck the Word view.
 */
using System;

using ObroVik.Extensions;

namespace ObroVik.WD
{
  internal class ObdelixWordAppWindowBehaviour : ObdelixAppWindowBehaviour
  {
    public override void WM_DESTROY(IntPtr hwnd, int uMsg, IntPtr wParam, IntPtr lParam, 
      ObdelixAppWindow appWindow)
    {
      LogEvent logEvent = new LogEvent("ObdelixWordAppWindowBehaviour.WM_DESTROY");
      try
      {
        AppWindowProperty awp = appWindow.Owner.fAppWindowProperty;
        WindowsAPI.LockWindowUpdate(awp.HostHandle);
        try
        {
          HideAllFormsInAllAddins(awp.WindowHandle);
        }
        finally
        {
          WindowsAPI.LockWindowUpdate(IntPtr.Zero);
        }
      }
      finally
      {
        if (logEvent != null) ((IDisposable)logEvent).Dispose();
      }
    }

    public override void WM_PARENTNOTIFY_DESTROY(IntPtr hwnd, int uMsg, 
      IntPtr wParam, IntPtr lParam, ObdelixAppWindow appWindow)
    {
      // The forms are hidden when a child window is destroyed only if windows are shown in the
      // taskbar, more than one Word window exists, and the destroyed child's parent is this
      // application window; for this notification lParam carries the child's handle.
      if (OBDELIXWordTaskPanesManager.Singleton.ShowWindowsInTaskbar)
      {
        int lp = (int)lParam;
        AppWindowProperty awp = appWindow.Owner.fAppWindowProperty;
        int windowCount = OBDELIXWordTaskPanesManager.Singleton.WordApplication.WindowsCount;
        if (windowCount > 1 && 
          awp.WindowHandle == WindowsAPI.GetParent((IntPtr)lp))
        {
          HideAllFormsInAllAddins(awp.WindowHandle);
        }
      }
    }

    public override void WM_SHOWWINDOW_HIDE(IntPtr hwnd, int uMsg, IntPtr wParam, 
      IntPtr lParam, ObdelixAppWindow appWindow)
    {
      AppWindowProperty awp = appWindow.Owner.fAppWindowProperty;
      WindowsAPI.LockWindowUpdate(awp.HostHandle);
      try
      {
        HideAllFormsInAllAddins(awp.WindowHandle);
      }
      finally
      {
        WindowsAPI.LockWindowUpdate(IntPtr.Zero);
      }

      Log.AddMessage("Send msgMayBeWordViewWasChanged");
      // The message is posted rather than sent, so the receiver runs its check after this handler
      // returns; the host handle travels as wParam.
      WindowsAPI.PostMessage(awp.ReceiverHandle, (int)SubclassMessages.msgMayBeWordViewWasChanged, 
        awp.HostHandle, IntPtr.Zero);
    }
  }
}
