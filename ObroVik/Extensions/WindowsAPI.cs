using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Text;
using System.Windows.Forms;

namespace ObroVik.Extensions
{
	/// <summary>Win32 declarations (user32, kernel32, gdi32, uxtheme, ole32) and the helpers built on them.</summary>
	internal static class WindowsAPI
	{
		#region Constants
		internal const int GW_HWNDNEXT = 2, GW_CHILD = 5;
		internal const int GWL_WNDPROC = -4, GWL_ID = -12, GWL_STYLE = -16;
		internal const int HC_ACTION = 0;
		internal const int SUCCESSCODE = Utils.obdelixMessageResult;
		internal const int WS_VISIBLE = 0x10000000, VER_PLATFORM_WIN32_NT = 2, PS_SOLID = 0, HOLLOW_BRUSH = 5;
		internal const int WM_CREATE = 0x0001, WM_DESTROY = 0x0002, WM_ACTIVATE = 0x0006, WM_SETFOCUS = 0x0007, WM_KILLFOCUS = 0x0008, WM_SETREDRAW = 0x000B, WM_CLOSE = 0x0010;
		internal const int WM_ENDSESSION = 0x0016, WM_SHOWWINDOW = 0x0018, WM_WINDOWPOSCHANGING = 0x0046, WM_WINDOWPOSCHANGED = 0x0047, WM_NCDESTROY = 0x0082, WM_NCCALCSIZE = 0x0083;
		internal const int WM_KEYDOWN = 0x0100, WM_IME_STARTCOMPOSITION = 0x010D, WM_IME_ENDCOMPOSITION = 0x010E, WM_PARENTNOTIFY = 0x0210, WM_EXITSIZEMOVE = 0x0232;
		private const int SPI_GETNONCLIENTMETRICS = 0x0029, VK_MENU = 0x12;
		internal static readonly bool x64 = IntPtr.Size == 8, x32 = IntPtr.Size == 4;
		#endregion

		#region Types
		internal delegate int HookProc(int code, IntPtr wParam, IntPtr lParam);
		private delegate bool EnumWindowsProc(IntPtr hWnd, IntPtr lParam);

		[StructLayout(LayoutKind.Sequential)] internal struct RECT { internal int Left, Top, Right, Bottom; }
		[StructLayout(LayoutKind.Sequential)] internal struct POINT { internal int X, Y; }
		[StructLayout(LayoutKind.Sequential)] internal struct WINDOWPOS { internal IntPtr hwnd, hwndInsertAfter; internal int x, y, cx, cy, flags; }
		[StructLayout(LayoutKind.Sequential)] internal struct CWPSTRUCT { internal IntPtr lParam, wParam; internal int message; internal IntPtr hWnd; }
		[StructLayout(LayoutKind.Sequential)] internal struct CWPRETSTRUCT { internal IntPtr lResult, lParam, wParam; internal int message; internal IntPtr hWnd; internal int result { get { return (int)lResult.ToInt64(); } } }
		[StructLayout(LayoutKind.Sequential)] internal struct MOUSEHOOKSTRUCT { internal POINT pt; internal IntPtr hwnd; internal uint wHitTestCode; internal IntPtr dwExtraInfo; }
		[StructLayout(LayoutKind.Sequential)] internal struct MSG { internal IntPtr hwnd; internal int message; internal IntPtr wParam, lParam; internal int time; internal POINT pt; }
		[StructLayout(LayoutKind.Sequential)] internal struct WINDOWINFO { internal int cbSize; internal RECT rcWindow, rcClient; internal uint dwStyle, dwExStyle, dwWindowStatus, cxWindowBorders, cyWindowBorders; internal ushort atomWindowType, wCreatorVersion; }
		[StructLayout(LayoutKind.Sequential)] internal struct NCCalcSizePARAM { internal RECT rect0, rect1, rect2; internal IntPtr lppos; }
		[StructLayout(LayoutKind.Sequential)] internal struct TRACKMOUSEEVENT { internal int cbSize; internal uint dwFlags; internal IntPtr hwndTrack; internal int dwHoverTime; }
		[StructLayout(LayoutKind.Sequential, CharSet = CharSet.Auto)] internal struct LOGFONT { internal int lfHeight, lfWidth, lfEscapement, lfOrientation, lfWeight; internal byte lfItalic, lfUnderline, lfStrikeOut, lfCharSet, lfOutPrecision, lfClipPrecision, lfQuality, lfPitchAndFamily; [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 32)] internal string lfFaceName; }
		[StructLayout(LayoutKind.Sequential, CharSet = CharSet.Auto)] internal struct OSVERSIONINFO { internal int dwOSVersionInfoSize, dwMajorVersion, dwMinorVersion, dwBuildNumber, dwPlatformId; [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 128)] internal string szCSDVersion; }
		[StructLayout(LayoutKind.Sequential, CharSet = CharSet.Auto)] private struct NONCLIENTMETRICS { internal int cbSize, iBorderWidth, iScrollWidth, iScrollHeight, iCaptionWidth, iCaptionHeight; internal LOGFONT lfCaptionFont; internal int iSmCaptionWidth, iSmCaptionHeight; internal LOGFONT lfSmCaptionFont; internal int iMenuWidth, iMenuHeight; internal LOGFONT lfMenuFont, lfStatusFont, lfMessageFont; }

		[Flags] internal enum WindowStyles : uint { WS_OVERLAPPED = 0, WS_CLIPCHILDREN = 0x02000000, WS_CLIPSIBLINGS = 0x04000000, WS_CHILD = 0x40000000 }
		internal enum LogFontStyles { FW_NORMAL = 400, FW_BOLD = 700 }
		internal enum NCFont { ncMenuFont }
		internal enum HookType { WH_KEYBOARD = 2, WH_GETMESSAGE = 3, WH_CALLWNDPROC = 4, WH_MOUSE = 7, WH_CALLWNDPROCRET = 12 }
		internal enum Messages { WM_PAINT = 0x000F, WM_ERASEBKGND = 0x0014, WM_SETCURSOR = 0x0020, WM_WINDOWPOSCHANGING = 0x0046, WM_MOUSEMOVE = 0x0200, WM_LBUTTONDOWN = 0x0201, WM_LBUTTONUP = 0x0202, WM_LBUTTONDBLCLK = 0x0203, WM_CAPTURECHANGED = 0x0215, WM_MOUSELEAVE = 0x02A3 }
		internal enum WindowsMessages { WM_KEYDOWN = 0x0100, WM_KEYUP = 0x0101, WM_CHAR = 0x0102, WM_DEADCHAR = 0x0103, WM_SYSKEYDOWN = 0x0104, WM_SYSKEYUP = 0x0105, WM_SYSCHAR = 0x0106 }
		[Flags] internal enum SetWindowPosFlags { SWP_NOSIZE = 0x0001, SWP_NOMOVE = 0x0002, SWP_NOZORDER = 0x0004, SWP_NOACTIVATE = 0x0010, SWP_FRAMECHANGED = 0x0020 }
		[Flags] internal enum SWPCOMMANDS { SWP_NOSIZE = 0x0001, SWP_NOMOVE = 0x0002, SWP_NOZORDER = 0x0004, SWP_NOACTIVATE = 0x0010, SWP_FRAMECHANGED = 0x0020 }
		internal enum ScrollType { none, vertical, horizontal }
		internal enum TrackEventFlags : uint { TME_LEAVE = 0x0002 }
		internal enum MemberFlags { MK_LBUTTON = 0x0001 }
		internal enum MessageID { WM_WINDOWPOSCHANGING = 0x0046 }
		internal enum WindowActivationFlags { WA_INACTIVE = 0 }
		internal enum GetWindowLongFlags { GWL_STYLE = -16 }
		internal enum SystemColors { COLOR_BTNSHADOW = 16 }
		internal enum TernaryRasterOperations : uint { DSTINVERT = 0x00550009 }
		internal enum Constants : uint { WS_DISABLED = 0x08000000 }

		/// <summary>The windows below a parent (all top-level windows for IntPtr.Zero) with the given class and caption (empty: any) of the given process (0: any).</summary>
		internal class FindWindowUtil
		{
			private readonly int processId;
			private readonly string className, windowName;
			internal readonly List<IntPtr> Handles = new List<IntPtr>();

			internal FindWindowUtil(IntPtr parent, int processId, string className, string windowName)
			{
				this.processId = processId;
				this.className = className;
				this.windowName = windowName;
				EnumChildWindows(parent, Check, IntPtr.Zero);
			}

			private bool Check(IntPtr hWnd, IntPtr lParam)
			{
				uint pid;
				GetWindowThreadProcessId(hWnd, out pid);
				if ((processId == 0 || pid == processId) && (className == string.Empty || GetClassName(hWnd) == className) && (windowName == string.Empty || GetWindowText(hWnd) == windowName))
					Handles.Add(hWnd);
				return true;
			}
		}
		#endregion

		#region user32
		[DllImport("user32.dll")] internal static extern IntPtr GetParent(IntPtr hWnd);
		[DllImport("user32.dll")] internal static extern IntPtr SetParent(IntPtr hWndChild, IntPtr hWndNewParent);
		[DllImport("user32.dll")] internal static extern IntPtr GetWindow(IntPtr hWnd, uint uCmd);
		[DllImport("user32.dll")] internal static extern IntPtr GetDesktopWindow();
		[DllImport("user32.dll")] private static extern IntPtr GetActiveWindow();
		[DllImport("user32.dll")] internal static extern IntPtr GetFocus();
		[DllImport("user32.dll")] internal static extern IntPtr SetFocus(IntPtr hWnd);
		[DllImport("user32.dll")] internal static extern bool SetForegroundWindow(IntPtr hWnd);
		[DllImport("user32.dll")] internal static extern IntPtr SetCapture(IntPtr hWnd);
		[DllImport("user32.dll")] internal static extern bool ReleaseCapture();
		[DllImport("user32.dll")] internal static extern bool IsWindow(IntPtr hWnd);
		[DllImport("user32.dll")] internal static extern bool IsWindowVisible(IntPtr hWnd);
		[DllImport("user32.dll")] internal static extern bool IsWindowUnicode(IntPtr hWnd);
		[DllImport("user32.dll")] internal static extern bool EnableWindow(IntPtr hWnd, bool bEnable);
		[DllImport("user32.dll")] internal static extern bool LockWindowUpdate(IntPtr hWndLock);
		[DllImport("user32.dll")] private static extern bool InvalidateRect(IntPtr hWnd, IntPtr lpRect, bool bErase);
		[DllImport("user32.dll")] private static extern bool SetWindowPos(IntPtr hWnd, IntPtr hWndInsertAfter, int X, int Y, int cx, int cy, int uFlags);
		[DllImport("user32.dll")] private static extern bool EnumChildWindows(IntPtr hWndParent, EnumWindowsProc lpEnumFunc, IntPtr lParam);
		[DllImport("user32.dll", CharSet = CharSet.Auto)] internal static extern int GetClassName(IntPtr hWnd, StringBuilder lpClassName, int nMaxCount);
		[DllImport("user32.dll", CharSet = CharSet.Auto)] internal static extern int GetWindowText(IntPtr hWnd, StringBuilder lpString, int nMaxCount);
		[DllImport("user32.dll")] internal static extern bool GetWindowRect(IntPtr hWnd, out RECT lpRect);
		[DllImport("user32.dll", EntryPoint = "GetWindowInfo")] private static extern bool APIGetWindowInfo(IntPtr hWnd, ref WINDOWINFO pwi);
		[DllImport("user32.dll")] internal static extern uint GetWindowThreadProcessId(IntPtr hWnd, out uint lpdwProcessId);
		[DllImport("user32.dll")] internal static extern IntPtr WindowFromPoint(POINT Point);
		[DllImport("user32.dll")] internal static extern bool GetCursorPos(out POINT lpPoint);
		[DllImport("user32.dll")] internal static extern bool ClientToScreen(IntPtr hWnd, ref Point lpPoint);
		[DllImport("user32.dll")] internal static extern bool TrackMouseEvent(ref TRACKMOUSEEVENT lpEventTrack);
		[DllImport("user32.dll")] internal static extern short GetKeyState(int nVirtKey);
		[DllImport("user32.dll")] private static extern bool GetKeyboardState(byte[] lpKeyState);
		[DllImport("user32.dll")] private static extern int ToUnicode(uint wVirtKey, uint wScanCode, byte[] lpKeyState, [Out, MarshalAs(UnmanagedType.LPWStr)] StringBuilder pwszBuff, int cchBuff, uint wFlags);
		[DllImport("user32.dll")] internal static extern uint GetSysColor(int nIndex);
		[DllImport("user32.dll", CharSet = CharSet.Auto)] private static extern bool SystemParametersInfo(int uiAction, int uiParam, ref NONCLIENTMETRICS pvParam, int fWinIni);
		[DllImport("user32.dll", CharSet = CharSet.Auto)] internal static extern IntPtr SendMessage(IntPtr hWnd, int Msg, IntPtr wParam, IntPtr lParam);
		[DllImport("user32.dll", CharSet = CharSet.Auto)] internal static extern bool PostMessage(IntPtr hWnd, int Msg, IntPtr wParam, IntPtr lParam);
		[DllImport("user32.dll", CharSet = CharSet.Auto)] internal static extern IntPtr CallWindowProc(IntPtr lpPrevWndFunc, IntPtr hWnd, int Msg, IntPtr wParam, IntPtr lParam);
		[DllImport("user32.dll", CharSet = CharSet.Auto)] internal static extern IntPtr DefWindowProc(IntPtr hWnd, int Msg, IntPtr wParam, IntPtr lParam);
		[DllImport("user32.dll")] private static extern IntPtr GetWindowLongW(IntPtr hWnd, int nIndex);
		[DllImport("user32.dll")] private static extern IntPtr GetWindowLongA(IntPtr hWnd, int nIndex);
		[DllImport("user32.dll")] private static extern IntPtr GetWindowLongPtrW(IntPtr hWnd, int nIndex);
		[DllImport("user32.dll")] private static extern IntPtr GetWindowLongPtrA(IntPtr hWnd, int nIndex);
		[DllImport("user32.dll")] private static extern IntPtr SetWindowLongW(IntPtr hWnd, int nIndex, IntPtr dwNewLong);
		[DllImport("user32.dll")] private static extern IntPtr SetWindowLongA(IntPtr hWnd, int nIndex, IntPtr dwNewLong);
		[DllImport("user32.dll")] private static extern IntPtr SetWindowLongPtrW(IntPtr hWnd, int nIndex, IntPtr dwNewLong);
		[DllImport("user32.dll")] private static extern IntPtr SetWindowLongPtrA(IntPtr hWnd, int nIndex, IntPtr dwNewLong);
		[DllImport("user32.dll", CharSet = CharSet.Auto)] internal static extern IntPtr SetWindowsHookEx(HookType idHook, HookProc lpfn, IntPtr hMod, int dwThreadId);
		[DllImport("user32.dll")] internal static extern bool UnhookWindowsHookEx(IntPtr hhk);
		[DllImport("user32.dll")] internal static extern int CallNextHookEx(IntPtr hhk, int nCode, IntPtr wParam, IntPtr lParam);
		[DllImport("user32.dll")] internal static extern int CallNextHookEx(int hhk, int nCode, IntPtr wParam, IntPtr lParam);
		[DllImport("user32.dll")] internal static extern IntPtr GetDC(IntPtr hWnd);
		[DllImport("user32.dll")] internal static extern IntPtr GetWindowDC(IntPtr hWnd);
		[DllImport("user32.dll")] internal static extern int ReleaseDC(IntPtr hWnd, IntPtr hDC);
		[DllImport("user32.dll")] internal static extern bool OffsetRect(ref RECT lprc, int dx, int dy);
		[DllImport("user32.dll")] internal static extern bool InflateRect(ref RECT lprc, int dx, int dy);
		[DllImport("user32.dll")] internal static extern bool SetRectEmpty(out RECT lprc);
		[DllImport("user32.dll")] internal static extern bool IsRectEmpty(ref RECT lprc);
		[DllImport("user32.dll")] internal static extern bool EqualRect(ref RECT lprc1, ref RECT lprc2);
		[DllImport("user32.dll")] internal static extern bool PtInRect(ref RECT lprc, POINT pt);
		[DllImport("user32.dll")] internal static extern bool DrawEdge(IntPtr hdc, ref RECT qrc, uint edge, uint grfFlags);
		#endregion

		#region kernel32
		[DllImport("kernel32.dll")] internal static extern uint GetCurrentProcessId();
		[DllImport("kernel32.dll")] internal static extern uint GetCurrentThreadId();
		[DllImport("kernel32.dll", CharSet = CharSet.Auto)] internal static extern IntPtr LoadLibrary(string lpFileName);
		[DllImport("kernel32.dll")] internal static extern bool FreeLibrary(IntPtr hModule);
		[DllImport("kernel32.dll", CharSet = CharSet.Ansi)] internal static extern IntPtr GetProcAddress(IntPtr hModule, string lpProcName);
		[DllImport("kernel32.dll", CharSet = CharSet.Auto)] internal static extern ushort AddAtom(string lpString);
		[DllImport("kernel32.dll", CharSet = CharSet.Auto)] internal static extern ushort FindAtom(string lpString);
		[DllImport("kernel32.dll")] internal static extern ushort DeleteAtom(ushort nAtom);
		[DllImport("kernel32.dll", CharSet = CharSet.Auto)] internal static extern bool GetVersionEx(ref OSVERSIONINFO lpVersionInfo);
		#endregion

		#region gdi32
		[DllImport("gdi32.dll")] internal static extern int GetDeviceCaps(IntPtr hdc, int nIndex);
		[DllImport("gdi32.dll")] internal static extern IntPtr CreateCompatibleDC(IntPtr hdc);
		[DllImport("gdi32.dll")] internal static extern IntPtr CreateCompatibleBitmap(IntPtr hdc, int cx, int cy);
		[DllImport("gdi32.dll")] internal static extern bool DeleteDC(IntPtr hdc);
		[DllImport("gdi32.dll")] internal static extern bool DeleteObject(IntPtr ho);
		[DllImport("gdi32.dll")] internal static extern IntPtr SelectObject(IntPtr hdc, IntPtr h);
		[DllImport("gdi32.dll")] internal static extern IntPtr GetStockObject(int i);
		[DllImport("gdi32.dll")] internal static extern IntPtr CreatePen(int iStyle, int cWidth, uint color);
		[DllImport("gdi32.dll")] internal static extern bool BitBlt(IntPtr hdc, int x, int y, int cx, int cy, IntPtr hdcSrc, int x1, int y1, int rop);
		[DllImport("gdi32.dll")] internal static extern bool PatBlt(IntPtr hdc, int x, int y, int w, int h, int rop);
		[DllImport("gdi32.dll")] internal static extern bool MoveToEx(IntPtr hdc, int x, int y, out POINT lppt);
		[DllImport("gdi32.dll")] internal static extern bool LineTo(IntPtr hdc, int x, int y);
		[DllImport("gdi32.dll", EntryPoint = "Rectangle")] internal static extern bool RectangleCE(IntPtr hdc, int left, int top, int right, int bottom);
		[DllImport("gdi32.dll")] internal static extern IntPtr CreateRectRgnIndirect(ref RECT lprect);
		[DllImport("gdi32.dll")] internal static extern int CombineRgn(IntPtr hrgnDst, IntPtr hrgnSrc1, IntPtr hrgnSrc2, int iMode);
		#endregion

		#region uxtheme
		[DllImport("uxtheme.dll")] internal static extern bool IsAppThemed();
		[DllImport("uxtheme.dll")] internal static extern bool IsThemeActive();
		[DllImport("uxtheme.dll", CharSet = CharSet.Unicode)] internal static extern int OpenThemeData(int hwnd, string pszClassList);
		[DllImport("uxtheme.dll")] internal static extern int CloseThemeData(IntPtr hTheme);
		[DllImport("uxtheme.dll", CharSet = CharSet.Unicode)] internal static extern int GetCurrentThemeName(StringBuilder pszThemeFileName, int cchMaxNameChars, StringBuilder pszColorBuff, int cchMaxColorChars, StringBuilder pszSizeBuff, int cchMaxSizeChars);
		#endregion

		#region ole32
		[DllImport("ole32.dll")] internal static extern int GetRunningObjectTable(int reserved, out IRunningObjectTable pprot);
		[DllImport("ole32.dll")] internal static extern int CreateBindCtx(int reserved, out IBindCtx ppbc);
		[DllImport("ole32.dll", CharSet = CharSet.Unicode)] internal static extern int CreateItemMoniker(string lpszDelim, string lpszItem, out IMoniker ppmk);
		#endregion

		#region Helpers
		internal static bool APILockWindowUpdate(IntPtr hWndLock) { return LockWindowUpdate(hWndLock); }

		/// <summary>The thread's active window if it is of the given class, otherwise IntPtr.Zero.</summary>
		internal static IntPtr GetActiveWindow(string className) { IntPtr hWnd = GetActiveWindow(); return GetClassName(hWnd) == className ? hWnd : IntPtr.Zero; }

		internal static bool GetWindowInfo(IntPtr hWnd, out WINDOWINFO pwi) { pwi = new WINDOWINFO(); pwi.cbSize = Marshal.SizeOf(pwi); return APIGetWindowInfo(hWnd, ref pwi); }
		internal static string GetClassName(IntPtr hWnd) { return Utils.GetWindowClassName(hWnd); }
		internal static string GetWindowText(IntPtr hWnd) { StringBuilder sb = new StringBuilder(256); GetWindowText(hWnd, sb, sb.Capacity); return sb.ToString(); }
		internal static string GetTempPath() { return Path.GetTempPath(); }
		internal static int LOWORD(int value) { return value & 0xFFFF; }
		internal static int HIWORD(int value) { return (value >> 16) & 0xFFFF; }
		internal static uint ColorToRGB(byte r, byte g, byte b) { return (uint)(r | (g << 8) | (b << 16)); }

		/// <summary>number * numerator / denominator with a 64-bit product, rounded half away from zero; -1 on a zero denominator or overflow, as kernel32's MulDiv.</summary>
		internal static int MulDiv(int number, int numerator, int denominator)
		{
			if (denominator == 0) return -1;
			decimal result = Math.Round((decimal)number * numerator / denominator, MidpointRounding.AwayFromZero);
			return result > int.MaxValue || result < int.MinValue ? -1 : (int)result;
		}

		internal static POINT GetApiPoint(int x, int y) { POINT pt = new POINT(); pt.X = x; pt.Y = y; return pt; }
		internal static Point GetNetPoint(POINT pt) { return new Point(pt.X, pt.Y); }
		internal static Rectangle GetNetRect(RECT rect) { return Rectangle.FromLTRB(rect.Left, rect.Top, rect.Right, rect.Bottom); }
		internal static void RectToWindowPos(RECT rect, ref WINDOWPOS pos) { pos.x = rect.Left; pos.y = rect.Top; pos.cx = rect.Right - rect.Left; pos.cy = rect.Bottom - rect.Top; }
		internal static void WindowPosToRect(WINDOWPOS pos, ref RECT rect) { rect.Left = pos.x; rect.Top = pos.y; rect.Right = pos.x + pos.cx; rect.Bottom = pos.y + pos.cy; }
		internal static Size TextExtent(string text, Graphics graphics, Font font, out Size size) { size = TextRenderer.MeasureText(graphics, text, font, Size.Empty, TextFormatFlags.NoPadding); return size; }

		/// <summary>The non-client font (SystemParametersInfo) with the given weight.</summary>
		internal static LOGFONT GetSystemFont(NCFont font, LogFontStyles style)
		{
			NONCLIENTMETRICS metrics = new NONCLIENTMETRICS();
			metrics.cbSize = Marshal.SizeOf(metrics);
			SystemParametersInfo(SPI_GETNONCLIENTMETRICS, metrics.cbSize, ref metrics, 0);
			LOGFONT result = metrics.lfMenuFont; // NCFont.ncMenuFont
			result.lfWeight = (int)style;
			return result;
		}

		/// <summary>Whether a scroll bar window lies vertically or horizontally, by its shape.</summary>
		internal static ScrollType GetScrollType(IntPtr hWnd)
		{
			RECT rect;
			GetWindowRect(hWnd, out rect);
			int width = rect.Right - rect.Left, height = rect.Bottom - rect.Top;
			return height > width ? ScrollType.vertical : width > height ? ScrollType.horizontal : ScrollType.none;
		}

		internal static bool EmptySize(IntPtr hWnd) { RECT rect; GetWindowRect(hWnd, out rect); return IsRectEmpty(ref rect); }
		internal static void Invalidate(IntPtr hWnd) { InvalidateRect(hWnd, IntPtr.Zero, true); }
		internal static void SetWinAPIProperty(IntPtr hWnd, WindowStyles style) { SetStyle(hWnd, GetStyle(hWnd) | (uint)style); }
		internal static void UnSetWinAPIProperty(IntPtr hWnd, WindowStyles style) { SetStyle(hWnd, GetStyle(hWnd) & ~(uint)style); }
		internal static void SetCHILDStyle(IntPtr hWnd) { SetWinAPIProperty(hWnd, WindowStyles.WS_CHILD); }
		internal static void SetOVERLAPPEDStyle(IntPtr hWnd) { UnSetWinAPIProperty(hWnd, WindowStyles.WS_CHILD); }
		private static uint GetStyle(IntPtr hWnd) { return (uint)GetWindowLongCheckUnicode(hWnd, GWL_STYLE).ToInt64(); }
		private static void SetStyle(IntPtr hWnd, uint style) { SetWindowLongCheckUnicode(hWnd, GWL_STYLE, (IntPtr)(int)style); }

		/// <summary>SetWindowPos, then puts back the window style it had before.</summary>
		internal static void SetWindowPosAndRestoreStyle(IntPtr hWnd, IntPtr hWndInsertAfter, int x, int y, int cx, int cy, int flags)
		{
			uint style = GetStyle(hWnd);
			SetWindowPos(hWnd, hWndInsertAfter, x, y, cx, cy, flags);
			SetStyle(hWnd, style);
		}

		internal static IntPtr TransmitMessage(IntPtr hWnd, int msg, IntPtr wParam, IntPtr lParam, bool post) { return post ? (IntPtr)(PostMessage(hWnd, msg, wParam, lParam) ? 1 : 0) : SendMessage(hWnd, msg, wParam, lParam); }

		/// <summary>Get/SetWindowLong(Ptr), in the W or A form the window uses, so that subclassing keeps its character set.</summary>
		internal static IntPtr GetWindowLongCheckUnicode(IntPtr hWnd, int nIndex)
		{
			if (IsWindowUnicode(hWnd)) return x64 ? GetWindowLongPtrW(hWnd, nIndex) : GetWindowLongW(hWnd, nIndex);
			return x64 ? GetWindowLongPtrA(hWnd, nIndex) : GetWindowLongA(hWnd, nIndex);
		}

		internal static IntPtr SetWindowLongCheckUnicode(IntPtr hWnd, int nIndex, IntPtr dwNewLong)
		{
			if (IsWindowUnicode(hWnd)) return x64 ? SetWindowLongPtrW(hWnd, nIndex, dwNewLong) : SetWindowLongW(hWnd, nIndex, dwNewLong);
			return x64 ? SetWindowLongPtrA(hWnd, nIndex, dwNewLong) : SetWindowLongA(hWnd, nIndex, dwNewLong);
		}

		/// <summary>Installs a managed window procedure; the caller keeps the delegate alive.</summary>
		internal static IntPtr SetWindowProcCheckUnicode(IntPtr hWnd, int nIndex, Delegate windowProc) { return SetWindowLongCheckUnicode(hWnd, nIndex, Marshal.GetFunctionPointerForDelegate(windowProc)); }

		/// <summary>The characters a key makes (ToUnicode): their count, 0 for none, -1 for a dead key; Alt is down for a system message.</summary>
		internal static int GetCharUnicode(int keyCode, int keyData, ref StringBuilder chars, bool sysMessage)
		{
			byte[] keyState = new byte[256];
			GetKeyboardState(keyState);
			if (sysMessage) keyState[VK_MENU] |= 0x80;
			return ToUnicode((uint)keyCode, (uint)((keyData >> 16) & 0xFF), keyState, chars, chars.Capacity, 0);
		}
		#endregion
	}
}
