/*
 * Filters keyboard hook notifications for a host window. Each HC_ACTION key is classified from the
 * inherited AuditKeys state: whether Alt, Shift or Ctrl is held, and whether the key is a function
 * key, Delete or Insert. The key is then forwarded to the parent's LoseFocusHandle, handed to
 * PreProcessCustomKey or ProcessKeyAction, or passed through. The parent ADXOEHook's
 * LoseFocusHandle, HookAlreadyExists and MenuActive are read on each call, and lockMessage decides
 * whether the key is swallowed.
 */
using System;
using System.Diagnostics;
using System.Windows.Forms;

namespace ObroVik.Extensions
{
    /// <summary>
    /// Hook клавиатуры
    /// </summary>
    internal class ADXOEKeyboardHook : OBDELIXKeyboardHook
    {
        /// <summary>
        /// Родительский хук
        /// </summary>
        private ADXOEHook fParent = null;

        /// <summary>
        /// Клавиши, которые необходимо предоставить окну
        /// </summary>
        internal Keys[] ShortCutHost = new Keys[]{Keys.Left, Keys.Right, Keys.Up, Keys.Down};


        /// <summary>
        /// Нажатая клавиша
        /// </summary>
        private Keys	LastKeyPressed		=	Keys.None;
        
        /// <summary>
        /// Конструктор ADXOEKeyboardHook
        /// </summary>
        /// <param name="ObdelixHostHandle">Родительский хендл</param>
        public ADXOEKeyboardHook(IntPtr ObdelixHostHandle, ADXOEHook parent)
        {
            // The parent is kept so the callback can read its LoseFocusHandle, HookAlreadyExists
            // and MenuActive on every key.
            HostHandle	=	ObdelixHostHandle;
            fParent		=	parent;
        }

        public override void Dispose()
        {
            base.Dispose();
        }

        protected override int CallbackFunction(int code, IntPtr wParam, IntPtr lParam)
        {
            try
            {
                // Reset on each call so a swallow decision made for the previous key does not
                // carry over to this one.
                lockMessage = false;
                // Only HC_ACTION notifications carry a key to inspect; any other code skips
                // straight to passing the call along unchanged.
                if (code == (int)HookContants.HC_ACTION)
                {
                    // wParam holds the virtual-key code, so a cast gives the Keys value; for
                    // example 0x70 becomes Keys.F1.
                    Keys		Key						=	(Keys)wParam.ToInt32();

                    if (AuditKeys[Key].State == AuditKeyState.csPressed) LastKeyPressed = Key; 
                    
                    // A modifier counts only when it is held and is not itself the key being
                    // reported, so pressing Alt alone leaves lMenuKey false.
                    bool		lMenuKey				=	AuditKeys[Keys.Menu].State == AuditKeyState.csPressed &&
                        !(Key == Keys.Menu);
                    bool		lShiftKey				=	AuditKeys[Keys.ShiftKey].State == AuditKeyState.csPressed &&
                        !(Key == Keys.ShiftKey);
                    bool		lCtrlKey				=	AuditKeys[Keys.ControlKey].State == AuditKeyState.csPressed &&
                        !(Key == Keys.ControlKey);			
                    // Keys.F1 to Keys.F24 are contiguous values, so this range test covers all 24
                    // function keys.
                    bool		lFunctionKey			=	(
                        ((Key >= Keys.F1) && (Key <= Keys.F24)) ||
                        (Key == Keys.Delete) ||
                        (Key == Keys.Insert)
                        );
                    bool		lNeedCheck				=	lMenuKey || lShiftKey || lCtrlKey || (lFunctionKey);

                    // The Alt key itself is forwarded to LoseFocusHandle and swallowed before any
                    // other check runs.
                    if (Key == Keys.Menu)
                    {
                            SendKeyToHandle(fParent.LoseFocusHandle, wParam.ToInt32(), unchecked((int)lParam.ToInt64()));
                            lockMessage	=	true;
                    }
                    else
                    {
                        if (lNeedCheck)
                        {
                            lockMessage		=	PreProcessCustomKey(wParam.ToInt32(), unchecked((int)lParam.ToInt64()), lMenuKey);
                            // An unclaimed key is also copied to LoseFocusHandle when the parent
                            // reports no existing hook. It is still not swallowed, so the branches
                            // below run as well.
                            if (!lockMessage && !fParent.HookAlreadyExists)		SendKeyToHandle(fParent.LoseFocusHandle, wParam.ToInt32(), unchecked((int)lParam.ToInt64()));
                        }
                    
                        if (!lockMessage)
                        {	
                            // While the parent reports MenuActive, every key not yet swallowed
                            // goes to LoseFocusHandle and is swallowed.
                            if (fParent.MenuActive)
                            {
                                SendKeyToHandle(fParent.LoseFocusHandle, wParam.ToInt32(), unchecked((int)lParam.ToInt64()));
                                lockMessage	=	true;
                            }
                            else
                            {
                                // When focus is in a web browser window, Tab and Escape take the
                                // custom path and other keys go to ProcessKeyAction. Elsewhere
                                // only Tab takes the custom path.
                                if (Utils.IsWebBrowser(WindowsAPI.GetFocus()))
                                {
                                    if ((Key == Keys.Tab) || (Key == Keys.Escape))
                                        lockMessage		=	PreProcessCustomKey(wParam.ToInt32(), unchecked((int)lParam.ToInt64()), lMenuKey);
                                    else
                                        lockMessage		=	ProcessKeyAction(wParam.ToInt32(), unchecked((int)lParam.ToInt64()));
                                }
                                else
                                {
                                    if (Key == Keys.Tab)
                                        lockMessage		=	PreProcessCustomKey(wParam.ToInt32(), unchecked((int)lParam.ToInt64()), lMenuKey);
                                    else
                                        lockMessage		=	ProcessKeyAction(wParam.ToInt32(), unchecked((int)lParam.ToInt64()));
                                }
                            }
                        }
                    }
                }
                if (lockMessage)
                {
                    // A swallowed key is still reported down the chain, but with zeroed
                    // parameters, and returning 1 keeps it from reaching the target window.
                    WindowsAPI.CallNextHookEx(HookHandle, code, IntPtr.Zero, IntPtr.Zero);
                    return 1;
                }
                else	
                    return WindowsAPI.CallNextHookEx(HookHandle, code, wParam, lParam);
            }
            catch(Exception e)
            {
                // Exceptions are logged with the raw hook arguments, and the callback returns 0
                // without calling the next hook.
                Log.AddException(e.Message, String.Format("ADXOEKeyboardHook.CallbackFunction code = {0}, wParam = {1},  lParam = {2} \n{3}", code, wParam, lParam, e.StackTrace));
                return 0;                
            }
        }

    }
}
