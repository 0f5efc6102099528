/*
 * Declares plain data structs for key state and for the window and form parameters that the
 * window-integration code passes around. They hold no logic.
 */
using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Collections.Generic;

namespace ObroVik.Extensions
{
    #region Structures
    /// <summary>
    /// State takes the AuditKeyState codes, csPressed or csReleased. A value left unassigned is 0,
    /// which matches neither code.
    /// </summary>
    internal struct OBDELIXKeyInfo 
    {
        public bool Alt;
        public bool Control;
        public bool Shift;
        public Keys KeyCode;
        public int KeyValue;
        public AuditKeyState State;
    }

	internal struct AuditKey
	{
		internal bool EnableAction;
		internal AuditKeyState State;
	}
	#endregion

    #region Structures

    internal struct OBDELIXAuditWindowParam
    {
        public ObdelixItemType itemType;
        public IntPtr Handle;
        public IntPtr HostHandle;
        public bool Visible;
    }

    internal struct ObdelixFormParam
    {
        /// <summary>
        /// Caption is marshalled as an inline buffer of 60 characters. A longer string is cut, and
        /// the terminating null takes one of the 60 slots.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 60)]
        public string Caption;
        public IntPtr FormHandle;
        public IntPtr AppHandle;
        public IntPtr NewWindowProc;
        public IntPtr OldWindowProc;
        public OBDELIXWindowLayout Layout;
        public int ItemType;
        public IntPtr List;
        public int Count;
        public WindowsAPI.WINDOWPOS MainPos;
    }
	#endregion
}
