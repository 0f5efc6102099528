using System;
using System.Collections;
using System.Runtime.InteropServices;

namespace ObroVik.Extensions
{
  /// <summary>
  /// Hook procedure for Catching Messages
  /// </summary>
  internal class ADXOLMessageHook : OBDELIXMessageHook
  {
    // watch objects
    #region Watchobject List
    private ArrayList watchObjects=null;
    public void AddWatchObjects(IProcessHookEvent watchObject)
    {
      if (watchObject == null) return;

      System.Threading.Monitor.Enter(watchObject);
      try 
      {
        watchObjects.Add(watchObject);       
      }
      finally 
      {
        System.Threading.Monitor.Exit(watchObject);
      }

    }
    #endregion

    // COM-object
    #region Host-handle
    protected IntPtr HostHandle=IntPtr.Zero;
    #endregion

    // private
    private ADXOLHook fParent;
    private WindowsAPI.CWPSTRUCT msg = new WindowsAPI.CWPSTRUCT();

    #region Constructor
    public ADXOLMessageHook(IntPtr ObdelixHostHandle, ADXOLHook parent) 
    {
      watchObjects= new ArrayList();
	        
      HostHandle = ObdelixHostHandle;
      this.fParent = parent;
    }
    #endregion

    #region Dispose
    public override void Dispose()
    {
      // отпустим объекты
      for (int i=0;i<watchObjects.Count;i++)
      {
        if (watchObjects[i] is IDisposable)
        {
          ((IDisposable)watchObjects[i]).Dispose();
        }
      }
      watchObjects=null;
      // освободим хук
      base.Dispose();
    }
    #endregion

    #region ProcessWatchObjects
    private void ProcessWatchObjects(IntPtr hWnd, int message, IntPtr wParam, IntPtr lParam)
    {
      int i;

      if (message == WindowsAPI.WM_SETREDRAW) 
      {
          for (i = 0; i < watchObjects.Count; i++) 
          {
              if ((int)wParam == 0)
                  ((IProcessHookEvent)watchObjects[i]).START_WM_SETREDRAW(hWnd);
              else
                  ((IProcessHookEvent)watchObjects[i]).END_WM_SETREDRAW(hWnd);
          }

          if ((int)wParam == 0)
              return;
      }

      switch(message) 
      {
        case WindowsAPI.WM_DESTROY:
        case WindowsAPI.WM_SETREDRAW:
        case WindowsAPI.WM_CLOSE:
        case WindowsAPI.WM_SHOWWINDOW:
        case WindowsAPI.WM_WINDOWPOSCHANGED:
        case WindowsAPI.WM_NCDESTROY:
        case WindowsAPI.WM_EXITSIZEMOVE:
          break;
        default:
          return;
      }

      for (i=0;i<watchObjects.Count;i++) 
      {
        if(((IProcessHookEvent)watchObjects[i]).WindowHandle == hWnd || 
          ((IProcessHookEvent)watchObjects[i]).WindowHandle == IntPtr.Zero) 
        {
          ((IProcessHookEvent)watchObjects[i]).ProcessHookEvent ( hWnd, message, wParam, lParam);
          if (((IProcessHookEvent)watchObjects[i]).StopWatch) 
          {
            if (watchObjects[i] is IDisposable) 
            {
              ((IDisposable)watchObjects[i]).Dispose();
            }
            watchObjects.Remove(watchObjects[i]);
            i--;
          }
        }
      }		
    }
    #endregion

    #region Callback
    protected override int CallbackFunction(int code, IntPtr wParam, IntPtr lParam)
    { 
      IntPtr handle = IntPtr.Zero;

      try 
      {
        if (code == WindowsAPI.HC_ACTION) 
        {
          msg = (WindowsAPI.CWPSTRUCT) Marshal.PtrToStructure(lParam, typeof(WindowsAPI.CWPSTRUCT));
          this.ProcessWatchObjects(msg.hWnd, msg.message, msg.wParam, msg.lParam);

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
            case WindowsAPI.WM_WINDOWPOSCHANGING:
              if (fParent.HostVersion == OBDELIXHostVersion.v2010)
              {
                fParent.UpdateOLExplorerParam(msg.hWnd, msg.lParam);
              }
              break;
            case WindowsAPI.WM_SETREDRAW:
              if (fParent.HostVersion == OBDELIXHostVersion.v2010)
              {
                if (Utils.GetWindowClassName(msg.hWnd) == "NUIScrollbar")
                  fParent.UpdateOLScrollBar(msg.hWnd);
              }
              break;
            case WindowsAPI.WM_IME_STARTCOMPOSITION:
              fParent.IsIMEComposition = true;
              break;
            case WindowsAPI.WM_IME_ENDCOMPOSITION:
              fParent.IsIMEComposition = false;
              break;
          }
        }
        return WindowsAPI.CallNextHookEx((HookHandle), code, wParam, lParam);
      }
      catch(Exception ex)
      {
        Log.AddException(ex.Message, string.Format("ADXOLMessageHook.CallbackFunction code = {0}, wParam = {1},  lParam = {2} \n{3}", code, wParam, lParam, ex.StackTrace));
        return 0; 
      }
    }
    #endregion
  } //end
}
