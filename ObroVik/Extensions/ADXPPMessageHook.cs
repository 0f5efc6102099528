/*
 * Watches WM_SETFOCUS and WM_KILLFOCUS to keep the parent ADXPPHook's ActiveFormHandle set to the
 * form owning the focused window. It is zero when Utils.IsObdelixFormHandle does not recognise
 * that window. For the v2007 and v2010 host versions it also tracks focus entering or leaving a
 * NetUIHWND window whose parent is a NUIPane. Entering sets MenuActive and remembers the window
 * focus came from in LastFocus. Leaving clears MenuActive and refocuses LastFocus when it belongs
 * to a recognised form. Every message is passed on to the next hook.
 */
using System;
using System.Runtime.InteropServices;

namespace ObroVik.Extensions
{
    /// <summary>
    /// Hook сообщений
    /// </summary>
    internal class ADXPPMessageHook : OBDELIXMessageHook
    {
        #region Поля и Константы

        /// <summary>
        /// Родительский хук
        /// </summary>
        private ADXPPHook fParent;

        /// <summary>
        /// Хендл хоста
        /// </summary>
        protected IntPtr	HostHandle			=	IntPtr.Zero;

        /// <summary>
        /// Активный контрол
        /// </summary>
        protected IntPtr	ActiveControl		=	IntPtr.Zero;

        /// <summary>
        /// Сфокусированный контрол
        /// </summary>
        protected IntPtr	ActiveFocus			=	IntPtr.Zero;

        /// <summary>
        /// Хендл активной формы
        /// </summary>
        protected IntPtr	FormHandle			=	IntPtr.Zero;

        /// <summary>
        /// Кэш для обработки перевода фокуса для 2007 и 2010
        /// </summary>
        protected IntPtr	LastFocus			=	IntPtr.Zero;

        /// <summary>
        /// Структура для хранения параметров ветви
        /// </summary>
        private WindowsAPI.CWPSTRUCT	msg		=	new WindowsAPI.CWPSTRUCT();
        #endregion

        #region Конструктор
        public ADXPPMessageHook(ADXPPHook parent)
        {
            fParent	=	parent;
        }

        #endregion

        #region Support routines

        protected override int CallbackFunction(int code, IntPtr wParam, IntPtr lParam)
        {
            try
            {
                // Out argument for IsObdelixFormHandle; it receives the owning form handle when
                // the check succeeds.
                IntPtr			lcurrentForm	=	System.IntPtr.Zero;
                // если входной параметр code = HC_ACTION,
                if (code == (int)HookContants.HC_ACTION)
                {
                    //в процедуру lParam передается указатель на структуру CWPSTRUCT
                    msg	=	(WindowsAPI.CWPSTRUCT)Marshal.PtrToStructure(lParam, typeof(WindowsAPI.CWPSTRUCT));

                    switch (msg.message)
                    {
                        case (int)WindowsMessages.WM_SETFOCUS:
                            // For WM_SETFOCUS, msg.hWnd is the window receiving focus.
                            ActiveFocus	=	msg.hWnd;
                            if	(!Utils.IsObdelixFormHandle(ActiveFocus, ref lcurrentForm))
                                fParent.ActiveFormHandle	=	IntPtr.Zero;
                            else
                                fParent.ActiveFormHandle	=	lcurrentForm;
                            break;
                        case (int)WindowsMessages.WM_KILLFOCUS:
                            // For WM_KILLFOCUS, msg.hWnd is the window losing focus, and
                            // msg.wParam is the window gaining it, or zero.
                            if ((fParent.HostVersion == OBDELIXHostVersion.v2007) || (fParent.HostVersion == OBDELIXHostVersion.v2010))
                            {
                                string lClassName	=	WindowsAPI.GetClassName(msg.hWnd) ;
                                // Focus leaving a NetUIHWND under a NUIPane ends the menu state
                                // and returns focus to the window remembered when it was entered.
                                if (lClassName == "NetUIHWND")
                                {
                                    lClassName	=	WindowsAPI.GetClassName(WindowsAPI.GetParent(msg.hWnd));
                                    if (lClassName == "NUIPane")
                                    {
                                        fParent.MenuActive	=	false;
                                        if	(Utils.IsObdelixFormHandle(LastFocus, ref lcurrentForm))
                                            WindowsAPI.SetFocus(LastFocus);
                                    }
                                }
                                else
                                {
                                    // Otherwise, checks whether focus is moving into such a
                                    // window, and if so remembers the window it is coming from.
                                    lClassName	=	WindowsAPI.GetClassName(msg.wParam) ;
                                    if (lClassName == "NetUIHWND")
                                    {
                                        lClassName	=	WindowsAPI.GetClassName(WindowsAPI.GetParent(msg.wParam));
                                        if (lClassName == "NUIPane")
                                        {
                                            fParent.MenuActive	=	true;
                                            LastFocus	=	msg.hWnd;
                                        }
                                    }
                                }
                            }					
                            // In every host version, the form handle follows the window gaining
                            // focus. Focus moving outside a recognised form therefore clears it.
                            if	(!Utils.IsObdelixFormHandle(msg.wParam, ref lcurrentForm))	
                                fParent.ActiveFormHandle	=	IntPtr.Zero;
                            else
                                fParent.ActiveFormHandle	=	lcurrentForm;
                            break;
                    }    // switch
                }
                // The message is always passed on; this hook never blocks anything.
                return WindowsAPI.CallNextHookEx((int)HookHandle, code, wParam, lParam);
            }
            catch(Exception e)
            {
                // Exceptions are logged with the hook arguments, and 0 is returned without calling
                // the next hook.
                Log.AddException(e.Message, String.Format("ADXPPMessageHook.CallbackFunction code = {0}, wParam = {1},  lParam = {2} \n{3}", code, wParam, lParam, e.StackTrace));
                return 0;
            }
        }

        #endregion
    }
}
