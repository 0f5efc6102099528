using System;

namespace ObroVik.Extensions
{
	/// <summary>The messages exchanged by forms, containers and subclassed host windows: WM_USER-based ids, named so that ToString() gives the member name.</summary>
	internal enum ObdelixMessage
	{
		msgAddForm = 0x0400 + 0x3000, msgContainerHideFloating, msgDelProc, msgDeleteForm, msgDragOverMinimized, msgExistServiceForm, msgExists, msgExistsLayout,
		msgGetAppWindowPos, msgGetContainerForm, msgGetDragLaoyoutParams, msgGetFormDefaultSize, msgGetPicture, msgGetRegionParam, msgGetRegionSize, msgGetTypeSublass,
		msgHideAllRegionForms, msgHideFloating, msgMSOBroadcastChange, msgMayBeWordViewWasChanged, msgNegotiateWindowPane,
		msgObdelixCloseButtonClick, msgObdelixCommand, msgObdelixDestroyEmbededWindow, msgObdelixMouseLeave, msgRedesignSupport, msgRemovingWndProc,
		msgSetActivate, msgSetContainer, msgSetDragForm, msgSetDragItems, msgSetFloatingPos, msgSetLatestProc, msgSetMainPos, msgSetNewProc, msgSetOldProc, msgSetRegionParam,
		msgShowFloating, msgSupportMinimize, msgSwapController, msgUpdateClipRegion, msgUpdateFormParam, msgWMIGetControl, msgWMISetPos
	}

	/// <summary>The message ids (public, so that a receiver finds them by name), their answers and the SendMessage helpers.</summary>
	internal static class SubclassMessages
	{
		public const ObdelixMessage msgAddForm = ObdelixMessage.msgAddForm, msgContainerHideFloating = ObdelixMessage.msgContainerHideFloating, msgDelProc = ObdelixMessage.msgDelProc;
		public const ObdelixMessage msgDeleteForm = ObdelixMessage.msgDeleteForm, msgDragOverMinimized = ObdelixMessage.msgDragOverMinimized, msgExistServiceForm = ObdelixMessage.msgExistServiceForm;
		public const ObdelixMessage msgExists = ObdelixMessage.msgExists, msgExistsLayout = ObdelixMessage.msgExistsLayout, msgGetAppWindowPos = ObdelixMessage.msgGetAppWindowPos;
		public const ObdelixMessage msgGetContainerForm = ObdelixMessage.msgGetContainerForm, msgGetDragLaoyoutParams = ObdelixMessage.msgGetDragLaoyoutParams, msgGetFormDefaultSize = ObdelixMessage.msgGetFormDefaultSize;
		public const ObdelixMessage msgGetPicture = ObdelixMessage.msgGetPicture, msgGetRegionParam = ObdelixMessage.msgGetRegionParam, msgGetRegionSize = ObdelixMessage.msgGetRegionSize;
		public const ObdelixMessage msgGetTypeSublass = ObdelixMessage.msgGetTypeSublass, msgHideAllRegionForms = ObdelixMessage.msgHideAllRegionForms, msgHideFloating = ObdelixMessage.msgHideFloating;
		public const ObdelixMessage msgMSOBroadcastChange = ObdelixMessage.msgMSOBroadcastChange, msgMayBeWordViewWasChanged = ObdelixMessage.msgMayBeWordViewWasChanged, msgNegotiateWindowPane = ObdelixMessage.msgNegotiateWindowPane;
		public const ObdelixMessage msgObdelixCloseButtonClick = ObdelixMessage.msgObdelixCloseButtonClick, msgObdelixCommand = ObdelixMessage.msgObdelixCommand, msgObdelixDestroyEmbededWindow = ObdelixMessage.msgObdelixDestroyEmbededWindow;
		public const ObdelixMessage msgObdelixMouseLeave = ObdelixMessage.msgObdelixMouseLeave, msgRedesignSupport = ObdelixMessage.msgRedesignSupport, msgRemovingWndProc = ObdelixMessage.msgRemovingWndProc;
		public const ObdelixMessage msgSetActivate = ObdelixMessage.msgSetActivate, msgSetContainer = ObdelixMessage.msgSetContainer, msgSetDragForm = ObdelixMessage.msgSetDragForm;
		public const ObdelixMessage msgSetDragItems = ObdelixMessage.msgSetDragItems, msgSetFloatingPos = ObdelixMessage.msgSetFloatingPos, msgSetLatestProc = ObdelixMessage.msgSetLatestProc;
		public const ObdelixMessage msgSetMainPos = ObdelixMessage.msgSetMainPos, msgSetNewProc = ObdelixMessage.msgSetNewProc, msgSetOldProc = ObdelixMessage.msgSetOldProc;
		public const ObdelixMessage msgSetRegionParam = ObdelixMessage.msgSetRegionParam, msgShowFloating = ObdelixMessage.msgShowFloating, msgSupportMinimize = ObdelixMessage.msgSupportMinimize;
		public const ObdelixMessage msgSwapController = ObdelixMessage.msgSwapController, msgUpdateClipRegion = ObdelixMessage.msgUpdateClipRegion, msgUpdateFormParam = ObdelixMessage.msgUpdateFormParam;
		public const ObdelixMessage msgWMIGetControl = ObdelixMessage.msgWMIGetControl, msgWMISetPos = ObdelixMessage.msgWMISetPos;

		internal const int WM_WINDOWPOSCHANGING = WindowsAPI.WM_WINDOWPOSCHANGING, SWP_SHOWWINDOW = 0x0040;

		/// <summary>A form's "yes" answer (OBDELIXForm replies SUCCESSCODE).</summary>
		internal enum RetBoolValue { ret_bool_true = Utils.obdelixMessageResult }
		/// <summary>msgRedesignSupport's query: a form answers "yes" for the redesign version it supports.</summary>
		internal enum WParamValue { query_description = Utils.reDesignVersion }
		/// <summary>msgObdelixCommand's wParam asking a floating form to come back: it activates and answers SUCCESSCODE.</summary>
		internal enum ObdelixCommandParam { ssRestoreFloating = (int)ObdelixCommand.obdelixFormActivate }

		internal static IntPtr SendMessage(this ObdelixMessage msg, IntPtr hWnd, IntPtr wParam, IntPtr lParam) { return WindowsAPI.SendMessage(hWnd, (int)msg, wParam, lParam); }
		internal static bool CheckOBDELIXMessageResult(this ObdelixMessage msg, IntPtr hWnd, IntPtr wParam, IntPtr lParam) { return msg.SendMessage(hWnd, wParam, lParam) == (IntPtr)WindowsAPI.SUCCESSCODE; }
	}

	internal static class OBDELIXWindowMessage { internal const int msgResult = Utils.obdelixMessageResult; }
	internal enum OBDELIXVersionSupport { OLxp = 10, OL2003 = 11, OL2007 = 12, OL2010 = 14, OL2013 = 15 }
	internal static class ObdelixUnsafeNativeMethods { [Flags] internal enum SWP { NOMOVE = 0x0002, NOZORDER = 0x0004, NOACTIVATE = 0x0010, SHOWWINDOW = 0x0040, HIDEWINDOW = 0x0080 } }
	/// <summary>msgObdelixCommand's wParam codes sent by the hooks, as OBDELIXForm handles them (ObdelixCommand) and answers (SUCCESSCODE).</summary>
	internal static class AddinAction { internal enum OBDELIXHook { WM_KEYDOWN = (int)ObdelixCommand.obdelixEmulateKey, actGetKeyFilterAction = (int)ObdelixCommand.obdelixKeyFilter, actFocused = (int)ObdelixCommand.obdelixFormFocused, actKEY_PROCESSED = Utils.obdelixMessageResult } }
	internal enum OBDELIXWindowLongFlags { GWL_WNDPROC = WindowsAPI.GWL_WNDPROC, GWL_ID = WindowsAPI.GWL_ID }
	/// <summary>Item kinds of the Outlook/Visio panes, in ObdelixItemType's numbering.</summary>
	internal enum OBDELIXItemType { OlOutLook = (int)ObdelixItemType.OlReadingPane, OlWord = (int)ObdelixItemType.OlWordMailInspector, OlInspectoItem = (int)ObdelixItemType.OlDefaultInspector, OlVisio = 60 }
	internal enum HookContants { HC_ACTION = WindowsAPI.HC_ACTION }
	internal enum WindowsMessages { WM_SETFOCUS = WindowsAPI.WM_SETFOCUS, WM_KILLFOCUS = WindowsAPI.WM_KILLFOCUS }
	internal enum SpecWnd : uint { GW_HWNDNEXT = WindowsAPI.GW_HWNDNEXT, GW_CHILD = WindowsAPI.GW_CHILD }
	internal enum ObdelixRedesignSupportVersion { adrsVersion2 = Utils.reDesignVersion }
	internal enum TernaryRasterOperations : uint { SRCCOPY = 0x00CC0020 }
	/// <summary>Percentages for Utils.DarkerColor.</summary>
	internal enum OBDELIXColorDarker { cdrkLight = 10, cdrkMedium = 20 }
	/// <summary>DrawEdge edge flags (BDR_SUNKENOUTER) for the XP-style frame.</summary>
	internal enum OBDELIXActiveColorCode { bfXPColor = 0x0002 }
	/// <summary>How deep GetUpperControl descends through nested containers.</summary>
	internal enum OBDELIXConstrain { cmxUpperControl = 10 }
	internal static class OlItemType { internal const int olResultItem = (int)ObdelixItemType.OlReportInspector; }
}
