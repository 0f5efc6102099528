/*
 * Declares the enums and plain structs that describe window layouts, item kinds, host versions,
 * theme colours, task pane options and parameter blocks exchanged with native code. Some enums are
 * bit masks whose members can be combined, while others hold fixed codes. The structs with an
 * explicit StructLayout are laid out for marshalling, and the rest are plain containers of fields.
 * No type here has methods, so all behaviour lives in the code that fills and reads them.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Runtime.InteropServices;

namespace ObroVik.Extensions
{
    #region Enums
	[ComVisible(false)]
	internal enum OBDELIXWindowLayout
	{
        Left = 0x0001,
        Right = 0x0002,
        Top = 0x0004,
        Bottom = 0x0008,
        Client = 0x0010,

        DockLeft = 0x0100,
        DockRight = 0x0200,
        DockTop = 0x0400,
        DockBottom = 0x0800
	}

    /// <summary>
    /// As a Flags enum, LockRegionState and AvailableRegionState can be set together as 3; Unknown,
    /// 0, means neither is set.
    /// </summary>
    [Flags]
    internal enum EventOptions
    {
        Unknown = 0,
        LockRegionState = 1,
        AvailableRegionState = 2
    }

    /// <summary>
    /// The two actions use separate nibbles, 0x03 and 0x30, so their bit patterns never overlap.
    /// </summary>
    internal enum OBDELIXKeyFilterAction
    {
        SendToHostApplication = 0x0003,
		SendToObdelixForm = 0x0030
    }

    /// <summary>
    /// Codes run 11, 22 and so on to 99, then continue at 111, 122, 133, 144 and 155. C# does not
    /// reject duplicate enum values, so a new command needs a number not already used here.
    /// </summary>
    internal enum ObdelixCommand
    {
		obdelixUnknown = 0,
		obdelixEmulateTab = 11,
		obdelixEmulateKey = 22,
        obdelixShortCut = 33,
        obdelixSetFocus = 44,
        obdelixFormLeave = 55,
        obdelixKeyFilter = 66,
        obdelixCreateWindowParam = 77,
        obdelixAuditWindowParam = 88,
        obdelixMenuActive = 99,
        obdelixFormFocused = 111,
		obdelixPostMessageCmd = 122,
		obdelixHideForm = 133,
		obdelixFormActivate = 144,
		obdelixSetChildMode = 155
    }

    /// <summary>
    /// Values are fixed at 0 to 3. ADXCTPParams stores this enum, so the numbers are what native
    /// code sees once the struct is marshalled.
    /// </summary>
    internal enum ObdelixDockPosition
    {
        dockLeft = 0,
        dockTop = 1,
        dockRight = 2,
        dockBottom = 3
    }

    internal enum ObdelixGradientDirection
    {
        gdNormal,
        gdInverse
    }

	internal enum ObdelixGradientStyle
	{
		gtCornerTopLeft,
		gtCornerTopRight,
		gtCornerBottomRight,
		gtCornerBottomLeft,
		gtDiagonalRising,
		gtDiagonalFalling,
        gtEllipse,
        gtPyramid,
        gtVerticalToCenter,
        gtHorizontalToCenter,
        gtLeftToRight,
        gtTopToBottom
	}

    /// <summary>
    /// ssUnknown is 0, so it is what an uninitialised ObdelixRegionParam.State holds.
    /// </summary>
    internal enum ObdelixInternalRegionState
    {
        ssUnknown = 0,
        ssNormal = 1,
        ssHidden = 2,
        ssMinimized = 3,
    }

    /// <summary>
    /// Values are neither in declaration order nor contiguous. For example, 28 sits among the
    /// inspector members, OlDefaultInspector is 100 and OfficeTaskPane is 110, so a range check on
    /// the numbers does not pick out one group of members. Every member has a distinct value.
    /// </summary>
    internal enum ObdelixItemType
    {
        OlUnknown = 0,
        OlFolderList = 1,
        OlOutlookBar = 2,
        OlNavigationPane = 3,
        OlMail = 4,				//MailItem
        OlAppointment = 5,		//AppointmentItem
        OlContact = 6,		//ContactItem
        OlJournal = 7,			//JournalItem
        OlNote = 8,			//NoteItem
        OlTask = 9,			//TaskItem
        OlReadingPane = 10,
        OlTodoBar = 11,
        OlMailInspector = 12,
        OlDefaultInspector = 100,
        OlWordMailInspector = 13,	//MailInspector
		OlEnvelopeCommandBarForWordInspectorPreviwControl = 28,
        OlAppointmentInspector = 14,	//AppointmentInspector
        OlTaskInspector = 15,			//TaskInspector
        OlContactInspector = 16,	//ContactInspector
        OlDistributionListInspector = 33,
        OlJournalInspector = 17,		//JournalInspector
        OlWebViewPane = 18,
		OlReportInspector = 19,
		OlMeetingInspector = 32,
		OlSharingInspector = 34,
		OlMobileInspector = 35,
        Ol10651066 = 10651066,
        Ol1067 = 1067,
        XLMain = 20,
        XLSheet  = 21,
        OeMail = 22,
        OeContacts = 23,
        OeFolderList = 24,
        OePreviewPane = 25,
        OeMessageView = 26,
        OeMailInspector = 27,
        OeOutlookBar = 30,
        WDMain = 40,
        WDDocument = 41,
        PPMain = 50,
		PPDocument = 51,
		OfficeTaskPane = 110
    }

    internal enum ObdelixPaneLayout
    {
        plVertical = 0,
        plHorizontal = 1
    }

    [ComVisible(false)]
    internal enum ObdelixSplitMotion
    {
        dragging,
        traverse
    }

    /// <summary>
    /// Button bits start at 0x100, so pbBack | pbClose is 0x1200. pbNone is 0 and means no button.
    /// </summary>
    [Flags]
	internal enum ObdelixPaneButton
	{
		pbNone,
        pbDots = 0x100,
        pbBack = 0x200,
        pbNext = 0x400,
        pbMenu = 0x800,
		pbClose = 0x1000
	}

    /// <summary>
    /// Unlike ObdelixPaneButton, these are sequential values 0 to 6 and cannot be combined. None is
    /// last, so default(ObdelixTaskPaneButton) is Next, not None.
    /// </summary>
    internal enum ObdelixTaskPaneButton
    {
        Next,
        Back,
        Menu,
        Close,
        Minimize,
        Dots,
        None
    }

    /// <summary>
    /// Holds 0 to 3 in the same order as the first four ObdelixTaskPaneButton members, so a cast
    /// between the two keeps the name for those four.
    /// </summary>
    internal enum ButtonImageIndex
    {
        btnNext = 0,
        btnBack = 1,
        btnMenu = 2,
        btnClose = 3
    }

	[ComVisible(false)]
	internal enum OBDELIXHostVersion
	{
		vUnknown = 0,
		v2000 = 9,
		v2002 = 10,
		v2003 = 11,
		v2007 = 12,
        v2010 = 14,
		vOE6 = 106,
		vOEVista = 107
	}

	[ComVisible(false)]
	internal enum OBDELIXPowerPointVersion
	{
		vUnknown = 0,
		v2000 = 9,
		v2002 = 10,
		v2003 = 11,
		v2007 = 12,
        v2010 = 14
	}

	[ComVisible(false)]
	internal enum OBDELIXExcelVersion
	{
		vUnknown = 0,
		v2000 = 9,
		v2002 = 10,
		v2003 = 11,
		v2007 = 12,
        v2010 = 14
	}

	[ComVisible(false)]
	internal enum OBDELIXWordVersion
	{
		vUnknown = 0,
		v2000 = 9,
		v2002 = 10,
		v2003 = 11,
		v2007 = 12,
        v2010 = 14
	}

    internal enum ObdelixTaskPaneButtonState
    {
        isUp,
        isFocused,
        isPressed,
        isDisabled
    }

    /// <summary>
    /// Backed by uint, with single bits from 0x2000 upward, so options can be OR-ed after a cast
    /// even though the enum has no Flags attribute.
    /// </summary>
    internal enum ObdelixTaskPaneOption : uint
    {
        toNone = 0x0000,
        toShowBorder = 0x2000,
        toDraw2007 = 0x4000,
        toNoPictureFrame = 0x8000
    }

	internal enum ObdelixTaskPanePreset
	{
		tpsDefault = 0,
		tpsXP = 1
	}

    /// <summary>
    /// Pressed and released use disjoint nibbles, 0x0F and 0xF0.
    /// </summary>
    internal enum AuditKeyState
    {
		csPressed = 0x000F,
		csReleased = 0x00F0
    }

    /// <summary>
    /// The low three bits hold the visibility conditions and 0x08 to 0x40 the dock sides. For
    /// example, WindowMustVisible | DockLeft is 0x12, and Default (0) sets no bit.
    /// </summary>
    [Flags]
    internal enum FindWindowCondition
    {
        Default = 0x00,
        AnyVisibleState = 0x01,
        WindowMustVisible = 0x02,
        WindowMustVisibleAndMorePixel = 0x04,
        DockRight = 0x08,
        DockLeft = 0x10,
        DockTop = 0x20,
        DockBottom = 0x40
    }

    /// <summary>
    /// Backed by byte, the same type as ADXCTPParams.pType, so a value fits there with a plain
    /// cast.
    /// </summary>
    internal enum ADXCTPUpdateParamType : byte
    {
        None = 0,
        UpdateSize = 1,
        SetSize = 2,
        SetSplitter = 3
    }

	internal enum AppNegotiateFunctionCode
	{
		Unknown = 0,
		AddCustomWindowToTop = 1,
		ReplacePrevWindow = 2,
		ReplaceNextWindow = 3,
		GetReservedRect = 4,
		PlaceWindowAdjacentToRect = 5,
		RecalcPaneLayout = 6,
		GetFullClientArea = 7
	}

	/// <summary>
	/// All is 1 + 2 + 4 + 8 + 16 = 31, with every side bit and Client set.
	/// </summary>
	[Flags]
	internal enum DragWindowLayouts
	{
		Unknown = 0,
		Left = 1,
		Right = 2,
		Top = 4,
		Bottom = 8,
		Client = 16,
		All = 1 + 2 + 4 + 8 + 16
	}

	internal enum Transaction
	{
		ANY = 0,
		RefreshInspectorTab = 1,
		HookTransaction = 2
	}

    internal enum DrawMode
    {
        drwThemed,
        drwSimple
    }

    [ComVisible(false)]
    internal enum OBDELIXOrdersLayout
    {
        olVTotal = 0x0A,
        olHTotal = 0x0B
    }

	/// <summary>
	/// Unknown is -1 rather than 0, so default(ThemeColorIndex) is Classic, not Unknown. Aero (20)
	/// falls between the 2007 group (10 to 12) and the 2010 group (23 to 25).
	/// </summary>
	internal enum ThemeColorIndex
	{
		Unknown = -1,
		Classic = 0,
		Luna_Blue = 1,
		Luna_Olive = 2,
		Luna_Silver = 3,
		Royale = 4,
		Office2007_Blue = 10,
		Office2007_Silver = 11,
		Office2007_Black = 12,
        Office2010_Blue = 23,
        Office2010_Silver = 24,
        Office2010_Black = 25,
		Aero = 20
	}
    #endregion

    #region Structures

    internal struct ObdelixDragItemParams
    {
        public DragWindowLayouts DragLayout;
        public ObdelixItemType ItemType;
        public bool Disabled;
        public IntPtr ItemHandle;
		public IntPtr Reserved;
    }

    internal struct ObdelixContainerForm
    {
        public ObdelixFormParam Param;
        public object Glyph;
    }

	/// <summary>
	/// Holds the two pointer-sized parameters of a window message.
	/// </summary>
	internal struct ObdelixMessageCluster
	{
		public IntPtr wParam;
		public IntPtr lParam;
	}

	internal struct ObdelixDragOverMinimizedParams
	{
		internal int KeyState;
		internal WindowsAPI.POINT pt;	
		internal IntPtr DataObject;
		internal int Effect;
		internal bool Expand;
	}

	internal struct ObdelixDragItemListHeader
	{
		public IntPtr ListItems;
		public int Count;
		public bool Allowed;
	}

	internal struct ButtonColor
	{
		public Color Border;
        public Color BorderShadow;
		public Color Background;
		public Color FocusedBegin;
		public Color FocusedEnd;
		public Color SelectedBegin;
		public Color SelectedEnd;
        public Color PaneBegin;
        public Color PaneEnd;
	}

	internal struct MenuColor
	{
		public Color Background;
		public Color ItemBackground;
		public Color ItemIconArea;
		public Color ItemBorder;
		public Color ItemSelected;
	}

	internal struct TaskItemColor
	{
		public Color Background;
		public Color Selected;
		public Color Pressed;
		public Color Border;
	}

	internal struct WindowColor
	{
		public Color Border;
		public Color Background;
		public Color Shadow;
		public Color Caption;
	}

	internal struct ObdelixDragLayoutParams
	{
		internal ObdelixItemType ItemType;
		internal OBDELIXWindowLayout Layout;
		internal bool Disabled;
		internal int LayoutSize;
		internal IntPtr AppHandle;
	}

	internal struct ObdelixRegionParam
	{
		public int Size;
		public ObdelixInternalRegionState State;
	}

	/// <summary>
	/// Sequential layout with 4-byte packing means field order and types fix the native layout.
	/// Reordering or retyping a field changes what the native side reads.
	/// </summary>
	[StructLayout(LayoutKind.Sequential, Pack = 4)]
	internal struct AppWindowControllerParam
	{
		internal WindowsAPI.RECT FullClientAreaRect;
		internal WindowsAPI.RECT PreviewAreaRect;
		internal IntPtr PrevHandle;
		internal IntPtr NextHandle;
	}

	/// <summary>
	/// A struct without StructLayout still gets sequential layout by default. The bool fields
	/// marshal as 4-byte Win32 BOOL values unless told otherwise.
	/// </summary>
	internal struct AppWindowProperty
	{
		public IntPtr EmulateWindowHandle;
		public IntPtr WindowHandle;
		public int Offset;
		public int VisibleState;
		public IntPtr HostHandle;
		public int Layout;
		public int ItemType;
		public int ContainerType;
		/// <summary>
		/// Caption is marshalled as a pointer to an ANSI string, not an inline buffer.
		/// </summary>
		[MarshalAs(UnmanagedType.LPStr)]
		public string Caption;
		public int HostVersion;
		public int Splitter;
		public IntPtr ReceiverHandle;
        public bool AlwaysShowHeader;
        public bool CloseButton;
        public bool SplitterButton;
        public OBDELIXInternalRegionBorderStyle RegionBorder;
	}

	/// <summary>
	/// Pack=1 removes padding, so the byte is followed directly by the 4-byte enum, int and uint,
	/// 13 bytes in total when marshalled.
	/// </summary>
	[StructLayout(LayoutKind.Sequential, Pack=1)]
	internal struct ADXCTPParams
	{
		internal byte pType;
		internal ObdelixDockPosition position;
		internal int size;
		internal uint splitter;
	}

	internal struct ADXCTPVisibleParams
	{
		internal int position;
		internal int appHandle;
		internal bool visible;
	}
	#endregion
}
