/*
 * Collects static helpers that find and talk to the native windows of a host process. They walk
 * the Win32 window tree by class name, caption, control ID or class-name path, exchange structures
 * with subclassed windows through custom messages and unmanaged memory, and derive colors and
 * display strings. GetAppWindowHandle is the central entry: it picks a chain of FindChildWindow,
 * FindChildWindowWithControlID, FindWindowFromPath or FindMainWindowInProcess calls by item type
 * and host version, and each step starts from the handle the previous step returned. A subclassed
 * window confirms a custom message by replying obdelixMessageResult. Memory handed over by
 * SendMessageCluster is freed by ReceiveMessageCluster, so those two are used as a pair.
 */
#region Imports

using System;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using Win32 = Microsoft.Win32;
using System.Globalization;

using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

#endregion

namespace ObroVik.Extensions
{
    #region Utils

    /// <summary>
    /// Every member shown is static or constant, so callers use it through the type name and no
    /// instance carries state.
    /// </summary>
    internal class Utils
    {
        internal const int DefaultSplitterSize = 4;
        internal const int CollapsedSplitterSize = 6;
        internal const int ContainerHeight = 20;
        /// <summary>
        /// spltOff, spltStandart and spltAdvanced are three distinct integer codes 0, 1 and 2 for a
        /// splitter mode; code that compares against them depends on these exact values.
        /// </summary>
        internal const int spltOff = 0;
        internal const int spltStandart = 1;
        internal const int spltAdvanced = 2;
        internal const int spltButtonSize = 18;
        internal const int MinAppWindowWidth = 10;
        internal const int MinAppWindowHeight = 10;
        internal const int MinAdjacentWindowWidth = 30;
        internal const int MinAdjacentWindowHeight = 30;
        internal const int MinCTPWindowWidth = 74;
        internal const int MinCTPWindowHeight = 33;
        internal const int MaxObdelixCaption = 60;
        /// <summary>
        /// Reply value a subclassed window returns to confirm it handled one of the custom
        /// messages; GetSize and GetRefreshPos treat any other reply, including 0, as "not
        /// handled".
        /// </summary>
        internal const int obdelixMessageResult = 77;
        internal const int obdelixMessage_IsContainer = 55;
        internal const int obdelixMessage_IsOneForm = 99;
        internal const int obdelixMessage_IsNET_Subclass = 101;
        internal const int obdelixMessage_IsVCL_Subclass = 202;
        internal const int HeaderHeight2000 = 19;
        internal const int HeaderHeightXP = 26;
        internal const int HeaderHeightOEVista = 23;
        internal const int DefaultTaskButtonHeight = 17;
        internal const int DefaultTaskButtonWidth = 17;
        internal const int DefaultTaskItemHeight = 20;
        internal const int DefaultTaskButtonOffset = 4;
        internal const int DefaultTaskButtonInterval = 1;
        internal const int DefaultTaskSeparator = 2;
        internal const int DefaultMenuItemHeight = 22;
        internal const int HeaderHeight2000Minimize = 20;
        internal const int DefaultIconHeight = 16;
        internal const int DefaultIconWidth = 16;
        internal const int BorderWidthFloatingDefault = 6;
        internal const int BorderSize = 1;
        internal const int ObdelixFormID = 777;

        /// <summary>
        /// Members carry explicit values starting at -1, so casting between this enum and int keeps
        /// these exact numbers.
        /// </summary>
        internal enum wdProtection
        {
            wdNoProtection = -1,
            wdAllowOnlyRevisions = 0,
            wdAllowOnlyComments = 1,
            wdAllowOnlyFormFields = 2
        }

        /// <summary>
        /// Editor kinds numbered 1 to 4; GetTextDocumentHandle can only resolve a window for
        /// olEditorText and olEditorRTF and returns zero for the other two.
        /// </summary>
        internal enum OlEditorType
        {
            olEditorText = 1,
            olEditorHTML = 2,
            olEditorRTF = 3,
            olEditorWord = 4
        }

        internal static string ServiceCTPProgID = "ADXXServicePane.ProgID";
        internal static string ServicePaneCaption = "ObdelixServiceTP";
        internal const int reDesignVersion = 2;
        /// <summary>
        /// Parsed once when the type is initialized; a malformed literal here would make that
        /// initialization throw.
        /// </summary>
        internal static Guid ServiceCTPClsID = new Guid("21CA4241-B50A-47df-88AF-A20D07B404BE");
        /// <summary>
        /// The doubled backslashes are C# escapes, so the runtime string has single backslash
        /// separators.
        /// </summary>
        internal static string ServiceCTPPath = "Software\\Microsoft\\Office\\Outlook\\Addins\\OBDELIXServiceTaskPane";

        /// <summary>
        /// These captions are plain static strings. If they are passed as WindowName to the search
        /// helpers below, note that those helpers match captions by substring, not by equality.
        /// </summary>
        internal static string OBDELIXOeReceiverWindowCaption = "OBDELIXOeReceiverWindow";
        internal static string OBDELIXOlReceiverWindowCaption = "OBDELIXOlReceiverWindowCaption";
        internal static string ObdelixWMIEmulateWindowCaption = "ObdelixWMIEmulateWindow";

        internal static string ObdelixResourceLib = "IntResource.dll";

        /// <summary>
        /// Process-wide mutable default; any assignment changes it for every later reader.
        /// </summary>
        internal static OBDELIXOrdersLayout OrderLayout = OBDELIXOrdersLayout.olHTotal;

        /// <summary>
        /// Maps a host version number to a top-level window class name. Only 9, 10, 11, 12 and 14
        /// are known, and any other value, 13 included, throws. GetAppWindowHandle calls it only
        /// inside branches for those five versions, so those calls never reach the throw.
        /// </summary>
        internal static string PowerPointWindowClass(int HostVersion)
        {
            if (HostVersion == 9)
            {
                return "PP9FrameClass";
            }
            if (HostVersion == 10)
            {
                return "PP10FrameClass";
            }
            if (HostVersion == 11)
            {
                return "PP11FrameClass";
            }
            if (HostVersion == 12)
            {
                return "PP12FrameClass";
            }
            if (HostVersion == 14)
            {
                return "PPTFrameClass";
            }
            // A plain Exception is thrown rather than a more specific type, so a caller must catch
            // Exception to handle an unknown version.
            throw new Exception("PowerPointWindowClass: Unknown HostVersion.");
        }

        /// <summary>
        /// Asks a subclassed window for the size of one layout region. It allocates unmanaged room
        /// for an ObdelixRegionParam, sends msgGetRegionSize with the buffer address as wParam and
        /// the layout as lParam, and reads the structure back only when the window replies
        /// obdelixMessageResult. Any other reply gives -1.
        /// </summary>
        internal static int GetSize(IntPtr WindowHandle, OBDELIXWindowLayout WindowLayout)
        {
            ObdelixRegionParam RegionParam = new ObdelixRegionParam();
            // Nothing is copied into the buffer first, so the size read back can only be what the
            // receiving window wrote before replying.
            IntPtr PointerRegionParam = System.Runtime.InteropServices.Marshal.AllocHGlobal(System.Runtime.InteropServices.Marshal.SizeOf(RegionParam));
            IntPtr ResultEx = IntPtr.Zero;

            try
            {
                // SendMessage is synchronous, so the window has filled the buffer by the time the
                // reply value is available.
                ResultEx = WindowsAPI.SendMessage(WindowHandle, (int)SubclassMessages.msgGetRegionSize, PointerRegionParam, new IntPtr((int)WindowLayout));
                if (((int)ResultEx) == obdelixMessageResult)
                {
                    // Marshal.PtrToStructure copies the unmanaged bytes into a new managed struct;
                    // the buffer can then be freed without affecting RegionParam.
                    RegionParam = (ObdelixRegionParam)System.Runtime.InteropServices.Marshal.PtrToStructure(PointerRegionParam, typeof(ObdelixRegionParam));

                    return RegionParam.Size;
                }
            }
            finally
            {
                // Runs on the early return and on an exception alike, so the buffer is released on
                // every path out of the try block.
                System.Runtime.InteropServices.Marshal.FreeHGlobal(PointerRegionParam);
            }

            // -1 means the window did not confirm, so callers must not treat it as a real size.
            return -1;
        }


        /// <summary>
        /// Returns true for every exception type except the six listed, which count as recoverable
        /// font errors. For example, an ArgumentException gives false and a NullReferenceException
        /// gives true. The is-test also matches derived types, so ArgumentNullException and
        /// COMException, which derives from ExternalException, count as non-critical.
        /// </summary>
        private static bool IsCriticalFontException(Exception ex)
        {
            return !(ex is ExternalException || ex is ArgumentException ||
                ex is OutOfMemoryException || ex is InvalidOperationException ||
                ex is NotImplementedException || ex is System.IO.FileNotFoundException);

        }

        /// <summary>
        /// Control.FromChildHandle walks up from hwnd to the nearest window that belongs to a
        /// WinForms control in this process, so a native child window inside a WebBrowser control
        /// also gives true. A handle with no owning control gives false.
        /// </summary>
        internal static bool IsWebBrowser(IntPtr hwnd)
        {
            Control c = Control.FromChildHandle(hwnd);
            if (c != null)
                return c is WebBrowser;

            return false;
        }

        /// <summary>
        /// Same lookup as IsWebBrowser, but it returns the control itself. The result is null when
        /// no control is found or when the control is not a WebBrowser.
        /// </summary>
        internal static Control GetWebBrowserFromChildHandle(IntPtr hwnd)
        {
            Control c = Control.FromChildHandle(hwnd);

            return c as WebBrowser;
        }


        /// <summary>
        /// Climbs the parent chain from hwnd until it meets a window whose WinForms control is an
        /// OBDELIXForm. It then stores that form's handle in FormHandle and returns true. An
        /// invalid or hidden start window returns false at once, and so does running out of
        /// parents. FormHandle is left unchanged on every false path.
        /// </summary>
        internal static bool IsObdelixFormHandle(IntPtr hwnd, ref IntPtr FormHandle)
        {
            IntPtr ParentHandle;

            Control fControl;
            ParentHandle = hwnd;
            // Only the start window is tested for visibility; its ancestors are climbed whether
            // visible or not.
            if (!WindowsAPI.IsWindow(ParentHandle) || ! WindowsAPI.IsWindowVisible(ParentHandle))
                return false;

            while (true)
            {
                // Control.FromHandle matches only the exact handle, unlike FromChildHandle, which
                // is why the climb is done by hand.
                fControl = Control.FromHandle(ParentHandle);


                // A native window has no control, so fControl is null, the is-test fails and the
                // loop moves on to the parent.
                if (fControl is OBDELIXForm)
                {
                    FormHandle = fControl.Handle;

                    return true;
                }

                // A zero parent ends the climb; without this check the loop would never stop on a
                // window tree that holds no OBDELIXForm.
                ParentHandle = WindowsAPI.GetParent(ParentHandle);
                if (ParentHandle == IntPtr.Zero)
                    return false;
            }
        }

        /// <summary>
        /// Fills RefreshPos with a window position taken from one of two sources. First it sends
        /// msgGetAppWindowPos to AHandle with an unmanaged WINDOWPOS buffer, and an
        /// obdelixMessageResult reply means the buffer holds the answer. Otherwise it sends
        /// msgNegotiateWindowPane with GetFullClientArea to each sibling of AHandle and converts
        /// the first usable rectangle with RectToWindowPos. It returns false, with RefreshPos
        /// untouched, when neither source answers.
        /// </summary>
        internal static bool GetRefreshPos(IntPtr AHandle, ref WindowsAPI.WINDOWPOS RefreshPos)
        {
            bool Result = false;
            // Only the size comes from the ref argument; its incoming contents are not copied into
            // the buffer.
            IntPtr RefreshPosPointer = Marshal.AllocHGlobal(Marshal.SizeOf(RefreshPos));
            if (SubclassMessages.msgGetAppWindowPos.SendMessage(AHandle, IntPtr.Zero, RefreshPosPointer) == (IntPtr)Utils.obdelixMessageResult)
            {
                RefreshPos = (WindowsAPI.WINDOWPOS)Marshal.PtrToStructure(RefreshPosPointer, typeof(WindowsAPI.WINDOWPOS));
                Result = true;
            }
            else
            {
                WindowsAPI.RECT Rect;
                // The rectangle is emptied once, before the loop, and the same buffer is reused
                // for every sibling. A sibling that writes nothing leaves it empty and is rejected
                // by IsRectEmpty, while a sibling that writes a non-empty rectangle is accepted
                // even without confirming.
                WindowsAPI.SetRectEmpty(out Rect);
                IntPtr RectPointer = Marshal.AllocHGlobal(Marshal.SizeOf(Rect));
                Marshal.StructureToPtr(Rect, RectPointer, false);
                // Starting from the first child of AHandle's parent visits AHandle's siblings in
                // z-order; the loop ends at the zero handle that closes the list.
                for (IntPtr NextWnd = WindowsAPI.GetWindow(WindowsAPI.GetParent(AHandle), WindowsAPI.GW_CHILD); (int)NextWnd > 0; NextWnd = WindowsAPI.GetWindow(NextWnd, WindowsAPI.GW_HWNDNEXT))
                {
                    // AHandle itself is skipped, so it is never asked to negotiate with itself.
                    if (NextWnd != AHandle)
                    {
                        int tmp = (int)SubclassMessages.msgNegotiateWindowPane.SendMessage(NextWnd, (IntPtr)(int)AppNegotiateFunctionCode.GetFullClientArea, RectPointer);
                        Rect = (WindowsAPI.RECT)Marshal.PtrToStructure(RectPointer, typeof(WindowsAPI.RECT));
                        if ((tmp == Utils.obdelixMessageResult) || !WindowsAPI.IsRectEmpty(ref Rect))
                        {
                            Result = true;
                            WindowsAPI.RectToWindowPos(Rect, ref RefreshPos);
                            // The first sibling that answers wins; later siblings are not asked.
                            break;
                        }
                    }
                }
                // RectPointer exists only in this fallback branch, so it is freed here, while
                // RefreshPosPointer is freed below after either branch.
                Marshal.FreeHGlobal(RectPointer);
            }
            Marshal.FreeHGlobal(RefreshPosPointer);
            
            return Result;
        }

        /// <summary>
        /// Maps the four dock positions to their English names. Any other value, such as an
        /// undefined cast, gives an empty string instead of throwing.
        /// </summary>
        internal static string DockPositionToString(ObdelixDockPosition position)
        {
            switch (position)
            {
                case (ObdelixDockPosition.dockLeft):
                    return ("Left");
                case (ObdelixDockPosition.dockTop):
                    return ("Top");
                case (ObdelixDockPosition.dockRight):
                    return ("Right");
                case (ObdelixDockPosition.dockBottom):
                    return ("Bottom");
            }
            return ("");
        }

        /// <summary>
        /// Nine layout values map to names spelled like their enum members. Unmapped values give an
        /// empty string, so callers can test for string.Empty.
        /// </summary>
        internal static string WindowLayoutToString(OBDELIXWindowLayout layout)
        {
            switch (layout)
            {
                case (OBDELIXWindowLayout.Left):
                    return ("Left");
                case (OBDELIXWindowLayout.Right):
                    return ("Right");
                case (OBDELIXWindowLayout.Top):
                    return ("Top");
                case (OBDELIXWindowLayout.Bottom):
                    return ("Bottom");
                case (OBDELIXWindowLayout.Client):
                    return ("Client");
                case (OBDELIXWindowLayout.DockLeft):
                    return ("DockLeft");
                case (OBDELIXWindowLayout.DockTop):
                    return ("DockTop");
                case (OBDELIXWindowLayout.DockRight):
                    return ("DockRight");
                case (OBDELIXWindowLayout.DockBottom):
                    return ("DockBottom");
            }
            return ("");
        }

        /// <summary>
        /// Unpacks a COLORREF from GetSysColor, which keeps red in the low byte, green in the next
        /// byte and blue in the third, and drops the high byte. For example, 0x00FF8040 gives
        /// R=0x40, G=0x80 and B=0xFF, so the result is FromArgb(64, 128, 255) with full alpha.
        /// </summary>
        internal static System.Drawing.Color GetSystemColor(int index)
        {
            uint color;

            color = WindowsAPI.GetSysColor(index);

            int R = ((int)(byte)(color) & 255); //GetRValue(color);
            int G = ((int)(color >> 8) & 255); //GetGValue(color);
            int B = ((int)(color >> 16) & 255); //GetBValue(color);

            return System.Drawing.Color.FromArgb(R, G, B);
        }

        /// <summary>
        /// Moves each channel toward 255 by percent of its remaining distance. For example, R=55
        /// and percent=50 give 255-55=200, MulDiv(200, 50, 100)=100, so R becomes 155. A percent of
        /// 0 keeps the color and 100 gives white.
        /// </summary>
        internal static Color LighterColor(Color color, int percent)
        {
            // Changes the brightness of a color by the percentage specified. Here is 
            // where the color bending actually occurrs. This function does not calculate
            // values are greater than 255 or are less than 0. it assumes the value specified
            // by the percentage is valid.

            int R = color.R;
            int G = color.G;
            int B = color.B;

            // The channels are lifted separately, each by its own remaining distance, so dark
            // channels move further than bright ones.
            R += WindowsAPI.MulDiv(255 - R, percent, 100);
            G += WindowsAPI.MulDiv(255 - G, percent, 100);
            B += WindowsAPI.MulDiv(255 - B, percent, 100);

            // Color.FromArgb with three arguments sets alpha to 255; it throws ArgumentException
            // if any channel falls outside 0 to 255.
            return System.Drawing.Color.FromArgb(R, G, B);
        }

        /// <summary>
        /// Scales each channel down by percent of its own value. For example, R=200 and percent=25
        /// give 200-50=150. A percent of 0 leaves the color as it is, 100 gives black, and zero
        /// channels stay zero.
        /// </summary>
        internal static Color DarkerColor(Color color, int percent)
        {
            // Changes the brightness of a color by the percentage specified. Here is 
            // where the color bending actually occurrs. This function does not calculate
            // values are greater than 255 or are less than 0. it assumes the value specified
            // by the percentage is valid.

            int R = color.R;
            int G = color.G;
            int B = color.B;

            R -= WindowsAPI.MulDiv(R, percent, 100);
            G -= WindowsAPI.MulDiv(G, percent, 100);
            B -= WindowsAPI.MulDiv(B, percent, 100);

            return System.Drawing.Color.FromArgb(R, G, B);
        }

        /// <summary>
        /// Sends WM_PAINT to a visible window and then recurses into each of its children in
        /// z-order, so the whole visible subtree gets the message, each parent before its children.
        /// A hidden window is skipped together with its entire subtree. Recursion depth equals the
        /// nesting depth of the window tree.
        /// </summary>
        internal static void PaintAll(IntPtr StartWnd)
        {
            if (WindowsAPI.IsWindowVisible(StartWnd))
            {
                // SendMessage returns only after the window procedure has handled the message, so
                // windows are painted one after another, never in parallel.
                WindowsAPI.SendMessage(StartWnd, (int)WindowsAPI.Messages.WM_PAINT, IntPtr.Zero, IntPtr.Zero);
                for (IntPtr NextWnd = WindowsAPI.GetWindow(StartWnd, WindowsAPI.GW_CHILD); (int)NextWnd > 0; NextWnd = WindowsAPI.GetWindow(NextWnd, WindowsAPI.GW_HWNDNEXT))
                    PaintAll(NextWnd);
            }
        }

        /// <summary>
        /// Packs two message parameters into an ObdelixMessageCluster in unmanaged memory and posts
        /// its address to handle as msgObdelixCommand, with obdelixPostMessageCmd as wParam.
        /// Ownership of the block passes to the receiver, which releases it through
        /// ReceiveMessageCluster. When handle is not a window, the block is freed here instead.
        /// Posting lets the caller return before the receiver runs.
        /// </summary>
        internal static void SendMessageCluster(IntPtr handle, IntPtr wParam, IntPtr lParam)
        {
            ObdelixMessageCluster messageCluster = new ObdelixMessageCluster();
            messageCluster.wParam = wParam;
            messageCluster.lParam = lParam;

            IntPtr ptrMessageCluster = Marshal.AllocHGlobal(Marshal.SizeOf(messageCluster));
            // The struct is copied into the block because a posted message is handled later, after
            // this method's locals are gone.
            Marshal.StructureToPtr(messageCluster, ptrMessageCluster, false);

            if (WindowsAPI.IsWindow(handle))
                WindowsAPI.PostMessage(handle, (int)SubclassMessages.msgObdelixCommand, new IntPtr((int)ObdelixCommand.obdelixPostMessageCmd), ptrMessageCluster);
            else
                Marshal.FreeHGlobal(ptrMessageCluster);
        }

        /// <summary>
        /// Counterpart of SendMessageCluster. It copies the two fields out of the block addressed
        /// by msg.LParam and then frees that block, so it must be called exactly once per posted
        /// message. A zero LParam yields two zero outputs and frees nothing.
        /// </summary>
        internal static void ReceiveMessageCluster(Message msg, out IntPtr wParam, out IntPtr lParam)
        {
            // Both outputs are assigned first, so the out parameters are set even on the
            // zero-LParam path.
            wParam = IntPtr.Zero;
            lParam = IntPtr.Zero;

            if (msg.LParam != IntPtr.Zero)
            {
                ObdelixMessageCluster messageCluster = (ObdelixMessageCluster)Marshal.PtrToStructure(
                                                        msg.LParam, typeof(ObdelixMessageCluster));

                wParam = messageCluster.wParam;
                lParam = messageCluster.lParam;

                // This frees the block from SendMessageCluster's AllocHGlobal; a second call for
                // the same message would free the same block twice.
                Marshal.FreeHGlobal(msg.LParam);
            }
        }



        /// <summary>
        /// Returns true when the two strings are equal after trimming surrounding white space,
        /// ignoring case under OBDELIXCultureInfo; for example, " Top " and "top" match. A null
        /// argument throws NullReferenceException from Trim.
        /// </summary>
        public static bool CompareOBDELIXStrings(String str1, String str2)
        {
            if (string.Compare(str1.Trim(), str2.Trim(), true, OBDELIXCultureInfo) == 0)
                return true;
            else return false;
        }

        /// <summary>
        /// Defaults to the invariant culture so comparisons do not depend on the user's locale;
        /// reassigning it changes CompareOBDELIXStrings for every caller.
        /// </summary>
        public static CultureInfo OBDELIXCultureInfo = CultureInfo.InvariantCulture;

        /// <summary>
        /// The resource name prefix is a fixed literal, not derived from the assembly at run time,
        /// so it must be kept in step with the embedded resource names.
        /// </summary>
        internal static string GetResourcePath()
        {
            return "ObroVik.WD.Resources";
        }

        /// <summary>
        /// Copies the sixteen listed members from Src to Dst one by one. Any member of
        /// AppWindowProperty not listed here keeps Dst's old value. Dst is passed by ref, so the
        /// assignments reach the caller's variable even when the type is a struct.
        /// </summary>
        internal static void CopyAppWindowProperty(ref AppWindowProperty Dst, AppWindowProperty Src)
        {
            Dst.WindowHandle = Src.WindowHandle;
            Dst.Offset = Src.Offset;
            Dst.VisibleState = Src.VisibleState;
            Dst.HostHandle = Src.HostHandle;
            Dst.Layout = Src.Layout;
            Dst.ItemType = Src.ItemType;
            Dst.ContainerType = Src.ContainerType;
            Dst.HostVersion = Src.HostVersion;
            Dst.Splitter = Src.Splitter;
            Dst.Caption = Src.Caption;
            Dst.ReceiverHandle = Src.ReceiverHandle;
            Dst.EmulateWindowHandle = Src.EmulateWindowHandle;
            Dst.AlwaysShowHeader = Src.AlwaysShowHeader;
            Dst.CloseButton = Src.CloseButton;
            Dst.SplitterButton = Src.SplitterButton;
            Dst.RegionBorder = Src.RegionBorder;
        }

        /// <summary>
        /// Sends or posts one message to each direct child of HWNDParent that passes three tests.
        /// Its class name must contain "TadxReceiverWindow" or "WindowsForms", ignoring case. Its
        /// class must also contain WindowClass and its caption must contain WindowName, and it must
        /// not be ExcludedHandle. An empty WindowClass or WindowName matches anything.
        /// Grandchildren are not searched. With MakePostMessage the call does not wait; otherwise
        /// each target handles the message before the next window is visited.
        /// </summary>
        internal static void SendMessageFindWindows(IntPtr HWNDParent, IntPtr ExcludedHandle, string WindowName, string WindowClass, int Msg, IntPtr wparam, IntPtr lparam, bool MakePostMessage)
        {
            Log.AddMessage(".NET SendMessageFindWindows");
            // One buffer serves both GetClassName and GetWindowText; each call overwrites it, and
            // the 255 limit caps how many characters are read.
            StringBuilder WindowTextBuilder = new StringBuilder(255);
            string TempWindowClass = string.Empty;
            string TempWindowName = string.Empty;
            
            IntPtr NextWnd = WindowsAPI.GetWindow(HWNDParent, WindowsAPI.GW_CHILD);
            while ((int)NextWnd > 0)
            {
                // Reset for each window so a failed read does not reuse the previous window's
                // text.
                TempWindowClass = string.Empty;
                TempWindowName = string.Empty;

                if (WindowsAPI.GetClassName(NextWnd, WindowTextBuilder, 255) > 0)
                    TempWindowClass = WindowTextBuilder.ToString();

                // Case-insensitive prefilter done by upper-casing both sides; windows that fail it
                // are skipped before their caption is even read.
                if (TempWindowClass.ToUpper().IndexOf("TadxReceiverWindow".ToUpper()) < 0 && TempWindowClass.ToUpper().IndexOf("WindowsForms".ToUpper()) < 0)
                {
                    NextWnd = WindowsAPI.GetWindow(NextWnd, WindowsAPI.GW_HWNDNEXT);
                    continue;
                }
                if (WindowsAPI.GetWindowText(NextWnd, WindowTextBuilder, 255) > 0)
                    TempWindowName = WindowTextBuilder.ToString();

                // This test is case-sensitive, unlike the prefilter. For example, a WindowClass of
                // "windowsforms" would match no class that passed the prefilter as
                // "WindowsForms10...".
                bool FindClass = TempWindowClass.IndexOf(WindowClass) >= 0 || WindowClass == string.Empty;
                bool FindName = TempWindowName.IndexOf(WindowName) >= 0 || WindowName == string.Empty;

                // FindName != false is the same as FindName, so a window is targeted only when the
                // class test, the caption test and the exclusion all pass.
                if (FindClass && FindName != false && NextWnd != ExcludedHandle)
                {
                    if (MakePostMessage)
                    {
                        WindowsAPI.PostMessage(NextWnd, Msg, wparam, lparam);
                    }
                    else
                    {
                        WindowsAPI.SendMessage(NextWnd, Msg, wparam, lparam);
                    }
                }
                NextWnd = WindowsAPI.GetWindow(NextWnd, WindowsAPI.GW_HWNDNEXT);
            }
        }

        /// <summary>
        /// Scans the direct children of HWNDParent for a window whose class contains WindowClass,
        /// whose caption contains WindowName and which belongs to the current process. The latest
        /// such window is kept as a fallback, but the first visible one ends the scan, so a visible
        /// match beats hidden ones found earlier. Zero means no match.
        /// </summary>
        internal static IntPtr FindMainWindowInProcess(IntPtr HWNDParent, string WindowName, string WindowClass)
        {
            IntPtr TempResult = IntPtr.Zero;
            string TempWindowClass = string.Empty;
            string TempWindowName = string.Empty;

            uint processID;

            for (IntPtr NextWnd = WindowsAPI.GetWindow(HWNDParent, WindowsAPI.GW_CHILD); (int)NextWnd > 0; NextWnd = WindowsAPI.GetWindow(NextWnd, WindowsAPI.GW_HWNDNEXT))
            {
                TempWindowName = WindowsAPI.GetWindowText(NextWnd);
                TempWindowClass = WindowsAPI.GetClassName(NextWnd);

                bool FindClass = TempWindowClass.IndexOf(WindowClass) >= 0 || WindowClass == string.Empty;
                bool FindName = TempWindowName.IndexOf(WindowName) >= 0 || WindowName == string.Empty;
                if (!(FindClass && FindName))
                    continue;

                // The process test is done after the cheaper string tests, so only windows that
                // already match by name and class are checked.
                WindowsAPI.GetWindowThreadProcessId(NextWnd, out processID);
                if (WindowsAPI.GetCurrentProcessId() != processID)
                    continue;
                
                TempResult = NextWnd;
                if (WindowsAPI.IsWindowVisible(TempResult))
                    break;
            }

            return TempResult;
        }

        /// <summary>
        /// Same scan with a choice. With MustVisible false, the first match in the current process
        /// is returned at once. With MustVisible true, it behaves like the three-argument overload
        /// and prefers a visible match.
        /// </summary>
        internal static IntPtr FindMainWindowInProcess(IntPtr HWNDParent, string WindowName, string WindowClass, bool MustVisible)
        {
            IntPtr TempResult = IntPtr.Zero;
            string TempWindowClass = string.Empty;
            string TempWindowName = string.Empty;

            uint processID;

            for (IntPtr NextWnd = WindowsAPI.GetWindow(HWNDParent, WindowsAPI.GW_CHILD); (int)NextWnd > 0; NextWnd = WindowsAPI.GetWindow(NextWnd, WindowsAPI.GW_HWNDNEXT))
            {
                TempWindowName = WindowsAPI.GetWindowText(NextWnd);
                TempWindowClass = WindowsAPI.GetClassName(NextWnd);
                
                bool FindClass = TempWindowClass.IndexOf(WindowClass) >= 0 || WindowClass == string.Empty;
                bool FindName = TempWindowName.IndexOf(WindowName) >= 0 || WindowName == string.Empty;
                if (!(FindClass && FindName))
                    continue;
                WindowsAPI.GetWindowThreadProcessId(NextWnd, out processID);
                if (WindowsAPI.GetCurrentProcessId() != processID)
                    continue;
                TempResult = NextWnd;
                // The && binds tighter than ||, so this reads as (MustVisible and visible) or not
                // MustVisible.
                if (MustVisible && WindowsAPI.IsWindowVisible(TempResult) || !MustVisible)
                    break;
            }

            return TempResult;
        }

        /// <summary>
        /// Depth-first search for the first child whose class name and caption begin with
        /// WindowClass and WindowName. This is a stricter test than the anywhere-in-string test of
        /// the other finders: "AfxWnd" matches "AfxWndW" but not "xAfxWnd". With detail true, each
        /// non-matching child's subtree is searched before its next sibling; otherwise only direct
        /// children are checked. Zero means no match.
        /// </summary>
        internal static IntPtr FindExactChildWindow(IntPtr HWNDParent, string WindowName, string WindowClass, bool detail)
        {
            StringBuilder WindowTextBuilder = new StringBuilder(255);
            string TempWindowClass = string.Empty;
            IntPtr TempResult = IntPtr.Zero;
            IntPtr Result = IntPtr.Zero;
            string TempWindowName = string.Empty;

            for (IntPtr NextWnd = WindowsAPI.GetWindow(HWNDParent, WindowsAPI.GW_CHILD); (int)NextWnd > 0; NextWnd = WindowsAPI.GetWindow(NextWnd, WindowsAPI.GW_HWNDNEXT))
            {
                // With an empty WindowName the caption is never read, because FindName is true
                // anyway.
                if (WindowName != string.Empty)
                {
                    if (WindowsAPI.GetWindowText(NextWnd, WindowTextBuilder, 255) > 0)
                        TempWindowName = WindowTextBuilder.ToString();
                }

                if (WindowsAPI.GetClassName(NextWnd, WindowTextBuilder, 255) > 0)
                    TempWindowClass = WindowTextBuilder.ToString();

                // IndexOf(...) == 0 is the prefix test; an empty WindowClass also passes, because
                // IndexOf of an empty string returns 0.
                bool FindClass = TempWindowClass.IndexOf(WindowClass) == 0 || WindowClass == string.Empty;
                bool FindName = TempWindowName.IndexOf(WindowName) == 0 || WindowName == string.Empty;

                if (FindClass && FindName)
                {
                    TempResult = NextWnd;
                    Result = TempResult;
                    break;
                }
                if (detail)
                {
                    // Recursion keeps detail true, so the whole subtree below this child is
                    // searched before the next sibling.
                    TempResult = FindExactChildWindow(NextWnd, WindowName, WindowClass, true);
                    if ((int)TempResult > 0)
                    {
                        Result = TempResult;
                        break;
                    }
                }
            }
            TempResult = Result;
            return TempResult;
        }

        /// <summary>
        /// Forwards with findVisibleWindow false, so hidden children are also candidates and the
        /// nested searches see them too.
        /// </summary>
        internal static IntPtr FindChildWindow(IntPtr HWNDParent, string WindowName, string WindowClass, string ExcludeChildWindowClass, bool detail)
        {
            return FindChildWindowV(HWNDParent, WindowName, WindowClass, ExcludeChildWindowClass, detail, false);
        }
        
        /// <summary>
        /// Searches the children of HWNDParent for a window whose class and caption contain
        /// WindowClass and WindowName. It can descend into subtrees (detail) and can skip hidden
        /// windows (findVisibleWindow). A match is remembered in Result, but the scan stops early
        /// only under one rule. With no ExcludeChildWindowClass, it stops when the match is
        /// visible. With a plain ExcludeChildWindowClass, it stops when the match has no direct
        /// child of that class; with a "#" prefix, when the match does have a direct child of the
        /// class named after "#". If no match stops the scan, the last remembered candidate is
        /// returned.
        /// </summary>
        internal static IntPtr FindChildWindowV(IntPtr HWNDParent, string WindowName, string WindowClass, string ExcludeChildWindowClass, bool detail, bool findVisibleWindow)
        {
            StringBuilder WindowTextBuilder = new StringBuilder(255);
            string TempWindowClass = string.Empty;
            IntPtr TempResult = IntPtr.Zero;
            IntPtr Result = IntPtr.Zero;
            string TempWindowName = string.Empty;
            string TempWindowCaption = string.Empty;
            
            for (IntPtr NextWnd = WindowsAPI.GetWindow(HWNDParent, WindowsAPI.GW_CHILD); (int)NextWnd > 0; NextWnd = WindowsAPI.GetWindow(NextWnd, WindowsAPI.GW_HWNDNEXT))
            {
                // The && binds tighter than ||, so with findVisibleWindow false every child is
                // examined, hidden or not.
                if (findVisibleWindow && WindowsAPI.IsWindowVisible(NextWnd) || !findVisibleWindow)
                {
                    if (WindowName != string.Empty)
                    {
                        if (WindowsAPI.GetWindowText(NextWnd, WindowTextBuilder, 255) > 0)
                            TempWindowName = WindowTextBuilder.ToString();
                    }

                    if (WindowsAPI.GetClassName(NextWnd, WindowTextBuilder, 255) > 0)
                        TempWindowClass = WindowTextBuilder.ToString();

                    bool FindClass = TempWindowClass.IndexOf(WindowClass) >= 0 || WindowClass == string.Empty;
                    bool FindName = TempWindowName.IndexOf(WindowName) >= 0 || WindowName == string.Empty;

                    if (FindClass && FindName)
                    {
                        TempResult = NextWnd;
                        Result = TempResult;
                        if (ExcludeChildWindowClass != string.Empty)
                        {
                            // if excludechildwindowClass exist 
                            if (ExcludeChildWindowClass.IndexOf("#") == 0)
                            {
                                // For example, "#AfxWndW" becomes "AfxWndW" after Remove(0, 1).
                                // The match then stops the scan only if it has a direct child of
                                // that class, so "#" turns the exclusion into a requirement.
                                TempWindowCaption = ExcludeChildWindowClass;
                                TempWindowCaption = TempWindowCaption.Remove(0, 1);

                                // The nested check is one level deep (detail false) with no
                                // exclusion of its own, and it inherits the visibility filter.
                                if ((int)FindChildWindowV(NextWnd, string.Empty, TempWindowCaption, string.Empty, false, findVisibleWindow) > 0)
                                    break;
                            }
                            else
                                if (!((int)FindChildWindowV(NextWnd, string.Empty, ExcludeChildWindowClass, string.Empty, false, findVisibleWindow) > 0))
                                    break;
                        }
                        else
                            if (WindowsAPI.IsWindowVisible(TempResult))
                                break;
                    }
                    else
                    {
                        // Only non-matching windows are descended into; a matching window's own
                        // children are never searched as candidates.
                        if (detail)
                        {
                            TempResult = FindChildWindowV(NextWnd, WindowName, WindowClass, ExcludeChildWindowClass, true, findVisibleWindow);
                            if ((int)TempResult > 0)
                            {
                                Result = TempResult;
                                // A nested result is remembered even when hidden, but only a
                                // visible one stops the scan, so a later sibling can still replace
                                // it.
                                if (WindowsAPI.IsWindowVisible(TempResult))
                                    break;
                            }
                        }
                    }
                }
            }
            TempResult = Result;
            
            return TempResult;
        }
            
        /// <summary>
        /// Uses the same matching and stopping rules as FindChildWindowV, without the visibility
        /// filter, and adds a third test: the child's GWL_ID must equal ControlID, with 0 accepting
        /// any ID. The exclusion checks on a match's children pass ControlID along as well, so a
        /// "#" requirement is met only by a child carrying the same control ID.
        /// </summary>
        internal static IntPtr FindChildWindowWithControlID(IntPtr HWNDParent, string WindowName, string WindowClass, string ExcludeChildWindowClass, bool detail, int ControlID)
        {
            StringBuilder WindowTextBuilder = new StringBuilder(255);
            string TempWindowClass = string.Empty;
            IntPtr TempResult = IntPtr.Zero;
            IntPtr Result = IntPtr.Zero;
            string TempWindowName = string.Empty;
            string TempWindowCaption = string.Empty;
            int FoundControlID;

            for (IntPtr NextWnd = WindowsAPI.GetWindow(HWNDParent, WindowsAPI.GW_CHILD); (int)NextWnd > 0; NextWnd = WindowsAPI.GetWindow(NextWnd, WindowsAPI.GW_HWNDNEXT))
            {
                if (WindowName != string.Empty)
                {
                    if (WindowsAPI.GetWindowText(NextWnd, WindowTextBuilder, 255) > 0)
                        TempWindowName = WindowTextBuilder.ToString();
                }

                if (WindowsAPI.GetClassName(NextWnd, WindowTextBuilder, 255) > 0)
                    TempWindowClass = WindowTextBuilder.ToString();

                // GWL_ID reads the child window's identifier; it is cast to int so it compares
                // directly with ControlID.
                FoundControlID = (int)WindowsAPI.GetWindowLongCheckUnicode(NextWnd, WindowsAPI.GWL_ID);

                bool FindClass = TempWindowClass.IndexOf(WindowClass) >= 0 || WindowClass == string.Empty;
                bool FindName = TempWindowName.IndexOf(WindowName) >= 0 || WindowName == string.Empty;
                // ControlID 0 turns this test off, so with 0 the method searches like
                // FindChildWindowV with findVisibleWindow false.
                bool FindControlID = FoundControlID == ControlID || ControlID == 0;
                
                if (FindClass && FindName && FindControlID)
                {
                    TempResult = NextWnd;
                    Result = TempResult;
                    if (ExcludeChildWindowClass != string.Empty)
                    {
                        // if excludechildwindowClass exist 
                        if (ExcludeChildWindowClass.IndexOf("#") == 0)
                        {
                            TempWindowCaption = ExcludeChildWindowClass;
                            TempWindowCaption = TempWindowCaption.Remove(0, 1);

                            if ((int)FindChildWindowWithControlID(NextWnd, string.Empty, TempWindowCaption, string.Empty, false, ControlID) > 0)
                                break;
                        }
                        else
                            if (!((int)FindChildWindowWithControlID(NextWnd, string.Empty, ExcludeChildWindowClass, string.Empty, false, ControlID) > 0))
                                break;
                    }
                    else
                        if (WindowsAPI.IsWindowVisible(TempResult))
                            break;
                }
                else
                {
                    if (detail)
                    {
                        // Recursion passes detail true and the same ControlID, so a deep hit must
                        // match the ID too.
                        TempResult = FindChildWindowWithControlID(NextWnd, WindowName, WindowClass, ExcludeChildWindowClass, true, ControlID);
                        if ((int)TempResult > 0)
                        {
                            Result = TempResult;
                            if (WindowsAPI.IsWindowVisible(TempResult))
                                break;
                        }
                    }
                }
            }
            TempResult = Result;

            return TempResult;
        }
        
        /// <summary>
        /// Depth-first search that returns the very first window, checking each child before its
        /// subtree, whose class and caption contain the given strings. Unlike FindChildWindowV, it
        /// ignores visibility and has no exclusion rule. It reads names through the
        /// string-returning WindowsAPI overloads instead of a shared buffer.
        /// </summary>
        internal static IntPtr FindAnyChildWindow(IntPtr HWNDParent, string WindowName, string WindowClass, bool detail)
        {
            IntPtr TempResult = IntPtr.Zero;
            IntPtr Result = IntPtr.Zero;
            string TempWindowClass = string.Empty;
            string TempWindowName = string.Empty;
            
            for (IntPtr NextWnd = WindowsAPI.GetWindow(HWNDParent, WindowsAPI.GW_CHILD); (int)NextWnd > 0; NextWnd = WindowsAPI.GetWindow(NextWnd, WindowsAPI.GW_HWNDNEXT))
            {
                // With an empty WindowName the caption is not read, since FindName is true
                // regardless.
                if (WindowName != string.Empty)
                    TempWindowName = WindowsAPI.GetWindowText(NextWnd);

                TempWindowClass = WindowsAPI.GetClassName(NextWnd);

                bool FindClass = TempWindowClass.IndexOf(WindowClass) >= 0 || WindowClass == string.Empty;
                bool FindName = TempWindowName.IndexOf(WindowName) >= 0 || WindowName == string.Empty;

                if (FindClass && FindName)
                {
                    TempResult = NextWnd;
                    Result = NextWnd;
                    break;
                }
                
                if (detail)
                {
                    TempResult = FindAnyChildWindow(NextWnd, WindowName, WindowClass, true);
                    if ((int)TempResult > 0)
                    {
                        Result = TempResult;
                        break;
                    }
                }
            }
            TempResult = Result;

            return TempResult;
        }

        
        /// <summary>
        /// Reads up to 255 characters of the class name; a failed call, for example on an invalid
        /// handle, gives an empty string.
        /// </summary>
        internal static string GetWindowClassName(IntPtr HWNDWindow)
        {
            StringBuilder WindowTextBuilder = new StringBuilder(255);
            if (WindowsAPI.GetClassName(HWNDWindow, WindowTextBuilder, 255) > 0)
                return WindowTextBuilder.ToString();
            else
                return string.Empty;
        }

        /// <summary>
        /// Searches for a window whose class and caption contain the given strings and which
        /// replies to msgWMIGetControl with exactly ControlHandle. A window that passes the name
        /// and class test but gives a different reply is neither returned nor descended into.
        /// Windows that fail the name and class test are searched recursively. The first confirmed
        /// hit wins, and zero means none.
        /// </summary>
        internal static IntPtr FindEmulateWindow(IntPtr Parent, string WindowName, string WindowClass, IntPtr ControlHandle)
        {
            StringBuilder WindowTextBuilder = new StringBuilder(255);
            IntPtr Result = IntPtr.Zero;
            string TempWindowClass = string.Empty;
            string TempWindowName = string.Empty;

            for (IntPtr NextWnd = WindowsAPI.GetWindow(Parent, WindowsAPI.GW_CHILD); (int)NextWnd > 0; NextWnd = WindowsAPI.GetWindow(NextWnd, WindowsAPI.GW_HWNDNEXT))
            {
                // Unlike the other finders, the caption is read for every window, even when
                // WindowName is empty.
                if (WindowsAPI.GetWindowText(NextWnd, WindowTextBuilder, 255) > 0)
                    TempWindowName = WindowTextBuilder.ToString();

                if (WindowsAPI.GetClassName(NextWnd, WindowTextBuilder, 255) > 0)
                    TempWindowClass = WindowTextBuilder.ToString();

                bool FindClass = TempWindowClass.IndexOf(WindowClass) >= 0 || WindowClass == string.Empty;
                bool FindName = TempWindowName.IndexOf(WindowName) >= 0 || WindowName == string.Empty;

                if (FindClass && FindName)
                {
                    // The reply is compared as a handle, so only an exact match with ControlHandle
                    // selects this window.
                    if (WindowsAPI.SendMessage(NextWnd, (int)SubclassMessages.msgWMIGetControl, IntPtr.Zero, IntPtr.Zero) == ControlHandle)
                    {
                        Result = NextWnd;
                        return Result;
                    }
                }
                else
                {
                    // An early return passes a deep hit straight up through every level of
                    // recursion.
                    Result = FindEmulateWindow(NextWnd, WindowName, WindowClass, ControlHandle);
                    if (Result != IntPtr.Zero)
                        return Result;
                }
            }
            return Result;
        }

        /// <summary>
        /// Builds a backslash-separated chain of class names from the ancestor just below
        /// HostHandle down to WindowHandle, climbing with GetParent and prepending each name. For
        /// example, class C under B under A under HostHandle gives "A\B\C". HostHandle's own class
        /// is never included. If HostHandle is not an ancestor, the climb runs up to the top-level
        /// window, and a zero WindowHandle gives an empty string.
        /// </summary>
        public static string GetWindowPath(IntPtr HostHandle, IntPtr WindowHandle)
        {
            string Result = string.Empty;

            IntPtr TempWindowHandle = WindowHandle;
            while ((int)TempWindowHandle > 0)
            {
                Result = WindowsAPI.GetClassName(TempWindowHandle).Trim() + "\\" + Result;
                TempWindowHandle = WindowsAPI.GetParent(TempWindowHandle);
                if ((int)TempWindowHandle == 0 || TempWindowHandle == HostHandle)
                    break;
            }

            // Each step appends a separator after its class name, so the first step leaves a
            // trailing one; Trim removes it along with any leading one.
            return Result.Trim(new char[] { '\\' });
        }

        /// <summary>
        /// Depth-first search for a descendant whose class-name path from HWNDParent, built up in
        /// FoundWindowPath, equals FindWindowPath exactly and case-sensitively. Paths end with a
        /// separator; for example, "rctrl_renwnd32\AfxWndW\" means an AfxWndW child of an
        /// rctrl_renwnd32 child. Callers here start with an empty FoundWindowPath. With ChildAssist
        /// false, the first path match is returned. With ChildAssist true, a match without children
        /// is remembered and the scan goes on among its siblings, but any hit reported from a
        /// subtree ends the search.
        /// </summary>
        internal static IntPtr FindWindowFromPath(IntPtr HWNDParent, string FindWindowPath, ref string FoundWindowPath, bool ChildAssist)
        {
            IntPtr Result = IntPtr.Zero;
            IntPtr TempResult = IntPtr.Zero;
            StringBuilder WindowTextBuilder = new StringBuilder(255);
            string TempWindowPath = string.Empty;
            IntPtr FirstOccurence = IntPtr.Zero;

            Result = WindowsAPI.GetWindow(HWNDParent, WindowsAPI.GW_CHILD);
            while ((int)Result > 0)
            {
                // Saves the path of the parent level so it can be restored before moving to the
                // next sibling.
                TempWindowPath = FoundWindowPath;
                // If GetClassName fails, the path is not extended, so this window's subtree is
                // compared against the parent's path.
                if (WindowsAPI.GetClassName(Result, WindowTextBuilder, 255) > 0)
                    FoundWindowPath = FoundWindowPath + WindowTextBuilder.ToString() + "\\";
                // The (int)Result > 0 part always holds inside this loop; the deciding test is the
                // path equality.
                if (FoundWindowPath == FindWindowPath && (int)Result > 0)
                {
                    FirstOccurence = Result;
                    if (!ChildAssist)
                        break;
                    // With ChildAssist, a match is final only if it has at least one child; a
                    // childless match stays in FirstOccurence and can be replaced by a later
                    // match.
                    if ((int)WindowsAPI.GetWindow(FirstOccurence, WindowsAPI.GW_CHILD) > 0)
                        break;
                }
                // Recursion shares FoundWindowPath by ref, so the subtree sees this window's path
                // as its prefix.
                TempResult = FindWindowFromPath(Result, FindWindowPath, ref FoundWindowPath, ChildAssist);
                if ((int)TempResult > 0)
                {
                    FirstOccurence = TempResult;
                    // On a hit from the subtree the restore below is skipped, so FoundWindowPath
                    // keeps the matched path for the caller.
                    break;
                }
                Result = WindowsAPI.GetWindow(Result, WindowsAPI.GW_HWNDNEXT);
                // Restores the parent-level path; after a search with no hit, FoundWindowPath is
                // back to its starting value.
                FoundWindowPath = TempWindowPath;
            }
            return FirstOccurence;
        }

        /// <summary>
        /// Follows a fixed chain of one-level FindChildWindow steps. It finds an "rctrl_renwnd32"
        /// child of the host, then an AfxWnd-family child whose exact name depends on FHostVersion,
        /// then a "Shell Embedding" child. Versions other than 9, 10, 11, 12 and 14 leave the
        /// result zero, and a window that is found but hidden is also reported as zero.
        /// </summary>
        internal static IntPtr GetInternetExplorerServerWindow(int FHostVersion, IntPtr FHostHandle)
        {
            IntPtr FWndResult = IntPtr.Zero;
            IntPtr HTMLViewWindow = IntPtr.Zero;
            if (FHostVersion == 9)
            {
                HTMLViewWindow = FindChildWindow(FHostHandle, string.Empty, "rctrl_renwnd32", string.Empty, false);
                // Matching is by substring, so for version 9 the name "AfxWnd" also accepts
                // "AfxWndA" or "AfxWndW", whichever child is found first.
                HTMLViewWindow = FindChildWindow(HTMLViewWindow, string.Empty, "AfxWnd", string.Empty, false);

                FWndResult = FindChildWindow(HTMLViewWindow, string.Empty, "Shell Embedding", string.Empty, false);
            }
            if (FHostVersion == 10)
            {
                HTMLViewWindow = FindChildWindow(FHostHandle, string.Empty, "rctrl_renwnd32", string.Empty, false);
                HTMLViewWindow = FindChildWindow(HTMLViewWindow, string.Empty, "AfxWndA", string.Empty, false);

                FWndResult = FindChildWindow(HTMLViewWindow, string.Empty, "Shell Embedding", string.Empty, false);
            }
            if (FHostVersion == 11)
            {
                HTMLViewWindow = FindChildWindow(FHostHandle, string.Empty, "rctrl_renwnd32", string.Empty, false);
                HTMLViewWindow = FindChildWindow(HTMLViewWindow, string.Empty, "AfxWndW", string.Empty, false);

                FWndResult = FindChildWindow(HTMLViewWindow, string.Empty, "Shell Embedding", string.Empty, false);
            }
            if (FHostVersion == 12 || FHostVersion == 14)
            {
                HTMLViewWindow = FindChildWindow(FHostHandle, string.Empty, "rctrl_renwnd32", string.Empty, false);
                HTMLViewWindow = FindChildWindow(HTMLViewWindow, string.Empty, "AfxWndW", string.Empty, false);

                FWndResult = FindChildWindow(HTMLViewWindow, string.Empty, "Shell Embedding", string.Empty, false);
            }

            // Visibility is checked only on the final window, not on the intermediate containers.
            if ((int)FWndResult > 0 && !WindowsAPI.IsWindowVisible(FWndResult)) FWndResult = IntPtr.Zero;

            return FWndResult;
        }

        
        /// <summary>
        /// Checks whether WindowHandle sits where the expected window for ItemType sits. It builds
        /// WindowHandle's class path below HostHandle with GetWindowPath and returns true when that
        /// path occurs anywhere inside a fixed expected path. A partial path such as just the first
        /// segment of the OeMail path therefore also counts. Only the five listed item types have
        /// an expected path; any other type leaves it empty and gives false. HostVersion is not
        /// read.
        /// </summary>
        internal static bool AppWindowExists(int HostVersion, ObdelixItemType ItemType, IntPtr HostHandle, IntPtr WindowHandle)
        {
            string TempAppWindowPath = string.Empty;
            switch (ItemType)
            {
                case ObdelixItemType.OeMail:
                    TempAppWindowPath = "Outlook Express Message View\\Outlook Express Message List\\ATL:SysListView32";
                    break;
                case ObdelixItemType.OeFolderList:
                    TempAppWindowPath = "Outlook Express Navigation Pane\\ToolbarWindow32\\ThorTreeViewWndClass";
                    break;
                case ObdelixItemType.OeContacts:
                    TempAppWindowPath = "Outlook Express Navigation Pane\\Outlook Express Pane Frame\\Outlook Express Address Book Control";
                    break;
                case ObdelixItemType.OePreviewPane:
                    TempAppWindowPath = "Outlook Express Message View\\ME_DocHost\\##MimeEdit_Server";
                    break;
                case ObdelixItemType.OeMailInspector:
                    TempAppWindowPath = "ME_DocHost";
                    break;
            }

            // An empty path, for example from a zero WindowHandle, gives false rather than
            // matching, because IndexOf of an empty string would return 0.
            string TempCtrlPath = GetWindowPath(HostHandle, WindowHandle);
            if (TempCtrlPath != string.Empty)
                return TempAppWindowPath.IndexOf(TempCtrlPath) >= 0;
            else
                return false;
        }

        /// <summary>
        /// Finds the rich-edit child that holds the body text inside an inspector window, searching
        /// the whole subtree for a class name and a fixed control ID. Only text and RTF editor
        /// types under host versions 9, 10 and 11 can succeed. The class is "RichEdit20A" for
        /// version 9 and "RichEdit20W" for 10 and 11, and each editor type has its own control ID.
        /// Every other combination, including versions 12 and 14 and the HTML and Word editors,
        /// returns zero.
        /// </summary>
        internal static IntPtr GetTextDocumentHandle(int HostVersion, OlEditorType EditorType, IntPtr InspectorHandle)
        {
            Log.AddMessage(string.Format("GetTextDocumentHandle EditorType = {0}", EditorType.ToString()));

            if (EditorType == OlEditorType.olEditorText || EditorType == OlEditorType.olEditorRTF)
            {
                if (HostVersion == 9)
                {
                    switch (EditorType)
                    {
                        case OlEditorType.olEditorText:
                            // detail is true, so the rich-edit control is found at any depth below
                            // the inspector, and the control ID decides between editors of the
                            // same class.
                            return FindChildWindowWithControlID(InspectorHandle, string.Empty, "RichEdit20A", string.Empty, true, 8224);
                        case OlEditorType.olEditorRTF:
                            return FindChildWindowWithControlID(InspectorHandle, string.Empty, "RichEdit20A", string.Empty, true, 2748);
                        case OlEditorType.olEditorHTML:
                            return IntPtr.Zero;
                        default:
                            return IntPtr.Zero;
                    }
                }
                if (HostVersion == 10)
                {
                    switch (EditorType)
                    {
                        case OlEditorType.olEditorText:
                            return FindChildWindowWithControlID(InspectorHandle, string.Empty, "RichEdit20W", string.Empty, true, 8224);
                        case OlEditorType.olEditorRTF:
                            return FindChildWindowWithControlID(InspectorHandle, string.Empty, "RichEdit20W", string.Empty, true, 2748);
                        case OlEditorType.olEditorHTML:
                            return IntPtr.Zero;
                        default:
                            return IntPtr.Zero;
                    }
                }
                if (HostVersion == 11)
                {
                    switch (EditorType)
                    {
                        case OlEditorType.olEditorText:
                            return FindChildWindowWithControlID(InspectorHandle, string.Empty, "RichEdit20W", string.Empty, true, 8224);
                        case OlEditorType.olEditorRTF:
                            return FindChildWindowWithControlID(InspectorHandle, string.Empty, "RichEdit20W", string.Empty, true, 2748);
                        case OlEditorType.olEditorHTML:
                            return IntPtr.Zero;
                        default:
                            return IntPtr.Zero;
                    }
                }
                if (HostVersion == 12 || HostVersion == 14)
                {
                    return IntPtr.Zero;
                }

            }
            return IntPtr.Zero;
        }

        
        /// <summary>
        /// Locates the native window for one kind of host pane. Each case chains searches from
        /// FHostHandle, with class names and steps chosen by FHostVersion. Versions are tested with
        /// separate if statements, so in a case that tests versions, an unlisted version leaves the
        /// result zero. Zero is also returned when any step finds nothing, since a zero handle
        /// makes the next step find no children. Several cases try a second class when the first
        /// search fails.
        /// </summary>
        internal static IntPtr GetAppWindowHandle(int FHostVersion, ObdelixItemType FItemType, IntPtr FHostHandle)
        {
            string FLastPath;

            IntPtr FContainerResult = IntPtr.Zero;
            IntPtr FWndResult = IntPtr.Zero;

            // A zero or negative host handle returns at once, before any window is enumerated.
            if ((int)FHostHandle <= 0)
                return IntPtr.Zero;

            // Declared once outside the switch because all its sections share one scope, and two
            // sections use it.
            FindWindowObject foWindow;
            switch (FItemType)
            {
                // Every listed version runs the same call here. The result is the first visible
                // direct child of class "rctrl_renwnd32", or the last hidden one if none is
                // visible.
                case ObdelixItemType.Ol10651066:
                    if (FHostVersion == 12 || FHostVersion == 14)
                        FWndResult = FindChildWindow(FHostHandle, string.Empty, "rctrl_renwnd32", string.Empty, false);
                    if (FHostVersion == 11)
                        FWndResult = FindChildWindow(FHostHandle, string.Empty, "rctrl_renwnd32", string.Empty, false);
                    if (FHostVersion == 10)
                        FWndResult = FindChildWindow(FHostHandle, string.Empty, "rctrl_renwnd32", string.Empty, false);
                    if (FHostVersion == 9)
                        FWndResult = FindChildWindow(FHostHandle, string.Empty, "rctrl_renwnd32", string.Empty, false);
                    break;
                // Two steps: the container child, then an AfxWnd-family child of it. Versions 9
                // and 10 search for "AfxWnd", which by substring also accepts "AfxWndA" or
                // "AfxWndW".
                case ObdelixItemType.Ol1067:
                    if (FHostVersion == 14)
                    {
                        FContainerResult = FindChildWindow(FHostHandle, string.Empty, "rctrl_renwnd32", string.Empty, false);
                        FWndResult = FindChildWindow(FContainerResult, string.Empty, "AfxWndW", string.Empty, false);
                    }
                    if (FHostVersion == 12)
                    {
                        FContainerResult = FindChildWindow(FHostHandle, string.Empty, "rctrl_renwnd32", string.Empty, false);
                        FWndResult = FindChildWindow(FContainerResult, string.Empty, "AfxWndW", string.Empty, false);
                    }
                    if (FHostVersion == 11)
                    {
                        FContainerResult = FindChildWindow(FHostHandle, string.Empty, "rctrl_renwnd32", string.Empty, false);
                        FWndResult = FindChildWindow(FContainerResult, string.Empty, "AfxWndW", string.Empty, false);
                    }
                    if (FHostVersion == 10)
                    {
                        FContainerResult = FindChildWindow(FHostHandle, string.Empty, "rctrl_renwnd32", string.Empty, false);
                        FWndResult = FindChildWindow(FContainerResult, string.Empty, "AfxWnd", string.Empty, false);
                    }
                    if (FHostVersion == 9)
                    {
                        FContainerResult = FindChildWindow(FHostHandle, string.Empty, "rctrl_renwnd32", string.Empty, false);
                        FWndResult = FindChildWindow(FContainerResult, string.Empty, "AfxWnd", string.Empty, false);
                    }
                    break;
                case ObdelixItemType.OlFolderList:
                    // Only versions 9 and 10 are handled; any later version leaves this pane at
                    // zero.
                    if (FHostVersion == 9 || FHostVersion == 10)
                    {
                        FContainerResult = FindChildWindow(FHostHandle, string.Empty, "rctrl_renwnd32", string.Empty, false);
                        FWndResult = FindChildWindow(FContainerResult, string.Empty, "SysTreeView32", string.Empty, false);
                    }
                    break;
                case ObdelixItemType.OlOutlookBar:
                    if (FHostVersion == 10)
                    {
                        FContainerResult = FindChildWindow(FHostHandle, string.Empty, "AfxWndW", string.Empty, false);
                        FWndResult = FindChildWindow(FContainerResult, string.Empty, "rctrl_renwnd32", string.Empty, false);
                    }
                    if (FHostVersion == 9)
                    {
                        // A deep search for the list view; the pane is its grandparent, and each
                        // climb is skipped once a handle is zero.
                        FContainerResult = FindChildWindow(FHostHandle, string.Empty, "SysListView32", string.Empty, true);
                        FWndResult = FContainerResult;
                        if ((int)FWndResult > 0)
                            FWndResult = WindowsAPI.GetParent(FWndResult);
                        if ((int)FWndResult > 0)
                            FWndResult = WindowsAPI.GetParent(FWndResult);
                    }
                    break;
                case ObdelixItemType.OlNavigationPane:
                    if (FHostVersion == 11)
                    {
                        // Three one-level steps, each inside the window the previous step found.
                        FContainerResult = FindChildWindow(FHostHandle, string.Empty, "AfxWndW", string.Empty, false);
                        FContainerResult = FindChildWindow(FContainerResult, string.Empty, "WUNDERBAR", string.Empty, false);
                        FWndResult = FindChildWindow(FContainerResult, string.Empty, "NativeHWNDHost", string.Empty, false);
                    }
                    if (FHostVersion == 12)
                    {
                        FLastPath = string.Empty;
                        // The path ends at the NetUIHWND child, so the GetParent below returns the
                        // NetUINativeHWNDHost window that holds it.
                        FContainerResult = FindWindowFromPath(FHostHandle, "AfxWndW\\WUNDERBAR\\NetUINativeHWNDHost\\NetUIHWND\\", ref FLastPath, false);
                        FWndResult = WindowsAPI.GetParent(FContainerResult);
                    }
                    if (FHostVersion == 14)
                    {
                        // detail is false, so the host window with this control ID must be a
                        // direct child of FHostHandle.
                        FWndResult = FindChildWindowWithControlID(FHostHandle, string.Empty, "NetUINativeHWNDHost", string.Empty, false, 103);
                    }
                    break;
                case ObdelixItemType.OlMail:
                    if (FHostVersion == 14)
                    {
                        // A direct child of class "SUPERGRID" with a fixed control ID; there is no
                        // fallback for this version.
                        FWndResult = FindChildWindowWithControlID(FHostHandle, string.Empty, "SUPERGRID", string.Empty, false, 4704);
                    }
                    if (FHostVersion == 12)
                    {
                        FContainerResult = FindChildWindow(FHostHandle, string.Empty, "rctrl_renwnd32", string.Empty, false);
                        FContainerResult = FindChildWindow(FContainerResult, string.Empty, "AfxWndW", string.Empty, false);
                        FWndResult = FindChildWindow(FContainerResult, string.Empty, "SUPERGRID", string.Empty, false);
                        // When the container holds no "SUPERGRID", an inner "rctrl_renwnd32" of
                        // the same container is used instead.
                        if ((int)FWndResult <= 0)
                            FWndResult = FindChildWindow(FContainerResult, string.Empty, "rctrl_renwnd32", string.Empty, false);
                    }
                    if (FHostVersion == 11)
                    {
                        FContainerResult = FindChildWindow(FHostHandle, string.Empty, "rctrl_renwnd32", string.Empty, false);
                        FContainerResult = FindChildWindow(FContainerResult, string.Empty, "AfxWndW", string.Empty, false);
                        FWndResult = FindChildWindow(FContainerResult, string.Empty, "SUPERGRID", string.Empty, false);
                        if ((int)FWndResult <= 0)
                            FWndResult = FindChildWindow(FContainerResult, string.Empty, "rctrl_renwnd32", string.Empty, false);
                    }
                    if (FHostVersion == 10)
                    {
                        FContainerResult = FindChildWindow(FHostHandle, string.Empty, "rctrl_renwnd32", string.Empty, false);
                        FContainerResult = FindChildWindow(FContainerResult, string.Empty, "AfxWnd", string.Empty, false);
                        FWndResult = FindChildWindow(FContainerResult, string.Empty, "SUPERGRID", string.Empty, false);
                        if ((int)FWndResult <= 0)
                            FWndResult = FindChildWindow(FContainerResult, string.Empty, "rctrl_renwnd32", string.Empty, false);
                    }
                    if (FHostVersion == 9)
                    {
                        FContainerResult = FindChildWindow(FHostHandle, string.Empty, "rctrl_renwnd32", string.Empty, false);
                        FContainerResult = FindChildWindow(FContainerResult, string.Empty, "AfxWnd", string.Empty, false);
                        FWndResult = FindChildWindow(FContainerResult, string.Empty, "SUPERGRID", string.Empty, false);
                        if ((int)FWndResult <= 0)
                            FWndResult = FindChildWindow(FContainerResult, string.Empty, "rctrl_renwnd32", string.Empty, false);
                    }
                    break;
                case ObdelixItemType.OlTask:
                    if (FHostVersion == 14)
                    {
                        FWndResult = FindChildWindowWithControlID(FHostHandle, string.Empty, "SUPERGRID", string.Empty, false, 4704);
                        // Falls back to a direct "rctrl_renwnd32" child identified by its control
                        // ID.
                        if ((int)FWndResult <= 0) FWndResult = FindChildWindowWithControlID(FHostHandle, string.Empty, "rctrl_renwnd32", string.Empty, false, 109);
                    }
                    if (FHostVersion == 11 || FHostVersion == 12)
                    {
                        FContainerResult = FindChildWindow(FHostHandle, string.Empty, "rctrl_renwnd32", string.Empty, false);
                        FContainerResult = FindChildWindow(FContainerResult, string.Empty, "AfxWndW", string.Empty, false);
                        FWndResult = FindChildWindow(FContainerResult, string.Empty, "SUPERGRID", string.Empty, false);
                        if ((int)FWndResult <= 0)
                            FWndResult = FindChildWindow(FContainerResult, string.Empty, "rctrl_renwnd32", string.Empty, false);
                    }
                    if (FHostVersion == 10)
                    {
                        FContainerResult = FindChildWindow(FHostHandle, string.Empty, "rctrl_renwnd32", string.Empty, false);
                        FContainerResult = FindChildWindow(FContainerResult, string.Empty, "AfxWnd", string.Empty, false);
                        FWndResult = FindChildWindow(FContainerResult, string.Empty, "SUPERGRID", string.Empty, false);
                        if ((int)FWndResult <= 0)
                            FWndResult = FindChildWindow(FContainerResult, string.Empty, "rctrl_renwnd32", string.Empty, false);
                    }
                    if (FHostVersion == 9)
                    {
                        FContainerResult = FindChildWindow(FHostHandle, string.Empty, "rctrl_renwnd32", string.Empty, false);
                        FContainerResult = FindChildWindow(FContainerResult, string.Empty, "AfxWnd", string.Empty, false);
                        FWndResult = FindChildWindow(FContainerResult, string.Empty, "SUPERGRID", string.Empty, false);
                        if ((int)FWndResult <= 0)
                            FWndResult = FindChildWindow(FContainerResult, string.Empty, "rctrl_renwnd32", string.Empty, false);
                    }
                    break;
                case ObdelixItemType.OlAppointment:
                    // The version 14 branch is empty, so for that version this case returns zero.
                    if (FHostVersion == 14)
                    {
                    }
                    if (FHostVersion == 12)
                    {
                        FContainerResult = FindChildWindow(FHostHandle, string.Empty, "rctrl_renwnd32", string.Empty, false);
                        FContainerResult = FindChildWindow(FContainerResult, string.Empty, "AfxWndW", string.Empty, false);
                        FWndResult = FindChildWindow(FContainerResult, string.Empty, "SUPERGRID", string.Empty, false);
                        if ((int)FWndResult <= 0)
                        {
                            FLastPath = string.Empty;
                            // The fallback looks two AfxWndW levels below the container and
                            // prefers an inner window that has children (ChildAssist true).
                            // GetParent then gives the outer AfxWndW.
                            FWndResult = FindWindowFromPath(FContainerResult, "AfxWndW\\AfxWndW\\", ref FLastPath, true);
                            if ((int)FWndResult > 0)
                                FWndResult = WindowsAPI.GetParent(FWndResult);
                        }
                    }
                    if (FHostVersion == 11)
                    {
                        FContainerResult = FindChildWindow(FHostHandle, string.Empty, "rctrl_renwnd32", string.Empty, false);
                        FContainerResult = FindChildWindow(FContainerResult, string.Empty, "AfxWndW", string.Empty, false);
                        FWndResult = FindChildWindow(FContainerResult, string.Empty, "SUPERGRID", string.Empty, false);
                        if ((int)FWndResult <= 0)
                        {
                            FLastPath = string.Empty;
                            FWndResult = FindWindowFromPath(FContainerResult, "AfxWndW\\AfxWndW\\", ref FLastPath, true);
                            if ((int)FWndResult > 0)
                                FWndResult = WindowsAPI.GetParent(FWndResult);
                        }
                    }
                    if (FHostVersion == 10)
                    {
                        FContainerResult = FindChildWindow(FHostHandle, string.Empty, "rctrl_renwnd32", string.Empty, false);
                        FContainerResult = FindChildWindow(FContainerResult, string.Empty, "AfxWnd", string.Empty, false);
                        // Versions 9 and 10 try the "AfxWnd" window first and "SUPERGRID" second,
                        // the reverse of the order used for versions 11 and 12.
                        FWndResult = FindChildWindow(FContainerResult, string.Empty, "AfxWnd", string.Empty, false);
                        if ((int)FWndResult <= 0)
                            FWndResult = FindChildWindow(FContainerResult, string.Empty, "SUPERGRID", string.Empty, false);
                    }
                    if (FHostVersion == 9)
                    {
                        FContainerResult = FindChildWindow(FHostHandle, string.Empty, "rctrl_renwnd32", string.Empty, false);
                        FContainerResult = FindChildWindow(FContainerResult, string.Empty, "AfxWnd", string.Empty, false);
                        FWndResult = FindChildWindow(FContainerResult, string.Empty, "AfxWnd", string.Empty, false);
                        if ((int)FWndResult <= 0)
                            FWndResult = FindChildWindow(FContainerResult, string.Empty, "SUPERGRID", string.Empty, false);
                    }
                    break;
                case ObdelixItemType.OlNote:
                    if (FHostVersion == 14)
                    {
                        // A deep search that considers only visible windows; the list view's
                        // parent is the result. If that fails, a "SUPERGRID" child with a fixed
                        // control ID is tried.
                        FContainerResult = FindChildWindowV(FHostHandle, string.Empty, "SysListView32", string.Empty, true, true);

                        if (FContainerResult != IntPtr.Zero)
                            FWndResult = WindowsAPI.GetParent(FContainerResult);
                        if (FWndResult == IntPtr.Zero)
                            FWndResult = FindChildWindowWithControlID(FHostHandle, string.Empty, "SUPERGRID", string.Empty, false, 4704);
                    }
                    if (FHostVersion == 12)
                    {
                        FContainerResult = FindChildWindow(FHostHandle, string.Empty, "rctrl_renwnd32", string.Empty, false);
                        FContainerResult = FindChildWindow(FContainerResult, string.Empty, "AfxWndW", string.Empty, false);
                        FWndResult = FindChildWindow(FContainerResult, string.Empty, "SUPERGRID", string.Empty, false);
                        if (FWndResult == IntPtr.Zero)
                        {
                            // FContainerResult is overwritten here, and detail is true, so the
                            // list view is searched anywhere below the AfxWndW container.
                            FContainerResult = FindChildWindow(FContainerResult, string.Empty, "SysListView32", string.Empty, true);
                            if (FContainerResult != IntPtr.Zero)
                                FWndResult = WindowsAPI.GetParent(FContainerResult);
                        }
                    }
                    if (FHostVersion == 11)
                    {
                        FContainerResult = FindChildWindow(FHostHandle, string.Empty, "rctrl_renwnd32", string.Empty, false);
                        FContainerResult = FindChildWindow(FContainerResult, string.Empty, "AfxWndW", string.Empty, false);
                        // Unlike the other versions, the "SUPERGRID" lookup here searches the
                        // whole subtree.
                        FWndResult = FindChildWindow(FContainerResult, string.Empty, "SUPERGRID", string.Empty, true);
                        if ((int)FWndResult <= 0)
                        {
                            // Takes an AfxWndW anywhere below the container that has no direct
                            // "SysAnimate32" child, since the exclusion string carries no "#".
                            FWndResult = FindChildWindow(FContainerResult, string.Empty, "AfxWndW", "SysAnimate32", true);
                        }
                    }
                    if (FHostVersion == 10)
                    {
                        FContainerResult = FindChildWindow(FHostHandle, string.Empty, "rctrl_renwnd32", string.Empty, false);
                        FContainerResult = FindChildWindow(FContainerResult, string.Empty, "AfxWnd", string.Empty, false);
                        FWndResult = FindChildWindow(FContainerResult, string.Empty, "AfxWnd", string.Empty, false);
                        if ((int)FWndResult <= 0)
                            FWndResult = FindChildWindow(FContainerResult, string.Empty, "SUPERGRID", string.Empty, false);
                    }
                    if (FHostVersion == 9)
                    {
                        FContainerResult = FindChildWindow(FHostHandle, string.Empty, "rctrl_renwnd32", string.Empty, false);
                        FContainerResult = FindChildWindow(FContainerResult, string.Empty, "AfxWnd", string.Empty, false);
                        FWndResult = FindChildWindow(FContainerResult, string.Empty, "AfxWnd", string.Empty, false);
                        if ((int)FWndResult <= 0)
                            FWndResult = FindChildWindow(FContainerResult, string.Empty, "SUPERGRID", string.Empty, false);
                    }
                    break;
                case ObdelixItemType.OlContact:
                    if (FHostVersion == 14)
                    {
                        FWndResult = FindChildWindowWithControlID(FHostHandle, string.Empty, "SUPERGRID", string.Empty, false, 4704);
                        if ((int)FWndResult <= 0)
                            FWndResult = FindChildWindowWithControlID(FHostHandle, string.Empty, "rctrl_renwnd32", string.Empty, false, 109);
                    }
                    if (FHostVersion == 11 || FHostVersion == 12)
                    {
                        FContainerResult = FindChildWindow(FHostHandle, string.Empty, "rctrl_renwnd32", string.Empty, false);
                        FContainerResult = FindChildWindow(FContainerResult, string.Empty, "AfxWndW", string.Empty, false);
                        FWndResult = FindChildWindow(FContainerResult, string.Empty, "SUPERGRID", string.Empty, false);
                        if ((int)FWndResult <= 0)
                            FWndResult = FindChildWindow(FContainerResult, string.Empty, "rctrl_renwnd32", string.Empty, false);
                    }
                    if (FHostVersion == 10)
                    {
                        FContainerResult = FindChildWindow(FHostHandle, string.Empty, "rctrl_renwnd32", string.Empty, false);
                        FContainerResult = FindChildWindow(FContainerResult, string.Empty, "AfxWnd", string.Empty, false);
                        FWndResult = FindChildWindowWithControlID(FContainerResult, string.Empty, "rctrl_renwnd32", string.Empty, false, 109);
                        if ((int)FWndResult <= 0)
                            FWndResult = FindChildWindow(FContainerResult, string.Empty, "SUPERGRID", string.Empty, false);
                    }
                    if (FHostVersion == 9)
                    {
                        FContainerResult = FindChildWindow(FHostHandle, string.Empty, "rctrl_renwnd32", string.Empty, false);
                        FContainerResult = FindChildWindow(FContainerResult, string.Empty, "AfxWnd", string.Empty, false);
                        FWndResult = FindChildWindowWithControlID(FContainerResult, string.Empty, "rctrl_renwnd32", string.Empty, false, 109);
                        if ((int)FWndResult <= 0)
                            FWndResult = FindChildWindow(FContainerResult, string.Empty, "SUPERGRID", string.Empty, false);
                    }
                    break;
                case ObdelixItemType.OlJournal:
                    if (FHostVersion == 14)
                    {
                        FWndResult = FindChildWindowWithControlID(FHostHandle, string.Empty, "SUPERGRID", string.Empty, false, 4704);
                        // x32 and x64 are tested independently. The x64 fallback wants an AfxWndW
                        // with control ID 109 that also has a direct AfxWndW child with the same
                        // ID, because the "#" turns the exclusion into a requirement.
                        if (WindowsAPI.x32)
                        {
                            if ((int)FWndResult <= 0)
                                FWndResult = FindChildWindowWithControlID(FHostHandle, string.Empty, "rctrl_renwnd32", string.Empty, false, 109);
                        }
                        if (WindowsAPI.x64)
                        {
                            if ((int)FWndResult <= 0)
                                FWndResult = FindChildWindowWithControlID(FHostHandle, string.Empty, "AfxWndW", "#AfxWndW", false, 109);
                        }
                    }
                    if (FHostVersion == 11 || FHostVersion == 12)
                    {
                        FContainerResult = FindChildWindow(FHostHandle, string.Empty, "rctrl_renwnd32", string.Empty, false);
                        FContainerResult = FindChildWindow(FContainerResult, string.Empty, "AfxWndW", string.Empty, false);
                        FWndResult = FindChildWindow(FContainerResult, string.Empty, "SUPERGRID", string.Empty, false);
                        if ((int)FWndResult <= 0)
                            FWndResult = FindChildWindow(FContainerResult, string.Empty, "rctrl_renwnd32", string.Empty, false);
                    }
                    if (FHostVersion == 10)
                    {
                        FContainerResult = FindChildWindow(FHostHandle, string.Empty, "rctrl_renwnd32", string.Empty, false);
                        FContainerResult = FindChildWindow(FContainerResult, string.Empty, "AfxWnd", string.Empty, false);
                        FWndResult = FindChildWindowWithControlID(FContainerResult, string.Empty, "rctrl_renwnd32", string.Empty, false, 109);
                        if ((int)FWndResult <= 0)
                            FWndResult = FindChildWindow(FContainerResult, string.Empty, "SUPERGRID", string.Empty, false);
                    }
                    if (FHostVersion == 9)
                    {
                        FContainerResult = FindChildWindow(FHostHandle, string.Empty, "rctrl_renwnd32", string.Empty, false);
                        FContainerResult = FindChildWindow(FContainerResult, string.Empty, "AfxWnd", string.Empty, false);
                        FWndResult = FindChildWindowWithControlID(FContainerResult, string.Empty, "rctrl_renwnd32", string.Empty, false, 109);
                        if ((int)FWndResult <= 0)
                            FWndResult = FindChildWindow(FContainerResult, string.Empty, "SUPERGRID", string.Empty, false);
                    }
                    break;
                case ObdelixItemType.OlTodoBar:
                    // The factory may return null, which leaves the result zero; the object is
                    // disposed right after its single Find call.
                    foWindow = FindWindowFactory.CreateFindWindowObject(FItemType);
                    if (foWindow != null)
                    {
                        FWndResult = foWindow.Find(FHostHandle, FindWindowCondition.Default);
                        foWindow.Dispose();
                    }
                    break;
                case ObdelixItemType.OlWebViewPane:
                    // Versions 9 and 10 stop at the AfxWnd-family container. Versions 11 and 12
                    // descend to "Shell Embedding", and 14 looks for it directly under the host.
                    if (FHostVersion == 9)
                    {
                        FContainerResult = FindChildWindow(FHostHandle, string.Empty, "rctrl_renwnd32", string.Empty, false);
                        FWndResult = FindChildWindow(FContainerResult, string.Empty, "AfxWnd", string.Empty, false);
                    }
                    if (FHostVersion == 10)
                    {
                        FContainerResult = FindChildWindow(FHostHandle, string.Empty, "rctrl_renwnd32", string.Empty, false);
                        FWndResult = FindChildWindow(FContainerResult, string.Empty, "AfxWndA", string.Empty, false);
                    }
                    if (FHostVersion == 11)
                    {
                        FContainerResult = FindChildWindow(FHostHandle, string.Empty, "rctrl_renwnd32", string.Empty, false);
                        FContainerResult = FindChildWindow(FContainerResult, string.Empty, "AfxWndW", string.Empty, false);
                        FWndResult = FindChildWindow(FContainerResult, string.Empty, "Shell Embedding", string.Empty, false);
                    }
                    if (FHostVersion == 12)
                    {
                        FContainerResult = FindChildWindow(FHostHandle, string.Empty, "rctrl_renwnd32", string.Empty, false);
                        FContainerResult = FindChildWindow(FContainerResult, string.Empty, "AfxWndW", string.Empty, false);
                        FWndResult = FindChildWindow(FContainerResult, string.Empty, "Shell Embedding", string.Empty, false);
                    }
                    if (FHostVersion == 14)
                    {
                        FWndResult = FindChildWindow(FHostHandle, string.Empty, "Shell Embedding", string.Empty, false);
                    }
                    break;
                case ObdelixItemType.OlReadingPane:
                    // FLastPath is shared by the path searches below. A search that finds nothing
                    // restores it to empty, so the second x64 search also starts from an empty
                    // path.
                    FLastPath = string.Empty;
                    if (FHostVersion == 14)
                    {
                        if(WindowsAPI.x64)
                        {
                            // The match is the inner AfxWndW; when found, its parent, the outer
                            // AfxWndW, becomes the result.
                            FWndResult = FindWindowFromPath(FHostHandle, "rctrl_renwnd32\\AfxWndW\\AfxWndW\\", ref FLastPath, true);
                            if ((int)FWndResult > 0)
                                FWndResult = WindowsAPI.GetParent(FWndResult);
                            else
                                FWndResult = FindWindowFromPath(FHostHandle, "rctrl_renwnd32\\AfxWndW\\", ref FLastPath, true);
                        }
                        else
                        {
                            FWndResult = FindWindowFromPath(FHostHandle, "rctrl_renwnd32\\AfxWndW\\", ref FLastPath, true);
                        }

                    }
                    if (FHostVersion == 12)
                    {
                        FWndResult = FindWindowFromPath(FHostHandle, "rctrl_renwnd32\\rctrl_renwnd32\\AfxWndW\\", ref FLastPath, true);
                        if ((int)FWndResult > 0)
                        {
                            FWndResult = WindowsAPI.GetParent(FWndResult);
                            // A window with an empty size is reported as not found, so callers get
                            // zero rather than a window with no area.
                            if (WindowsAPI.EmptySize(FWndResult))
                                FWndResult = IntPtr.Zero;
                        }
                    }
                    if (FHostVersion == 11)
                    {
                        FWndResult = FindWindowFromPath(FHostHandle, "rctrl_renwnd32\\rctrl_renwnd32\\AfxWndW\\", ref FLastPath, true);
                        if ((int)FWndResult > 0)
                        {
                            FWndResult = WindowsAPI.GetParent(FWndResult);
                            if (WindowsAPI.EmptySize(FWndResult))
                                FWndResult = IntPtr.Zero;
                        }
                    }
                    if (FHostVersion == 10)
                    {
                        // Versions 9 and 10 use the nested "rctrl_renwnd32" itself, with no parent
                        // step.
                        FWndResult = FindWindowFromPath(FHostHandle, "rctrl_renwnd32\\rctrl_renwnd32\\", ref FLastPath, true);
                        if ((int)FWndResult > 0)
                        {
                            if (WindowsAPI.EmptySize(FWndResult))
                                FWndResult = IntPtr.Zero;
                        }
                    }
                    if (FHostVersion == 9)
                    {
                        FWndResult = FindWindowFromPath(FHostHandle, "rctrl_renwnd32\\rctrl_renwnd32\\", ref FLastPath, true);
                        if ((int)FWndResult > 0)
                        {
                            if (WindowsAPI.EmptySize(FWndResult))
                                FWndResult = IntPtr.Zero;
                        }
                    }
                    break;
                case ObdelixItemType.OlMailInspector:
                case ObdelixItemType.OlWordMailInspector:
                case ObdelixItemType.OlAppointmentInspector:
                case ObdelixItemType.OlTaskInspector:
                case ObdelixItemType.OlContactInspector:
                case ObdelixItemType.OlJournalInspector:
                case ObdelixItemType.OlReportInspector:
                case ObdelixItemType.OlEnvelopeCommandBarForWordInspectorPreviwControl:
                case ObdelixItemType.OlMeetingInspector:
                case ObdelixItemType.OlDistributionListInspector:
                case ObdelixItemType.OlSharingInspector:
                case ObdelixItemType.OlMobileInspector:
                case ObdelixItemType.OlDefaultInspector:
                    // All inspector types share one path: the factory builds a finder for the item
                    // type, and a null finder leaves the result zero.
                    foWindow = FindWindowFactory.CreateFindWindowObject(FItemType);
                    if (foWindow != null)
                    {
                        FWndResult = foWindow.Find(FHostHandle, FindWindowCondition.Default);
                        foWindow.Dispose();
                    }
                    break;
                case ObdelixItemType.XLMain:
                    // Uses the three-argument overload: the window must be in this process, and a
                    // visible match is preferred over hidden ones.
                    FWndResult = FindMainWindowInProcess(FHostHandle, string.Empty, "XLMAIN");
                    break;
                case ObdelixItemType.XLSheet:
                    // One-level search, so the window must be a direct child of FHostHandle.
                    FWndResult = FindChildWindow(FHostHandle, string.Empty, "XLDESK", string.Empty, false);
                    break;
                case ObdelixItemType.WDMain:
                    FWndResult = FindMainWindowInProcess(FHostHandle, string.Empty, "OpusApp");
                    break;
                case ObdelixItemType.WDDocument:
                    FWndResult = FindChildWindow(FHostHandle, string.Empty, "_WwF", string.Empty, false);
                    break;
                case ObdelixItemType.PPMain:
                    // Each listed version makes the same call; an unlisted version skips every
                    // branch, so PowerPointWindowClass's exception is never raised from here.
                    if (FHostVersion == 9)
                    {
                        FWndResult = FindMainWindowInProcess(FHostHandle, string.Empty, PowerPointWindowClass(FHostVersion));
                    }
                    if (FHostVersion == 10)
                    {
                        FWndResult = FindMainWindowInProcess(FHostHandle, string.Empty, PowerPointWindowClass(FHostVersion));
                    }
                    if (FHostVersion == 11)
                    {
                        FWndResult = FindMainWindowInProcess(FHostHandle, string.Empty, PowerPointWindowClass(FHostVersion));
                    }
                    if (FHostVersion == 12)
                    {
                        FWndResult = FindMainWindowInProcess(FHostHandle, string.Empty, PowerPointWindowClass(FHostVersion));
                    }
                    if (FHostVersion == 14)
                    {
                        FWndResult = FindMainWindowInProcess(FHostHandle, string.Empty, PowerPointWindowClass(FHostVersion));
                    }
                    break;
                case ObdelixItemType.PPDocument:
                    // A direct child of FHostHandle; visible matches are preferred as in every
                    // FindChildWindow call.
                    FWndResult = FindChildWindow(FHostHandle, string.Empty, "MDIClient", string.Empty, false);
                    break;
                case ObdelixItemType.OeMail:
                    // Two one-level steps: the view container, then the list inside it.
                    FContainerResult = FindChildWindow(FHostHandle, string.Empty, "Outlook Express Message View", string.Empty, false);
                    FWndResult = FindChildWindow(FContainerResult, string.Empty, "Outlook Express Message List", string.Empty, false);
                    break;
                case ObdelixItemType.OeFolderList:
                    FContainerResult = FindChildWindow(FHostHandle, string.Empty, "Outlook Express Navigation Pane", string.Empty, false);
                    // The second step searches the whole subtree of the navigation container, so
                    // the tree view may be nested at any depth.
                    FWndResult = FindChildWindow(FContainerResult, string.Empty, "ThorTreeViewWndClass", string.Empty, true);
                    break;
                case ObdelixItemType.OeContacts:
                    FContainerResult = FindChildWindow(FHostHandle, string.Empty, "Outlook Express Navigation Pane", string.Empty, false);
                    FWndResult = FindChildWindow(FContainerResult, string.Empty, "Outlook Express Address Book Control", string.Empty, true);
                    break;
                case ObdelixItemType.OeOutlookBar:
                    FContainerResult = FindChildWindow(FHostHandle, string.Empty, "Outlook Express Outlook Bar", string.Empty, false);
                    FWndResult = FindChildWindow(FContainerResult, string.Empty, "Outlook Express Outlook Bar Frame", string.Empty, false);
                    break;
                case ObdelixItemType.OePreviewPane:
                    FContainerResult = FindChildWindow(FHostHandle, string.Empty, "Outlook Express Message View", string.Empty, false);
                    // A deep search inside the message view container, so the document host may
                    // sit at any depth below it.
                    FWndResult = FindChildWindow(FContainerResult, string.Empty, "ME_DocHost", string.Empty, true);
                    break;
                case ObdelixItemType.OeMailInspector:
                    // Searched from the host itself with detail true, so the first visible
                    // "ME_DocHost" anywhere in the tree is taken.
                    FWndResult = FindChildWindow(FHostHandle, string.Empty, "ME_DocHost", string.Empty, true);
                    break;
            }
            // Single exit point: every case that finds nothing leaves FWndResult at its initial
            // zero.
            return FWndResult;
        }

    }

    #endregion
}
