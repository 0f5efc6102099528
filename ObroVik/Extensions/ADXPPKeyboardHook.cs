/*
 * Keyboard hook callback that, for each HC_ACTION key, decides from AuditKeys state whether to
 * offer the key to PreProcessCustomKey, and swallows it when that call returns true. Keys are
 * offered when a modifier, function key, Delete, Insert or an Alt-only letter or digit is involved
 * and an active form handle is known. Tab is offered in any case. The form handle is fetched
 * lazily from the parent ADXPPHook, whose message hook keeps it current.
 */
using System;
using System.Diagnostics;
using System.Windows.Forms;

namespace ObroVik.Extensions
{
    /// <summary>
    /// Hook клавиатуры
    /// </summary>
    internal class ADXPPKeyboardHook : OBDELIXKeyboardHook
    {

        protected override IntPtr	FormHandle
        {
            get
            {
                // A cached non-zero handle is returned as is. When the cache is zero, the parent's
                // ActiveFormHandle is fetched and cached, so a zero from the parent is fetched
                // again on the next read.
                if (fFormHandle != IntPtr.Zero) return fFormHandle;
                else
                {
                    fFormHandle = fParent.ActiveFormHandle;
                    return fFormHandle;
                }
            }
            set
            {
                fFormHandle = value;
            }
        }

        /// <summary>
        /// Родительский хук
        /// </summary>
        private ADXPPHook fParent = null;

        /// <summary>
        /// Конструктор ADXPPKeyboardHook
        /// </summary>
        /// <param name="parent">Родительский хук</param>
        public ADXPPKeyboardHook(ADXPPHook parent)
        {
            fParent = parent;
        }

        public override void Dispose()
        {
            base.Dispose();
        }

        protected override int CallbackFunction(int code, IntPtr wParam, IntPtr lParam)
        {
            try
            {
                lockMessage = false;
                if (code == (int)HookContants.HC_ACTION)
                {
                    Keys		Key				=	(Keys)wParam.ToInt32();
                    bool		lMenuKey		=	AuditKeys[Keys.Menu].State == AuditKeyState.csPressed &&
                        !(Key == Keys.Menu);
                    bool		lShiftKey		=	AuditKeys[Keys.ShiftKey].State == AuditKeyState.csPressed &&
                        !(Key == Keys.ShiftKey);
                    bool		lCtrlKey		=	AuditKeys[Keys.ControlKey].State == AuditKeyState.csPressed &&
                        !(Key == Keys.ControlKey);
                    // True when Alt is held with neither Shift nor Ctrl.
                    bool		lAltOnly	=	lMenuKey && !lShiftKey && !lCtrlKey;			
                    bool		lFunctionKey	=	(
                        ((Key >= Keys.F1) && (Key <= Keys.F24)) ||
                        (Key == Keys.Delete) ||
                        (Key == Keys.Insert)
                        );
                    bool		lNeedCheck		=	lMenuKey || lShiftKey || lCtrlKey || (lFunctionKey);

                    // Keys.D0 (0x30) to Keys.Z (0x5A) spans the digits, the letters and the
                    // undefined codes between them. For example Alt+F (0x46) counts, but
                    // Ctrl+Alt+F does not.
                    bool		lAltLetter		=	((int)Key >= (int)Keys.D0) && ((int)Key <= (int)Keys.Z) &&
                        lAltOnly;

                    // With no form handle, modifier and function keys pass through untouched.
                    if ((lNeedCheck || lAltLetter) && (FormHandle != IntPtr.Zero) )
                    {
                        lockMessage = PreProcessCustomKey(wParam.ToInt32(), unchecked((int)lParam.ToInt64()), lMenuKey);
                    }
                    if (!lockMessage)
                    {
                        // Tab gets its own PreProcessCustomKey call whenever it is not yet
                        // swallowed, even with no form handle. So Shift+Tab with a form handle can
                        // be offered twice.
                        if (Key == Keys.Tab)
                        {
                            lockMessage		=	PreProcessCustomKey(wParam.ToInt32(), unchecked((int)lParam.ToInt64()), lMenuKey);							
                        }
                    }
                }
                if (lockMessage)
                {
                    // A swallowed key is passed on with zeroed parameters, and returning 1 blocks
                    // it.
                    WindowsAPI.CallNextHookEx(HookHandle, code, IntPtr.Zero, IntPtr.Zero);
                    return 1;
                }
                else	
                    return WindowsAPI.CallNextHookEx(HookHandle, code, wParam, lParam);
            }
            catch(Exception e)
            {
                // Exceptions are logged with the hook arguments, and the callback returns 0
                // without calling the next hook.
                Log.AddException(e.Message, String.Format("ADXPPKeyboardHook.CallbackFunction code = {0}, wParam = {1},  lParam = {2} \n{3}", code, wParam, lParam, e.StackTrace));
                return 0;                
            }
        }

    }
}
