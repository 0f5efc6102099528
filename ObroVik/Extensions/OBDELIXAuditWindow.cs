using System;
using System.Runtime.InteropServices;
using ObroVik.Extensions;

namespace ObroVik.Extensions 
{
  /// <summary>
  /// Сlass for auditing window 
  /// </summary>
  internal class OBDELIXAuditWindow 
  {
    OBDELIXAuditWindow fOwner;

    #region internal structures
    private string fClassPath;
    private IntPtr fHostHandle = IntPtr.Zero;
    internal OBDELIXAuditWindowParam auditWindowParam;
    #endregion

    #region Constructor
    public OBDELIXAuditWindow(IntPtr hostHandle, ObdelixItemType itemType, string classPath) 
    {
      fObdelixItem = itemType;
      fClassPath = classPath;
      fHostHandle = hostHandle;
    }
    #endregion

    #region Dispose
    public void Dispose() {
      if (fOwner != null)
      {
        fOwner.Dispose();
        fOwner = null;
      }
    }							
    #endregion

    #region Visible
    bool fVisible = false;
    public bool Visible 
    {
      get 
      {
        bool visible = fVisible;
        if (fVisible) 
        {
          if (fOwner != null) visible = fOwner.Visible;
        }
        return visible;
      }
    }

    public bool UpdateVisible(System.IntPtr handle, bool visible) 
    {
      bool find = false;

      bool OldVisible = Visible;

      if (Handle == handle) 
      {
        find = true;
        fVisible = visible;
      } 
      else 
      {
        if (fOwner != null) find = fOwner.UpdateVisible(handle, visible);
      }

      if (find) 
      {
        bool NewVisible = Visible;
        if (OldVisible != NewVisible && fClassPath != string.Empty) 
        {
          auditWindowParam.itemType = ObdelixItem;
          auditWindowParam.Handle = Handle;
          auditWindowParam.HostHandle = fHostHandle;
          auditWindowParam.Visible = NewVisible;
          WindowsAPI.APILockWindowUpdate(fHostHandle);
          try 
          {
            SendMessageToReceiverWindow(ref auditWindowParam);
          }
          finally 
          {
            WindowsAPI.APILockWindowUpdate(IntPtr.Zero);
          }
        }
      }
      return find;
    }
    #endregion

    #region UpdateHandle
    public void UpdateHandle(System.IntPtr handle) 
    {
      string path = Utils.GetWindowPath( fHostHandle, handle);
	    
      if (path == fClassPath) 
      {
        int style = (int)WindowsAPI.GetWindowLongCheckUnicode(fHandle, WindowsAPI.GWL_STYLE);
        bool WspVisible = (style & WindowsAPI.WS_VISIBLE) > 0;
        if (handle != Handle) 
        {
          UpdateVisible(Handle, false);
        }
        Handle = handle;
        UpdateVisible(handle, WspVisible);
      }
    }
    #endregion

    #region DestroyHandle
    public void DestroyHandle(IntPtr handle) 
    {

    }
    #endregion

    #region SendMessageToReceiverWindow
    internal void SendMessageToReceiverWindow(ref OBDELIXAuditWindowParam awp) 
    {
      IntPtr pSend = IntPtr.Zero;
      try 
      {
        pSend = Marshal.AllocHGlobal(Marshal.SizeOf(awp));
        Marshal.StructureToPtr(awp, pSend, false);
        Utils.SendMessageFindWindows(WindowsAPI.GetDesktopWindow(), IntPtr.Zero, Utils.OBDELIXOeReceiverWindowCaption, 
          "", (int)SubclassMessages.msgObdelixCommand, (IntPtr)(int)ObdelixCommand.obdelixAuditWindowParam, pSend, false);
      }
      finally 
      {
        if (pSend != IntPtr.Zero) Marshal.FreeHGlobal(pSend);
      }
    }
    #endregion

    private IntPtr fHandle = IntPtr.Zero;
    public IntPtr Handle 
    {
      get 
      {
        return fHandle;
      }
      set 
      {
        if (value != fHandle) 
        {
          fHandle = value;
          IntPtr hParent = WindowsAPI.GetParent(fHandle);
          if (hParent != IntPtr.Zero && hParent != fHostHandle) 
          {
            if (fOwner == null) 
            {
              fOwner = new OBDELIXAuditWindow(fHostHandle, ObdelixItem, string.Empty);
            }
            fOwner.Handle = hParent;
            int style = (int)WindowsAPI.GetWindowLongCheckUnicode(hParent, WindowsAPI.GWL_STYLE);
            fOwner.fVisible = (style & WindowsAPI.WS_VISIBLE) > 0;
          }
        }
      }
    }

    #region ObdelixItem
    ObdelixItemType fObdelixItem = ObdelixItemType.OlUnknown;
    public ObdelixItemType ObdelixItem 
    {
      get
      {
        return fObdelixItem;
      }
      set 
      {
        fObdelixItem = value;
      }
    }
    #endregion
  }//end

  #region ObdelixAuditKeys

  /// <summary>
  /// Audit keys keyboard
  /// </summary>
  internal class OBDELIXAuditKeys
  {
    public const int HightKey = 0xFF;
    private AuditKey auditKey;

    public AuditKey this[System.Windows.Forms.Keys key]
    {
      get
      {
        auditKey.EnableAction = true;
        auditKey.State = AuditKeyState.csReleased;
        short keyState = WindowsAPI.GetKeyState((int)key);
        if ((keyState & 0x80) > 0) auditKey.State = AuditKeyState.csPressed;
        return auditKey;
      }
    }
  }
  #endregion

}
