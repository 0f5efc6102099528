using System;
using System.Windows.Forms;

namespace ObroVik.Extensions 
{
  /// <summary>
  /// Hook procedure for keyboard events
  /// </summary>
  internal class ADXOLKeyboardHook : OBDELIXKeyboardHook
  {
    #region Const
    private const int HC_ACTION = 0;
    internal Keys[] SearchArrow = {Keys.Back, Keys.Left, Keys.Right, Keys.Up, Keys.Down};
    internal Keys[] SearchKeys = {Keys.End, Keys.Home, Keys.PageUp, Keys.PageDown, Keys.Delete, Keys.Escape};
    #endregion

    // private
    internal Keys[] webBrowserIgnoredKeys = {Keys.Back, Keys.Left, Keys.Right, Keys.Up, Keys.Down, Keys.End, Keys.Home, Keys.PageUp, Keys.PageDown, Keys.Delete, Keys.Enter, Keys.Tab};
    private ADXOLHook fParent;

    #region Constructor
    public ADXOLKeyboardHook(ADXOLHook parent)
    {
      this.fParent = parent;

      if (fParent.HostVersion >= OBDELIXHostVersion.v2010)
        SearchKeys = new Keys[] {Keys.End, Keys.Home, Keys.PageUp, Keys.PageDown, Keys.Delete, Keys.Escape, Keys.Space};
    }
    #endregion

    #region WebBrowser
    private bool ProcessWebBrowser(IntPtr wParam, IntPtr lParam, bool CopyPasteOperation)
    {
      Keys key = (Keys)wParam.ToInt32();
      bool processed = false;
      Message m = new Message();
      IntPtr focusHandle = WindowsAPI.GetFocus();

      m.HWnd = focusHandle;
      m.LParam = lParam;
      m.WParam = wParam;
      m.Msg = WindowsAPI.WM_KEYDOWN;
      m.Result = IntPtr.Zero;

      Control webBrowser = Utils.GetWebBrowserFromChildHandle(focusHandle);

      if (webBrowser != null && this.AuditKeys[key].State == AuditKeyState.csPressed)
      {
        webBrowser.PreProcessControlMessage(ref m);
        processed =  Array.IndexOf(webBrowserIgnoredKeys, key) >= 0 || CopyPasteOperation;
      }

      return processed;
    }
    #endregion

    #region Callback
    protected override int CallbackFunction(int code, IntPtr wParam, IntPtr lParam)
    {
      try 
      {
        lockMessage = false;
        keyFilterAction = OBDELIXKeyFilterAction.SendToObdelixForm;

        if (code == HC_ACTION)
        {
          Keys key = (Keys)((int)wParam);
          bool isAlt = (AuditKeys[Keys.Menu].State == AuditKeyState.csPressed && key != Keys.Menu);
          bool isShift = (AuditKeys[Keys.ShiftKey].State == AuditKeyState.csPressed && key != Keys.ShiftKey);
          bool isCtrl = (AuditKeys[Keys.ControlKey].State == AuditKeyState.csPressed && key != Keys.ControlKey);
          bool isAltOnly = isAlt && !isShift && !isCtrl;

          bool isFunctionalKeyF1_F24 = ((key >= Keys.F1) && (key <= Keys.F24)) || (key == Keys.Delete);
          isFunctionalKeyF1_F24 = isFunctionalKeyF1_F24 || key == Keys.Insert;
          bool controlIsAbsent = !(isAlt || isShift || isCtrl);
          bool isValidButWithoutControl = !controlIsAbsent ? true : isFunctionalKeyF1_F24;
          bool isBigLetter = ((key >= Keys.D0) && (key <= Keys.Z)) ? isAltOnly : false;
          bool copyPasteOperation = ((key == Keys.C || key == Keys.V || key == Keys.X) && (AuditKeys[Keys.ControlKey].State == AuditKeyState.csPressed));

          copyPasteOperation = copyPasteOperation || (key == Keys.Insert && 
            (AuditKeys[Keys.ControlKey].State == AuditKeyState.csPressed || 
            AuditKeys[Keys.ShiftKey].State == AuditKeyState.csPressed));

          if (Utils.IsWebBrowser(WindowsAPI.GetFocus())) 
          {
            if (ProcessWebBrowser(wParam, lParam, copyPasteOperation)) 
            {
              return 1;
            }
          }

          if (copyPasteOperation)
          {
            lockMessage = PreProcessCustomKey((int)wParam, unchecked((int)lParam.ToInt64()), isAlt);
            if (!lockMessage)
            {
              lockMessage = ProcessKeyAction((int)wParam, unchecked((int)lParam.ToInt64()));
            }
          }
          else if (Array.IndexOf(SearchKeys, key) >= 0)
          {
            if (ProcessKeyAction((int)wParam, unchecked((int)lParam.ToInt64())))
            {
              if (key != Keys.Escape) lockMessage = true;
            }
          }
          else if (Array.IndexOf(SearchArrow, key) >= 0) 
          {
            ProcessArrowAction((int)wParam, unchecked((int)lParam.ToInt64()));
          }
          else if (isValidButWithoutControl || isBigLetter || key == Keys.Tab || key == Keys.Enter) 
          {
            lockMessage = PreProcessCustomKey((int)wParam, unchecked((int)lParam.ToInt64()), isAlt);

            if (!lockMessage && (isValidButWithoutControl) && fFormHandle != IntPtr.Zero)
            {
              obdelixKeyEvent.Alt = isAlt;
              obdelixKeyEvent.Control = isCtrl;
              obdelixKeyEvent.Shift = isShift;
              obdelixKeyEvent.KeyCode = key;
              obdelixKeyEvent.State = AuditKeys[key].State;
              obdelixKeyEvent.KeyValue = unchecked((int)lParam.ToInt64());
              keyFilterAction = GetKeyFilterAction();
              if (keyFilterAction == OBDELIXKeyFilterAction.SendToObdelixForm)
                lockMessage = ProcessKeyAction((int)wParam, unchecked((int)lParam.ToInt64()));
            }
          }
        }
        if (lockMessage) 
        {
          WindowsAPI.CallNextHookEx(HookHandle, code, IntPtr.Zero, IntPtr.Zero);
          return 1;
        }
        else 
        {
          return WindowsAPI.CallNextHookEx(HookHandle, code, wParam, lParam);
        }
      }
      catch(Exception ex)
      {
        Log.AddException(ex.Message, string.Format("ADXOLKeyboardHook.CallbackFunction code = {0}, wParam = {1},  lParam = {2} \n{3}", code, wParam, lParam, ex.StackTrace));
        return 0; 
      }
    }
    #endregion
  } //end
}
