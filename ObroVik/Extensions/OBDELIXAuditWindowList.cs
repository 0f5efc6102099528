using System;
using System.Collections;
using System.Windows.Forms;

namespace ObroVik.Extensions
{
  /// <summary>
  /// List of audited windows
  /// </summary>
  internal class OBDELIXAuditWindowList : ArrayList 
  {
    public OBDELIXAuditWindowList () : base()
    {
    }

    #region Dispose
    public void Dispose() 
    {
      ClearItems ();
    }
    #endregion

    #region AddItem
    public int AddItem(IntPtr AuditHostHandle, ObdelixItemType ItemType, string ClassPath) 
    {
      return Add(new OBDELIXAuditWindow(AuditHostHandle, ItemType, ClassPath));
    }
    #endregion

    #region RemoveItem
    public void RemoveItem(OBDELIXAuditWindow auditWindow) 
    {
      if (auditWindow != null) 
      {
        Remove (auditWindow);
        auditWindow.Dispose();
        auditWindow = null;
      }
    }
    #endregion

    #region ClearItems
    public void ClearItems() 
    {
      foreach(OBDELIXAuditWindow item in this) 
      {
        if (item != null) item.Dispose ();
      }
      Clear ();
    }
    #endregion

    #region UpdateVisible
    public void UpdateVisible(IntPtr handle, bool visible) 
    {
      foreach(OBDELIXAuditWindow item in this) 
      {
        if (item != null) item.UpdateVisible(handle, visible);
      }
    }

    public IntPtr GetHandleOfItem(ObdelixItemType ItemType)
    {
      IntPtr handle = IntPtr.Zero;
      foreach (OBDELIXAuditWindow item in this)
      {
        if (item != null)
          if (item.ObdelixItem == ItemType)
          {
            handle = item.Handle;
            break;
          }
      }
      return handle;
    }
    #endregion

    #region UpdateHandle
    public void UpdateHandle(System.IntPtr handle) 
    {
      foreach(OBDELIXAuditWindow item in this) 
      {
        if (item != null) item.UpdateHandle(handle);
      }
    }
    #endregion
  }
}
