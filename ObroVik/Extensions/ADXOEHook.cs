using System;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace ObroVik.Extensions
{
  #region ObdelixOEShowWindowHandler
  internal delegate void ObdelixOEShowWindowHandler(ObdelixItemType Item, IntPtr Handle, bool Visible);
  #endregion

  /// <summary>
  /// Hook window(s) for OUTLOOK EXPRESS
  /// </summary>
  internal class ADXOEHook : OBDELIXCustomHostHook
  {
    #region Const
    private const string oeHook_Atom_Name = "@ADXOEHookAtom@";  
    #endregion

    // private
    private ADXOEMessageHook obdelixOeMessageHook;
    private ADXOEKeyboardHook obdelixOeKeyboardHook;
    private ADXOEMessageHookInCurrentThread obdelixOeMessageHookInCurrentThread;
    private ObdelixOEShowWindowHandler ShowWindowEvent;
    private IntPtr fHostHandle; // Host handle
    private OBDELIXAuditWindowList fAuditWindowList;
    private bool fMenuActive;

    #region ObroVik API
    #region public
    internal event ObdelixOEShowWindowHandler ShowWindow 
    {
      [MethodImpl(MethodImplOptions.Synchronized)]
      add 
      {
        ShowWindowEvent += value;
      }
      [MethodImpl(MethodImplOptions.Synchronized)]
      remove 
      {
        ShowWindowEvent -= value;
      }
    }

    internal OBDELIXHostVersion HostVersion 
    {
      get
      {
        return fHostVersion;
      }
    }

    public IntPtr HostHandle 
    {
      set 
      {
        if (fHostHandle != value) 
        {
          RemoveExplorerItems();
          fHostHandle = value;
          AddExplorerItems();
        }
      }
      get
      {
        return fHostHandle;
      }
    }

    internal bool HookAlreadyExists 
    {
      get 
      {
        if (fHookAlreadyExists) 
        {
          fHookAlreadyExists = WindowsAPI.FindAtom(oeHook_Atom_Name) > 0;
          if (!fHookAlreadyExists)
          {
            oeHook_Atom = WindowsAPI.AddAtom(oeHook_Atom_Name);
            fHookAlreadyExists = false;
          }
        }
        return fHookAlreadyExists;
      }
      set 
      {
        if (value != fHookAlreadyExists) 
        {
          if (value == false) 
          {
            oeHook_Atom = WindowsAPI.FindAtom(oeHook_Atom_Name);
            if (oeHook_Atom > 0) WindowsAPI.DeleteAtom(oeHook_Atom);
            fHookAlreadyExists = false;
          }
        }
      }
    }

    public OBDELIXAuditWindowList AuditWindowList 
    {
      get 
      {
        return fAuditWindowList;
      }
    }

    public bool MenuActive 
    {
      set 
      {
        fMenuActive = value;
      }
      get 
      {
        return fMenuActive;
      }
    }

    public IntPtr ReceiverWindowHandle
    {
      get
      {
        if (fReceiverWindowHandle == IntPtr.Zero)
          fReceiverWindowHandle = Utils.FindChildWindow(WindowsAPI.GetDesktopWindow(), Utils.OBDELIXOeReceiverWindowCaption, "", "", false);

        return fReceiverWindowHandle;
      }
    }
    #endregion

    #region internal
    internal IntPtr LoseFocusHandle = IntPtr.Zero;
    #endregion
    #endregion

    // for HostVersion
    private OBDELIXHostVersion fHostVersion = OBDELIXHostVersion.vUnknown;
    // private atom for HookAlreadyExists
    private ushort oeHook_Atom =  0;
    // HookAlreadyExists - так как Outlook инициализирует Hook несколько раз только для первого
    // устанавливает Hook в конструкторе, остальные используют атом
    private bool fHookAlreadyExists = true;

    private IntPtr fReceiverWindowHandle = IntPtr.Zero;

    #region Constructor
    internal ADXOEHook(IntPtr ApplicationHostHandle, OBDELIXHostVersion AHostVersion) 
    {
      fHostHandle = ApplicationHostHandle;				
      fMenuActive = false;
      this.fHostVersion = AHostVersion;


      obdelixOeMessageHook = new ADXOEMessageHook (fHostHandle, this);
      obdelixOeKeyboardHook = new ADXOEKeyboardHook (fHostHandle, this);
      obdelixOeMessageHookInCurrentThread = new ADXOEMessageHookInCurrentThread(fHostHandle, this);

      fAuditWindowList = new OBDELIXAuditWindowList();
      // и добавим окна
      AddExplorerItems();
	          
    }
    #endregion

    #region AddExplorerItems
    public void AddExplorerItems() 
    {
      string classPath;
	    
      // mail list
      classPath = "Outlook Express Message View\\Outlook Express Message List";
      fAuditWindowList.AddItem (fHostHandle, ObdelixItemType.OeMail, classPath);
           
      // folders tree
      classPath = "Outlook Express Navigation Pane\\Outlook Express Pane Frame\\ThorTreeViewWndClass";
      fAuditWindowList.AddItem (fHostHandle, ObdelixItemType.OeFolderList, classPath);
	    
      // contacts
      classPath = "Outlook Express Navigation Pane\\Outlook Express Pane Frame\\Outlook Express Address Book Control";
      fAuditWindowList.AddItem (fHostHandle, ObdelixItemType.OeContacts, classPath);
      
      // preview pane
      classPath = "Outlook Express Message View\\ME_DocHost";
      fAuditWindowList.AddItem (fHostHandle, ObdelixItemType.OePreviewPane, classPath);
      
      // outlook bar
      classPath = "Outlook Express Outlook Bar\\Outlook Express Outlook Bar Frame";
      fAuditWindowList.AddItem (fHostHandle, ObdelixItemType.OeOutlookBar, classPath);
    }
    #endregion

    #region RemoveExplorerItems
    public void RemoveExplorerItems() 
    {
      fAuditWindowList.ClearItems();
    }
    #endregion

    #region DoShowWindowEvent
    public void DoShowWindowEvent(ObdelixItemType Item, IntPtr Handle, bool Visible) 
    {
      if (ShowWindowEvent != null && Handle != IntPtr.Zero)
        // das WindowAktivieren_Event
        ShowWindowEvent(Item, Handle, Visible);
    }
    #endregion

    #region Dispose
    public void Dispose() 
    {
      // освободим хук
      if (obdelixOeMessageHook != null) obdelixOeMessageHook.Dispose();
      if (obdelixOeMessageHookInCurrentThread != null) obdelixOeMessageHookInCurrentThread.Dispose();
      if (obdelixOeKeyboardHook != null) obdelixOeKeyboardHook.Dispose();
      if (fAuditWindowList != null) fAuditWindowList.Dispose();
      HookAlreadyExists = false;
    }
    #endregion
  }//end

}
