/*
 * Holds one process-wide set of hooks that ObdelixAppWindow.WndProc calls on destroy, show, hide
 * and position-change events. Most hooks are empty virtual methods; WM_DESTROY sends a notice to
 * the owner's receiver window.
 */
namespace ObroVik.Extensions
{
    using System;

    internal class ObdelixAppWindowBehaviour : IDisposable
    {
        #region statics

        private static ObdelixAppWindowBehaviour singleton = null;

        /// <summary>
        /// Can be set only while empty; a second assignment throws until DisposeSingleton clears
        /// it.
        /// </summary>
        public static ObdelixAppWindowBehaviour Singleton
        {
            get { return singleton; }
            set
            {
                if (singleton != null)
                {
                    throw new Exception("The ObdelixAppWindowBehaviour singleton already exists.");
                }
                singleton = value;
            }
        }

        /// <summary>
        /// Disposes and clears the singleton so a new one can be assigned.
        /// </summary>
        public static void DisposeSingleton()
        {
            if (singleton != null)
            {
                singleton.Dispose();
                singleton = null;
            }
        }

        /// <summary>
        /// Sends msgHideAllRegionForms to the window, then runs the msgExists check and logs a
        /// warning when it returns true.
        /// </summary>
        internal static void HideAllFormsInAllAddins(IntPtr WindowHandle)
        {
            Log.AddMessage("HideAllFormsInAllAddins");
            if (WindowHandle != IntPtr.Zero)
            {
                SubclassMessages.msgHideAllRegionForms.
                    SendMessage(WindowHandle, IntPtr.Zero, IntPtr.Zero);
                if (SubclassMessages.msgExists.
                        CheckOBDELIXMessageResult(WindowHandle, IntPtr.Zero, IntPtr.Zero))
                {
                    Log.AddWarning("CheckOBDELIXMessageResult Error");
                }
            }
        }

        #endregion

        public virtual void WM_PARENTNOTIFY_DESTROY(IntPtr hwnd, int uMsg, IntPtr wParam, IntPtr lParam, ObdelixAppWindow appWindow)
        {
            // empty
        }

        public virtual void WM_SHOWWINDOW_HIDE(IntPtr hwnd, int uMsg, IntPtr wParam, IntPtr lParam, ObdelixAppWindow appWindow)
        {
            // empty
        }

        public virtual void WM_SHOWWINDOW_SHOW(IntPtr hwnd, int uMsg, IntPtr wParam, IntPtr lParam, ObdelixAppWindow appWindow)
        {
            Log.AddMessage(string.Format("ObdelixAppWindowBehaviour.WM_SHOWWINDOW_SHOW {0:X}",
                    (int)hwnd));
        }

        public virtual void WM_DESTROY(IntPtr hwnd, int uMsg, IntPtr wParam, IntPtr lParam, ObdelixAppWindow appWindow)
        {
            // Sends msgObdelixDestroyEmbededWindow to the receiver with the host handle as wParam
            // and the window handle as lParam; needs a non-null Owner.
            AppWindowProperty curProp = appWindow.Owner.fAppWindowProperty;
            WindowsAPI.SendMessage(curProp.ReceiverHandle,
                    (int)SubclassMessages.msgObdelixDestroyEmbededWindow,
                    curProp.HostHandle,
                    curProp.WindowHandle);
        }

        public virtual void SHOW_WHEN_WINDOWPOSCHANGING(ObdelixAppWindow appWindow)
        {
            // empty
        }

        public virtual void HIDE_WHEN_WINDOWPOSCHANGING(ObdelixAppWindow appWindow)
        {
            // empty
        }

        #region IDisposable Members

        /// <summary>
        /// Nothing to release here; DisposeSingleton calls it before clearing the singleton.
        /// </summary>
        public virtual void Dispose()
        {
            //empty
        }

        #endregion
    }
}
