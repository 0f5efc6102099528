/*
 * Base for a thread keyboard hook that hands keystrokes to an OBDELIX form. Its processing methods
 * branch on the pressed or released state recorded in AuditKeys for the key, and on key-down they
 * read the focused window into ActiveHandle. They use FormHandle, which is revalidated on every
 * read, to decide whether to act. Keystrokes are resent either straight to a window as key and
 * character messages, or wrapped in msgObdelixCommand to the form, whose reply of actKEY_PROCESSED
 * marks the key as handled. Release handling usually clears FormHandle, so each press and release
 * pair starts from a fresh lookup.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Text;

namespace ObroVik.Extensions {

  internal class OBDELIXKeyboardHook {
    protected OBDELIXKeyInfo obdelixKeyEvent;

    /// <summary>
    /// Возвращает Handle формы,
    /// который был установлен в событии срабатывания Hook-а WH_KEYBOARD при Key-Down
    /// </summary>
    protected virtual IntPtr FormHandle {
      // Each read asks Utils.IsObdelixFormHandle about ActiveHandle and passes fFormHandle by ref
      // so it may be replaced; a false answer zeroes it, so a handle set earlier can read back as
      // zero.
      get {
        if(!Utils.IsObdelixFormHandle(this.ActiveHandle, ref this.fFormHandle))
          this.fFormHandle = IntPtr.Zero;
        return this.fFormHandle;
      }
      set {
        this.fFormHandle = value;
      }
    }
    /// <summary>
    /// Held in a field so the delegate passed to SetWindowsHookEx is not collected while hooked.
    /// </summary>
    protected WindowsAPI.HookProc CallbackDelegate = null;
    protected IntPtr HookHandle = IntPtr.Zero;
    protected IntPtr HostHandle = IntPtr.Zero;
    protected IntPtr ActiveHandle = IntPtr.Zero;

    /// <summary>
    /// Unmanaged buffer sized for OBDELIXKeyInfo. Both constructors allocate it and Dispose frees
    /// it, and GetKeyFilterAction copies obdelixKeyEvent into it.
    /// </summary>
    protected IntPtr ObdelixKeyEventPtr = IntPtr.Zero;

    #region keyFilterAction
    protected OBDELIXKeyFilterAction keyFilterAction = OBDELIXKeyFilterAction.SendToObdelixForm;
    #endregion keyFilterAction

    protected bool lockMessage = false;
    protected IntPtr fFormHandle = IntPtr.Zero;

    public OBDELIXAuditKeys AuditKeys = new OBDELIXAuditKeys();

    public OBDELIXKeyboardHook() {
      this.ObdelixKeyEventPtr = Marshal.AllocHGlobal(Marshal.SizeOf(this.obdelixKeyEvent));
      this.CallbackDelegate = new WindowsAPI.HookProc(this.CallbackFunction);
      this.HookHandle = WindowsAPI.SetWindowsHookEx(WindowsAPI.HookType.WH_KEYBOARD, this.CallbackDelegate, IntPtr.Zero, (int)WindowsAPI.GetCurrentThreadId());
    }

    /// <summary>
    /// Hooks the thread that owns the given window instead of the calling thread.
    /// </summary>
    public OBDELIXKeyboardHook(IntPtr HandleWindowOfThread) {
      uint processId;
      int threadId = (int)WindowsAPI.GetWindowThreadProcessId(HandleWindowOfThread, out processId);
      this.ObdelixKeyEventPtr = Marshal.AllocHGlobal(Marshal.SizeOf(this.obdelixKeyEvent));
      this.CallbackDelegate = new WindowsAPI.HookProc(this.CallbackFunction);
      this.HookHandle = WindowsAPI.SetWindowsHookEx(WindowsAPI.HookType.WH_KEYBOARD, this.CallbackDelegate, IntPtr.Zero, threadId);
    }

    public virtual void Dispose() {
      WindowsAPI.UnhookWindowsHookEx(this.HookHandle);
      Marshal.FreeHGlobal(this.ObdelixKeyEventPtr);
    }

    /// <summary>
    /// Translates the key to text through GetCharUnicode and sends it as character messages,
    /// returning the result of the last send, or zero. A count of 0 sends nothing. A count of -1
    /// with text is a dead key, sent once as WM_DEADCHAR carrying the first character. A positive
    /// count n sends n WM_CHAR (or WM_SYSCHAR) messages, one per character; for example, a count of
    /// 2 with text "ab" sends 'a' and then 'b'. With cmdMessage, each message is copied into an
    /// unmanaged buffer and sent to FormHandle as msgObdelixCommand with that buffer as lParam,
    /// instead of being sent to handle.
    /// </summary>
    internal IntPtr SendKeyCharMessage(IntPtr handle, int KeyCode, int KeyData, bool sysMessage, bool cmdMessage, bool makePost) {
      IntPtr ptr = IntPtr.Zero;
      IntPtr Result = IntPtr.Zero;

      Message msg = new Message();
      msg.WParam = (IntPtr)KeyCode;
      msg.LParam = (IntPtr)KeyData;
      msg.HWnd = handle;

      if (cmdMessage)
        ptr = Marshal.AllocHGlobal(Marshal.SizeOf(msg));

      msg.Msg = (int)WindowsAPI.WindowsMessages.WM_CHAR;
      if (sysMessage) msg.Msg = (int)WindowsAPI.WindowsMessages.WM_SYSCHAR;
      StringBuilder sb = new StringBuilder(64);
      try {
        int res = WindowsAPI.GetCharUnicode(KeyCode, KeyData, ref sb, sysMessage);
        if (res == 0)
          return Result;

        if (res == -1 && sb.Length >= 1) {
          msg.Msg = (int)WindowsAPI.WindowsMessages.WM_DEADCHAR;
          msg.WParam = (IntPtr)sb[0];
          if (cmdMessage) {
            Marshal.StructureToPtr(msg, ptr, false);
            Result = WindowsAPI.TransmitMessage(this.FormHandle,
              (int)SubclassMessages.msgObdelixCommand, (IntPtr)AddinAction.OBDELIXHook.WM_KEYDOWN, ptr, makePost);
          } else {
            Result = WindowsAPI.TransmitMessage(handle, msg.Msg, msg.WParam, msg.LParam, makePost);
          }
        } else if (sb.Length >= res) {
          for (int i = 0; i < res; i++) {
            msg.WParam = (IntPtr)sb[i];
            if (cmdMessage) {
              // The same buffer is overwritten for each character and freed in finally, after all
              // sends.
              Marshal.StructureToPtr(msg, ptr, false);
              Result = WindowsAPI.TransmitMessage(this.FormHandle,
                (int)SubclassMessages.msgObdelixCommand, (IntPtr)AddinAction.OBDELIXHook.WM_KEYDOWN, ptr, makePost);
            } else {
              Result = WindowsAPI.TransmitMessage(handle, msg.Msg, msg.WParam, msg.LParam, makePost);
            }
          }
        }
      } finally {
        sb = null;
        if (ptr != IntPtr.Zero)
          Marshal.FreeHGlobal(ptr);
      }
      return Result;
    }

    /// <summary>
    /// Chooses the message from state and sysMessage: csReleased gives WM_KEYUP or WM_SYSKEYUP, and
    /// any other state gives WM_KEYDOWN or WM_SYSKEYDOWN. For example, a release with sysMessage
    /// true sends WM_SYSKEYUP. Routing with cmdMessage works as in SendKeyCharMessage, and the
    /// result is that of the single send.
    /// </summary>
    internal IntPtr SendKeyPressMessage(IntPtr handle, int KeyCode, int KeyData, bool sysMessage, bool cmdMessage, AuditKeyState state, bool makePost) {
      IntPtr ptr = IntPtr.Zero;
      IntPtr Result = IntPtr.Zero;
      Message msg = new Message();
      msg.WParam = (IntPtr)KeyCode;
      msg.LParam = (IntPtr)KeyData;
      msg.HWnd = handle;

      if (cmdMessage)
        ptr = Marshal.AllocHGlobal(Marshal.SizeOf(msg));

      msg.Msg = (int)WindowsAPI.WindowsMessages.WM_KEYDOWN;
      if (sysMessage) msg.Msg = (int)WindowsAPI.WindowsMessages.WM_SYSKEYDOWN;
      if (state == AuditKeyState.csReleased) {
        msg.Msg = (int)WindowsAPI.WindowsMessages.WM_KEYUP;
        if (sysMessage) msg.Msg = (int)WindowsAPI.WindowsMessages.WM_SYSKEYUP;
      }
      if (cmdMessage) {
        Marshal.StructureToPtr(msg, ptr, false);
        Result = WindowsAPI.TransmitMessage(this.FormHandle,
          (int)SubclassMessages.msgObdelixCommand, (IntPtr)AddinAction.OBDELIXHook.WM_KEYDOWN, ptr, makePost);
      } else {
        Result = WindowsAPI.TransmitMessage(handle, msg.Msg, msg.WParam, msg.LParam, makePost);
      }
      if (ptr != IntPtr.Zero)
        Marshal.FreeHGlobal(ptr);

      return Result;
    }

    /// <summary>
    /// Replays a key into handle by posting, and uses Alt (Keys.Menu) being held to pick the system
    /// messages. A press posts key-down and then its characters, a release posts key-up, and any
    /// other state posts nothing and returns false.
    /// </summary>
    internal bool SendKeyToHandle(IntPtr handle, int KeyCode, int KeyData) {
      bool result = false;
      try {
        Keys key = (Keys)KeyCode;
        bool sysMessage = this.AuditKeys[Keys.Menu].State == AuditKeyState.csPressed;
        switch (this.AuditKeys[(Keys)KeyCode].State) {
          case AuditKeyState.csPressed:
            SendKeyPressMessage(handle, KeyCode, KeyData, sysMessage, false, AuditKeyState.csPressed, true);
            SendKeyCharMessage(handle, KeyCode, KeyData, sysMessage, false, true);
            result = true;
            break;
          case AuditKeyState.csReleased:
            SendKeyPressMessage(handle, KeyCode, KeyData, sysMessage, false, AuditKeyState.csReleased, true);
            result = true;
            break;
        }
        return result;
      } catch (Exception e) {
        Log.AddException(e.Message, string.Format("SendKeyToHandle KeyCode = {0}, KeyData = {1} \n{2}", KeyCode, KeyData, e.StackTrace));
        return result;
      }
    }

    #region HookAction
    protected void HookAction_SetFormStyleOVERLAPPED() {
      if (this.FormHandle != IntPtr.Zero) {
        WindowsAPI.SetOVERLAPPEDStyle(this.FormHandle);
      }
    }

    /// <summary>
    /// Clears FormHandle after switching the style, so the next key looks the form up again.
    /// </summary>
    protected void HookAction_SetFormStyleCHILD() {
      if (this.FormHandle != IntPtr.Zero) {
        WindowsAPI.SetCHILDStyle(this.FormHandle);
        this.FormHandle = IntPtr.Zero;
      }
    }
    #endregion HookAction

    /// <summary>
    /// Offers a key to the form as command messages sent synchronously, and returns true when the
    /// form answers actKEY_PROCESSED. Codes at or above OBDELIXAuditKeys.HightKey are refused with
    /// a warning before AuditKeys is read. On press, ActiveHandle is refreshed from focus. On
    /// release it is reused, except for Tab, where focus is read again.
    /// </summary>
    protected bool PreProcessCustomKey(int KeyCode, int KeyData, bool sysMessage) {
      bool result = false;
      if (KeyCode >= OBDELIXAuditKeys.HightKey) {
        Log.AddWarning(string.Format("OBDELIXKeyboardHook.PreProcessCustomKey: KeyCode = {0} >= OBDELIXAuditKeys.HightKey = {1}", KeyCode, OBDELIXAuditKeys.HightKey));
        return result;
      }

      Keys key = (Keys)KeyCode;
      IntPtr postHandle = IntPtr.Zero;

      try {
        AuditKey audit = this.AuditKeys[(Keys)KeyCode];
        switch (audit.State) {
          case AuditKeyState.csPressed:
            this.ActiveHandle = WindowsAPI.GetFocus();
            if (this.FormHandle != IntPtr.Zero) {
              result = (SendKeyPressMessage(this.ActiveHandle, KeyCode, KeyData,
                sysMessage, true, AuditKeyState.csPressed, false) == (IntPtr)AddinAction.OBDELIXHook.actKEY_PROCESSED);

              // Because of ||, character messages go out only if the form did not already claim
              // the key-down; a key-down answered with actKEY_PROCESSED returns true and sends no
              // WM_CHAR.
              result = result || (SendKeyCharMessage(this.ActiveHandle, KeyCode, KeyData, sysMessage, true, false) == (IntPtr)AddinAction.OBDELIXHook.actKEY_PROCESSED);

              // A Tab press drops the form handle, so the Tab release is forwarded only if the
              // revalidating getter finds a form again.
              if (KeyCode == (int)Keys.Tab)
                this.FormHandle = IntPtr.Zero;
            }
            break;
          case AuditKeyState.csReleased:
            if (this.FormHandle != IntPtr.Zero) {
              if (KeyCode == (int)Keys.Tab)
                this.ActiveHandle = WindowsAPI.GetFocus();

              result = (SendKeyPressMessage(this.ActiveHandle, KeyCode, KeyData,
                sysMessage, true, AuditKeyState.csReleased, false) == (IntPtr)AddinAction.OBDELIXHook.actKEY_PROCESSED);

              this.FormHandle = IntPtr.Zero;
            }
            break;
        }
      } catch (Exception e){
        Log.AddException(e.Message, "OBDELIXKeyboardHook.PreProcessCustomKey (method): " + e.StackTrace);
        return result;
      }
      return result;
    }

    /// <summary>
    /// Switches the form to overlapped style on press and back to child style on release, clearing
    /// FormHandle either way on release; it always returns false.
    /// </summary>
    protected bool ProcessArrowAction(int KeyCode, int KeyData) {
      bool result = false;
      switch (this.AuditKeys[(Keys)KeyCode].State) {
        case AuditKeyState.csPressed:
          this.ActiveHandle = WindowsAPI.GetFocus();
          if (this.FormHandle != IntPtr.Zero)
            this.HookAction_SetFormStyleOVERLAPPED();
          break;
        case AuditKeyState.csReleased:
          if (this.FormHandle != IntPtr.Zero)
            this.HookAction_SetFormStyleCHILD();
          this.FormHandle = IntPtr.Zero;
          break;
      }
      return result;
    }

    /// <summary>
    /// Like PreProcessCustomKey but sends plain key and character messages synchronously to
    /// ActiveHandle, and returns true whenever a form is present, regardless of the replies. Alt
    /// held selects the system variants.
    /// </summary>
    protected bool ProcessKeyAction(int KeyCode, int KeyData) {
      bool result = false;
      bool sysMessage = this.AuditKeys[Keys.Menu].State == AuditKeyState.csPressed;
      try {
        switch (this.AuditKeys[(Keys)KeyCode].State) {
          case AuditKeyState.csPressed:
            this.ActiveHandle = WindowsAPI.GetFocus();
            if (this.FormHandle != IntPtr.Zero) {
              this.SendKeyPressMessage(this.ActiveHandle, KeyCode, KeyData,
                sysMessage, false, AuditKeyState.csPressed, false);
              this.SendKeyCharMessage(this.ActiveHandle, KeyCode, KeyData, sysMessage, false, false);
              result = true;
            }
            break;
          case AuditKeyState.csReleased:
            if (this.FormHandle != IntPtr.Zero) {
              this.SendKeyPressMessage(this.ActiveHandle, KeyCode, KeyData,
                sysMessage, false, AuditKeyState.csReleased, false);
              result = true;
              this.FormHandle = IntPtr.Zero;
            }
            break;
        }

        return result;
      } catch (Exception e) {
        Log.AddException(e.Message, string.Format("ProcessKeyAction KeyCode = {0}, KeyData = {1} \n{2}", KeyCode, KeyData, e.StackTrace));
        return result;
      }
    }

    #region GetKeyFilterAction
    /// <summary>
    /// Copies obdelixKeyEvent into the unmanaged buffer and asks the form, through a synchronous
    /// SendMessage, which filter action to apply; the reply is cast to OBDELIXKeyFilterAction.
    /// </summary>
    protected OBDELIXKeyFilterAction GetKeyFilterAction() {
      Marshal.StructureToPtr(this.obdelixKeyEvent, this.ObdelixKeyEventPtr, false);
      int res = (int)WindowsAPI.SendMessage(this.FormHandle, (int)SubclassMessages.msgObdelixCommand, (IntPtr)AddinAction.OBDELIXHook.actGetKeyFilterAction, this.ObdelixKeyEventPtr);
      try {
        return (OBDELIXKeyFilterAction)res;
      } catch {
        return OBDELIXKeyFilterAction.SendToObdelixForm;//по умолчанию
      }
    }
    #endregion GetKeyFilterAction


    /// <summary>
    /// The default hook procedure forwards every call down the chain; derived classes override it
    /// to inspect keystrokes.
    /// </summary>
    protected virtual int CallbackFunction(int code, IntPtr wParam, IntPtr lParam) {
      return WindowsAPI.CallNextHookEx(this.HookHandle, code, wParam, lParam);
    }
  }

}
