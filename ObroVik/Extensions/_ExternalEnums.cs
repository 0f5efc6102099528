/*
 * Declares internal enums, a window-message interface and delegate types shared by the
 * window-integration code. None of these carries behaviour of its own; the code that implements
 * the interface or supplies the delegates decides what happens.
 */
using System;
using System.Runtime.InteropServices;

namespace ObroVik.Extensions
{
    #region Enums
    [ComVisible(false)]
    internal enum OBDELIXInternalRegionBorderStyle
    {
        None = 0,
        FixedSingle = 1
    }

    /// <summary>
    /// Receives window messages as a handle, a message id and two pointer-sized parameters, the
    /// same shape as a Win32 window procedure. The WM_SETREDRAW pair each take the window they act
    /// on.
    /// </summary>
    internal interface IProcessHookEvent
    {
        void ProcessHookEvent(IntPtr hWnd, int Message, IntPtr wParam, IntPtr lParam);
        bool StopWatch { get; set; }
        IntPtr HostHandle { get; }
        IntPtr WindowHandle { get; }
        bool WatchEngineIsHook { get; set; }

        void START_WM_SETREDRAW(IntPtr window);
        void END_WM_SETREDRAW(IntPtr window);
    }

	/// <summary>
	/// Unknown is 0, so a field of this type that is never assigned reads as Unknown.
	/// </summary>
	internal enum OBDELIXIntRegionType
	{
		Unknown = 0,
		Supergrid = 1,
		TaskView = 2,
		ReadingPane = 3,
		NavigationPane = 4,
		TodoBar = 5,
		Notes = 6,
		Journal = 7,
		WebView = 8
	}
    #endregion

    #region Types
    /// <summary>
    /// The CTP delegates return an int status, take COM objects typed as object, and pass any
    /// parameter block as a raw pointer.
    /// </summary>
    internal delegate int IntAddCTPProc(object CTPFactory, object CTPParentWindow, IntPtr PCTPParam);
    internal delegate int IntDeleteCTPProc(int position, object CTPParentWindow);
	internal delegate int AppWindowMessageHandler(int uMsg, IntPtr wParam, IntPtr lParam);
	internal delegate bool CustomCheckHandle(IntPtr Handle);
    internal delegate int IntUpdateCTPProc(object CTPParentWindow, IntPtr PCTPParam);
    internal delegate void IntUpdateOLExplorerParamProc(IntPtr ARegionHandle, WindowsAPI.WINDOWPOS AWindowPos);
    internal delegate void ObdelixXLCellEventHandler();
    #endregion

}
