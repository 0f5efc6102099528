using System;
using System.Runtime.InteropServices;

namespace ObroVik.Extensions
{
  /// <summary>
  /// OE hook-procedure for catching messages
  /// </summary>
  internal class ADXOEMessageHook : OBDELIXMessageHook
  {
    private const int MenuStateMessage = 0x0449;

    // parent class
    private ADXOEHook fParent;

    #region Accessors
    protected ADXOEHook Parent 
    {
      get 
      {
        return fParent;
      }
    }
    #endregion

    protected WindowsAPI.CWPSTRUCT msg = new WindowsAPI.CWPSTRUCT();

    #region Constructor
    public ADXOEMessageHook(IntPtr ObdelixHostHandle, ADXOEHook parent) : base (ObdelixHostHandle)
    {
      fParent = parent;
    }
    #endregion

    #region Callback
    protected override int CallbackFunction(int code, IntPtr wParam, IntPtr lParam)
    {
      IntPtr handle = IntPtr.Zero;

      if (code == WindowsAPI.HC_ACTION) 
      {
        msg = (WindowsAPI.CWPSTRUCT) Marshal.PtrToStructure(lParam, typeof(WindowsAPI.CWPSTRUCT));
        bool windowShow=false;

        switch(msg.message) 
        {
          case WindowsAPI.WM_ACTIVATE:
            int WALO = (msg.wParam.ToInt32() & 0xFFFF);
            int IsMin = (msg.wParam.ToInt32() >> 16);
            if (WALO != (int)WindowsAPI.WindowActivationFlags.WA_INACTIVE && IsMin == 0) 
            {
              string className = WindowsAPI.GetClassName(msg.hWnd) ;
              if (className == "Outlook Express Browser Class" || className == "ATH_Note")
              {
                fParent.LoseFocusHandle = msg.hWnd;
              }
            }
            break;
          case WindowsAPI.WM_SETFOCUS:
            if (!Utils.IsObdelixFormHandle(msg.hWnd, ref handle))
              fParent.ActiveFormHandle = IntPtr.Zero;
            else
              fParent.ActiveFormHandle = handle;
            break;
          case WindowsAPI.WM_KILLFOCUS:
            if (!Utils.IsObdelixFormHandle(msg.wParam, ref handle))
              fParent.ActiveFormHandle = IntPtr.Zero;
            else
              fParent.ActiveFormHandle = handle;
            break;
          case WindowsAPI.WM_SHOWWINDOW:
            if (!Parent.HookAlreadyExists)
            {
              windowShow = (msg.wParam.ToInt32() == 1);
              Parent.AuditWindowList.UpdateVisible(msg.hWnd, windowShow);
            }
            break;
          case MenuStateMessage:
            if (WindowsAPI.GetClassName(msg.hWnd) == "ToolbarWindow32") fParent.MenuActive = (msg.wParam.ToInt32() == 1);
            break;
          case WindowsAPI.WM_CREATE:
            if (!Parent.HookAlreadyExists) 
            {
              Parent.AuditWindowList.UpdateHandle(msg.hWnd);
            }
            break;
          case WindowsAPI.WM_WINDOWPOSCHANGING:
            if (Utils.GetWindowClassName(msg.hWnd) == "Outlook Express Message List")
            {
              WindowsAPI.WINDOWPOS wp = (WindowsAPI.WINDOWPOS) Marshal.PtrToStructure(msg.lParam, typeof(WindowsAPI.WINDOWPOS));
              WindowsAPI.RECT MailRect;
              WindowsAPI.GetWindowRect(WindowsAPI.GetParent(msg.hWnd), out MailRect);
              bool previewPaneVisible = (MailRect.Bottom - MailRect.Top - wp.cy < 10) && (MailRect.Right - MailRect.Left - wp.cx < 10) ? false : true;
              IntPtr handlePreviewPane = Parent.AuditWindowList.GetHandleOfItem(ObdelixItemType.OePreviewPane);
              if (handlePreviewPane != IntPtr.Zero) Parent.AuditWindowList.UpdateVisible(handlePreviewPane, previewPaneVisible);
            }
            break;
        }
      }
      return WindowsAPI.CallNextHookEx((HookHandle), code, wParam, lParam);
    }
    #endregion
  }
}
