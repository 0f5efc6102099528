using System;
using System.Runtime.InteropServices;

namespace ObroVik.Extensions 
{
  /// <summary>
  /// OE hook-procedure for catching messages
  /// </summary>
  internal class ADXOEMessageHookInCurrentThread : OBDELIXMessageHook
  {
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
    public ADXOEMessageHookInCurrentThread(IntPtr ObdelixHostHandle, ADXOEHook parent)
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

        switch(msg.message) 
        {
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
        }	
      }
      return WindowsAPI.CallNextHookEx((HookHandle), code, wParam, lParam);
    }
    #endregion
  }
}
