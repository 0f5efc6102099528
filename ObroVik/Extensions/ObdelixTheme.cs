/*
 * A hidden, zero-sized control works out which color scheme is in effect and keeps the matching
 * window, button, item and menu colors for other painting code to read, together with helpers that
 * draw frames and grip dots. Initialize records the host version and handle, computes the DPI
 * ratio and calls ObdelixRefresh. ObdelixRefresh picks a ThemeColorIndex either from the host's
 * ObdelixMSOTheme object or from the current Windows visual style name. Each assignment to the
 * ThemeIndex property reruns InitThemeColor, so the color sets follow the last index assigned that
 * way. WndProc catches WM_THEMECHANGED, runs the same refresh and then raises OnThemeChanged so
 * listeners can repaint with the new colors.
 */
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Reflection;
using System.Text;

namespace ObroVik.Extensions {
	/// <summary>
	/// Hidden control that tracks the current theme and paints themed frames.
	/// </summary>
	internal class ObdelixTheme : Control
	{
		#region Membres

		/// <summary>
		/// Reference DPI; GetDPIratio divides the measured pixels per inch by this value, so a 96
		/// DPI screen gives a ratio of exactly 1.
		/// </summary>
		internal const Int32 PixelsPerInchNormal = 96;

		/// <summary>
		/// GetDeviceCaps index for the vertical pixels-per-inch of a device context.
		/// </summary>
		private const int LOGPIXELSY = 90;
		/// <summary>
		/// Window message the system sends when the visual style or its color scheme changes;
		/// WndProc reacts to it.
		/// </summary>
		private const int WM_THEMECHANGED = 0x031A;
		private const uint BDR_SUNKENOUTER = 0x0002;
		private const uint BORDER_LEFT = 0x0001;
		private const uint BORDER_TOP = 0x0002;
		private const uint BORDER_RIGHT = 0x0004;
		private const uint BORDER_BOTTOM = 0x0008;
		private const uint BORDER_ALL = 0x000F;

		/// <summary>
		/// Zero means the DPI has not been read yet; PixelsPerInch fills it on first use and caches
		/// it.
		/// </summary>
		private Int32 fPixelsPerInch = 0;
		private Double fDPIratio = 1;

		/// <summary>
		/// Current scheme; it is changed through the ThemeIndex property so that the color sets are
		/// rebuilt with it.
		/// </summary>
		private ThemeColorIndex fThemeIndex = ThemeColorIndex.Unknown;
		private bool fThemeActive = false;
		/// <summary>
		/// Theme data handle from OpenThemeData kept as an int; zero means none was opened, and
		/// Dispose closes it only when nonzero.
		/// </summary>
		private int fTheme = 0;
		private string fThemeFileName;
		private string fColorBuf;
		/// <summary>
		/// Both bitmaps are loaded lazily by their properties and cached here after the first
		/// access.
		/// </summary>
		private Bitmap fThemeResourceBitmap;
		private Bitmap fThemeResourceBitmapT;
		/// <summary>
		/// Set by Initialize; when true, ObdelixRefresh takes the index from MSO_Message instead of
		/// querying Windows.
		/// </summary>
		private Boolean fOfficeThemeAvailable = false;

		private Int32 fAppVersion;
		private IntPtr fHostHandle;
		private Int32 fItemType;

		/// <summary>
		/// Color sets filled by InitThemeColor and read directly by painting code; the objects are
		/// reused, only their fields are rewritten.
		/// </summary>
		internal TaskItemColor fItemColor = new TaskItemColor();
		internal MenuColor fMenuColor = new MenuColor();
		internal WindowColor fWndColor = new WindowColor();
		internal ButtonColor fBtnColor = new ButtonColor();
		internal OfficeColors OfficeColor = new OfficeColors();

		/// <summary>
		/// Created by Initialize only for hosts that report an Office theme, and only once.
		/// </summary>
		internal ObdelixMSOTheme MSO_Message = null;

		/// <summary>
		/// Cached result of ThemesAvailable taken in the constructor; ObdelixRefresh uses it to
		/// decide whether to ask for the current theme name.
		/// </summary>
		private bool fThemesAvailable = false;

		#endregion

		#region Constructor

		/// <summary>
		/// Starts with system colors for the window and button sets, so they hold usable values
		/// before Initialize and ObdelixRefresh choose a scheme.
		/// </summary>
		public ObdelixTheme() {
			Visible = false;
			Height = 0;
			Width = 0;
			this.Text = "";

			fWndColor.Background = SystemColors.ControlLightLight;
			fWndColor.Border = Color.Black;

			fBtnColor.Border = SystemColors.Window;
			fBtnColor.FocusedBegin = SystemColors.ActiveBorder;
			fBtnColor.FocusedEnd = SystemColors.Window;
			fBtnColor.SelectedBegin = SystemColors.ActiveCaptionText;
			fBtnColor.SelectedEnd = SystemColors.ActiveCaptionText;
			fBtnColor.PaneBegin = SystemColors.Window;
			fBtnColor.PaneEnd = SystemColors.Window;

			// dwOSVersionInfoSize must be set to the structure size before GetVersionEx fills the
			// rest in.
			WindowsAPI.OSVERSIONINFO OSInfo = new WindowsAPI.OSVERSIONINFO();
			OSInfo.dwOSVersionInfoSize = Marshal.SizeOf(OSInfo);
			WindowsAPI.GetVersionEx(ref OSInfo);
			// True for version 5.1 and every later major or minor version, e.g. 5.1 or 6.0, and
			// false for 5.0.
			bool IsXP = ((OSInfo.dwMajorVersion == 5 && OSInfo.dwMinorVersion >= 1) || OSInfo.dwMajorVersion > 5);

			fThemesAvailable = ThemesAvailable();
			if (fThemesAvailable){
				// Theme data is opened only on the NT platform at version 5.1 or later, and only
				// when visual styles are in use; otherwise fTheme stays zero.
				if (OSInfo.dwPlatformId == WindowsAPI.VER_PLATFORM_WIN32_NT && IsXP) {
					fTheme = WindowsAPI.OpenThemeData(this.HostHandle.ToInt32(), "Window");
				}
			}
			// Reading Handle creates the window, and parenting it to the desktop window gives this
			// hidden control a window of its own whose messages reach WndProc.
			WindowsAPI.SetParent(this.Handle, WindowsAPI.GetDesktopWindow());
		}
    
		#endregion

		#region Properties

		internal Int32 PixelsPerInch
		{
			get 
			{
				// The DC is taken from this control's own window, so the value is the vertical DPI
				// of the screen it sits on.
				if(fPixelsPerInch == 0)
					fPixelsPerInch = WindowsAPI.GetDeviceCaps(WindowsAPI.GetDC(this.Handle), LOGPIXELSY);

				return fPixelsPerInch;
			}
		}

		internal OBDELIXHostVersion AppVersion
		{
			get { return (OBDELIXHostVersion)fAppVersion; }
		}

		internal Int32 ItemType
		{
			get { return fItemType; }
		}

		internal Double DPIratio
		{
			get { return fDPIratio; }
		}

		/// <summary>
		/// Setting the index also rebuilds every color set for it, so code that only needs to
		/// change colors should assign here rather than to fThemeIndex.
		/// </summary>
		public ThemeColorIndex ThemeIndex
		{
			get { return this.fThemeIndex; }
			set 
			{
				this.fThemeIndex = value;
				this.InitThemeColor(fThemeIndex);
			}
		}

		internal System.Drawing.Bitmap ThemeResourceBitmap
		{
			get 
			{
				if (fThemeResourceBitmap != null) 
				{
					return this.fThemeResourceBitmap;
				}
				else 
				{
					// The bitmap is read from an embedded resource whose name is built from
					// Utils.GetResourcePath and then kept for later calls.
					Assembly hExecutingAssembly = Assembly.GetExecutingAssembly();
					Stream strImage = hExecutingAssembly.GetManifestResourceStream(Utils.GetResourcePath() + ".OBDELIXThemeBitmap.bmp");
					fThemeResourceBitmap = new Bitmap(strImage);
					return fThemeResourceBitmap;
				}
			}
		}
             
		internal Bitmap ThemeResourceBitmapT
		{
			get 
			{
                if (fThemeResourceBitmapT != null)
                {
                    return fThemeResourceBitmapT;
                }
                else
                {
                    // Makes a separate copy of the cached resource bitmap so that changing its
                    // transparency leaves the original untouched.
                    fThemeResourceBitmapT =
                      new Bitmap((System.Drawing.Image)this.ThemeResourceBitmap);
                    // Pure white pixels (255, 255, 255) become transparent in the copy.
                    fThemeResourceBitmapT.MakeTransparent(Color.FromArgb(255, 255, 255));
                    return fThemeResourceBitmapT;
                }
			}
		}

		#endregion

		#region Methods
		/// <summary>
		/// Returns false when uxtheme.dll cannot be loaded; otherwise the answer is IsAppThemed's.
		/// </summary>
		internal bool ThemesAvailable()
		{
			bool result = false;
            IntPtr module = WindowsAPI.LoadLibrary("uxtheme.dll");
			if (module != IntPtr.Zero) 
			{
				// The library is loaded only to test that it exists, so it is freed at once before
				// the themed check.
				WindowsAPI.FreeLibrary(module);
				result = WindowsAPI.IsAppThemed();
			}
			return result;
		}

		/// <summary>
		/// Writes the window, button, item and menu color sets for the given scheme; the order of
		/// the switch and the closing menu block matters, because the menu colors are computed from
		/// the button colors just set.
		/// </summary>
		protected  void InitThemeColor(ThemeColorIndex index)
		{
			switch (index) 
			{
				// No known scheme: window and pane colors come from the system colors.
				case ThemeColorIndex.Unknown:
					fWndColor.Border = SystemColors.ControlDark;
					fWndColor.Background = SystemColors.Control;

					fBtnColor.Border = Color.Black;
					fBtnColor.FocusedBegin = OfficeColor.clXPClassicBtnFocusedBegin;
					fBtnColor.FocusedEnd = OfficeColor.clXPStyleBtnFocusedEnd;
					fBtnColor.SelectedBegin = SystemColors.ActiveCaptionText;
					fBtnColor.SelectedEnd = SystemColors.ActiveCaptionText;
					fBtnColor.PaneBegin = SystemColors.Control;
					fBtnColor.PaneEnd = SystemColors.Control;

					fMenuColor.Background = SystemColors.Window;
					fMenuColor.ItemBackground = SystemColors.Window;

					fItemColor.Background = OfficeColor.clXPClassicItemBack;
					fItemColor.Selected = OfficeColor.clXPClassicItemSelected;
					fItemColor.Pressed = OfficeColor.clXPClassicItemPressed;
					fItemColor.Border = OfficeColor.clXPClassicItemFrame;
					break;
				case ThemeColorIndex.Classic:
					fWndColor.Border = OfficeColor.clXPClassicWndFrame;
					fWndColor.Background = OfficeColor.clXPClassicWndBack;

					fBtnColor.Border = Color.Black;
					fBtnColor.FocusedBegin = OfficeColor.clXPClassicBtnFocusedBegin;
					fBtnColor.FocusedEnd = OfficeColor.clXPClassicBtnFocusedEnd;
					fBtnColor.SelectedBegin = OfficeColor.clXPClassicBtnSelectBegin;
					fBtnColor.SelectedEnd = OfficeColor.clXPClassicBtnSelectEnd;
					fBtnColor.PaneBegin = OfficeColor.clXPClassicPaneBegin;
					fBtnColor.PaneEnd = OfficeColor.clXPClassicPaneEnd;

					fItemColor.Background = OfficeColor.clXPClassicItemBack;
					fItemColor.Selected = OfficeColor.clXPClassicItemSelected;
					fItemColor.Pressed = OfficeColor.clXPClassicItemPressed;
					fItemColor.Border = OfficeColor.clXPClassicItemFrame;
					break;
				case ThemeColorIndex.Luna_Blue:
					fWndColor.Border = OfficeColor.clXPBlueWndFrame;
					fWndColor.Background = OfficeColor.clXPBlueWndBack;

					fBtnColor.Border = OfficeColor.clXPBlueBtnFrame;
					fBtnColor.FocusedBegin = OfficeColor.clXPStyleBtnFocusedBegin;
					fBtnColor.FocusedEnd = OfficeColor.clXPStyleBtnFocusedEnd;
					fBtnColor.SelectedBegin = OfficeColor.clXPBlueBtnSelectBegin;
					fBtnColor.SelectedEnd = OfficeColor.clXPBlueBtnSelectEnd;
					fBtnColor.PaneBegin = OfficeColor.clXPBluePaneBegin;
					fBtnColor.PaneEnd = OfficeColor.clXPBluePaneEnd;

					fItemColor.Background = OfficeColor.clXPBlueItemBack;
					fItemColor.Selected = OfficeColor.clXPBlueItemSelected;
					fItemColor.Pressed = OfficeColor.clXPBlueItemPressed;
					fItemColor.Border = OfficeColor.clXPBlueItemFrame;
					break;
				case ThemeColorIndex.Luna_Olive:
					fWndColor.Border = OfficeColor.clXPHomeSteadWndFrame;
					fWndColor.Background = OfficeColor.clXPHomeSteadWndBack;

					fBtnColor.Border = OfficeColor.clXPHomeSteadBtnFrame;
					fBtnColor.FocusedBegin = OfficeColor.clXPStyleBtnFocusedBegin;
					fBtnColor.FocusedEnd = OfficeColor.clXPStyleBtnFocusedEnd;
					fBtnColor.SelectedBegin = OfficeColor.clXPHomeSteadBtnSelectBegin;
					fBtnColor.SelectedEnd = OfficeColor.clXPHomeSteadBtnSelectEnd;
					fBtnColor.PaneBegin = OfficeColor.clXPHomeSteadPaneBegin;
					fBtnColor.PaneEnd = OfficeColor.clXPHomeSteadPaneEnd;

					fItemColor.Background = OfficeColor.clXPHomeSteadItemBack;
					fItemColor.Selected = OfficeColor.clXPHomeSteadItemSelected;
					fItemColor.Pressed = OfficeColor.clXPHomeSteadItemPressed;
					fItemColor.Border = OfficeColor.clXPHomeSteadItemFrame;
					break;
				case ThemeColorIndex.Luna_Silver:
					fWndColor.Border = OfficeColor.clXPMetallicWndFrame;
					fWndColor.Background = OfficeColor.clXPMetallicWndBack;

					fBtnColor.Border = OfficeColor.clXPMetallicBtnFrame;
					fBtnColor.FocusedBegin = OfficeColor.clXPStyleBtnFocusedBegin;
					fBtnColor.FocusedEnd = OfficeColor.clXPStyleBtnFocusedEnd;
					fBtnColor.SelectedBegin = OfficeColor.clXPMetallicBtnSelectBegin;
					fBtnColor.SelectedEnd = OfficeColor.clXPMetallicBtnSelectEnd;
					fBtnColor.PaneBegin = OfficeColor.clXPMetallicPaneBegin;
					fBtnColor.PaneEnd = OfficeColor.clXPMetallicPaneEnd;

					fItemColor.Background = OfficeColor.clXPMetallicItemBack;
					fItemColor.Selected = OfficeColor.clXPMetallicItemSelected;
					fItemColor.Pressed = OfficeColor.clXPMetallicItemPressed;
					fItemColor.Border = OfficeColor.clXPMetallicItemFrame;
					break;
				// The Office 2007 and 2010 cases share the 2007 button gradients, also set Shadow,
				// and copy the window border into the item border.
				case ThemeColorIndex.Office2007_Blue:
					fBtnColor.FocusedBegin = OfficeColor.cl2007StyleBtnFocusedBegin;
					fBtnColor.FocusedEnd = OfficeColor.cl2007StyleBtnFocusedEnd;
					fBtnColor.SelectedBegin = OfficeColor.cl2007StyleBtnSelectedBegin;
					fBtnColor.SelectedEnd = OfficeColor.cl2007StyleBtnSelectedEnd;

					fWndColor.Border = OfficeColor.cl2007BlueWndFrame;
					fWndColor.Background = OfficeColor.cl2007BlueWndBackBegin;
					fWndColor.Shadow = OfficeColor.cl2007BlueWndBackEnd;
					fBtnColor.PaneBegin = OfficeColor.cl2007BluePaneBegin;
					fBtnColor.PaneEnd = OfficeColor.cl2007BluePaneEnd;
					fBtnColor.Border = OfficeColor.cl2007StyleBtnFrameSelected;

					fItemColor.Background = OfficeColor.cl2007BlueItemBack;
					fItemColor.Selected = OfficeColor.cl2007BlueItemSelected;
					fItemColor.Pressed = OfficeColor.cl2007BlueItemPressed;
					fItemColor.Border = fWndColor.Border;
					break;
				case ThemeColorIndex.Office2007_Silver:
					fBtnColor.FocusedBegin = OfficeColor.cl2007StyleBtnFocusedBegin;
					fBtnColor.FocusedEnd = OfficeColor.cl2007StyleBtnFocusedEnd;
					fBtnColor.SelectedBegin = OfficeColor.cl2007StyleBtnSelectedBegin;
					fBtnColor.SelectedEnd = OfficeColor.cl2007StyleBtnSelectedEnd;

					fWndColor.Border = OfficeColor.cl2007SilverWndFrame;
					fWndColor.Background = OfficeColor.cl2007SilverWndBackBegin;
					fWndColor.Shadow = OfficeColor.cl2007SilverWndBackEnd;
					fBtnColor.PaneBegin = OfficeColor.cl2007SilverPaneBegin;
					fBtnColor.PaneEnd = OfficeColor.cl2007SilverPaneEnd;
					fBtnColor.Border = OfficeColor.cl2007StyleBtnFrameSelected;

					fItemColor.Background = OfficeColor.cl2007SilverItemBack;
					fItemColor.Selected = OfficeColor.cl2007SilverItemSelected;
					fItemColor.Pressed = OfficeColor.cl2007SilverItemPressed;
					fItemColor.Border = fWndColor.Border;
					break;
				case ThemeColorIndex.Office2007_Black:
					fBtnColor.FocusedBegin = OfficeColor.cl2007StyleBtnFocusedBegin;
					fBtnColor.FocusedEnd = OfficeColor.cl2007StyleBtnFocusedEnd;
					fBtnColor.SelectedBegin = OfficeColor.cl2007StyleBtnSelectedBegin;
					fBtnColor.SelectedEnd = OfficeColor.cl2007StyleBtnSelectedEnd;

					fWndColor.Border = OfficeColor.cl2007BlackWndFrame;
					fWndColor.Background = OfficeColor.cl2007BlackWndBackBegin;
					fWndColor.Shadow = OfficeColor.cl2007BlackWndBackEnd;
					fBtnColor.PaneBegin = OfficeColor.cl2007BlackPaneBegin;
					fBtnColor.PaneEnd = OfficeColor.cl2007BlackPaneEnd;
					fBtnColor.Border = OfficeColor.cl2007StyleBtnFrameSelected;

					fItemColor.Background = OfficeColor.cl2007BlackItemBack;
					fItemColor.Selected = OfficeColor.cl2007BlackItemSelected;
					fItemColor.Pressed = OfficeColor.cl2007BlackItemPressed;
					fItemColor.Border = fWndColor.Border;
					break;
				case ThemeColorIndex.Office2010_Blue:
					fBtnColor.FocusedBegin = OfficeColor.cl2007StyleBtnFocusedBegin;
					fBtnColor.FocusedEnd = OfficeColor.cl2007StyleBtnFocusedEnd;
					fBtnColor.SelectedBegin = OfficeColor.cl2007StyleBtnSelectedBegin;
					fBtnColor.SelectedEnd = OfficeColor.cl2007StyleBtnSelectedEnd;

					fWndColor.Border = OfficeColor.cl2010BlueWndFrame;
					fWndColor.Background = OfficeColor.cl2010BlueWndBackBegin;
					fWndColor.Shadow = OfficeColor.cl2010BlueWndBackEnd;
					fBtnColor.PaneBegin = OfficeColor.cl2010BluePaneBegin;
					fBtnColor.PaneEnd = OfficeColor.cl2010BluePaneEnd;
					fBtnColor.Border = OfficeColor.cl2007StyleBtnFrameSelected;

					fItemColor.Background = OfficeColor.cl2010BlueItemBack;
					fItemColor.Selected = OfficeColor.cl2010BlueItemSelected;
					fItemColor.Pressed = OfficeColor.cl2010BlueItemPressed;
					fItemColor.Border = fWndColor.Border;
					break;
				case ThemeColorIndex.Office2010_Silver:
					fBtnColor.FocusedBegin = OfficeColor.cl2007StyleBtnFocusedBegin;
					fBtnColor.FocusedEnd = OfficeColor.cl2007StyleBtnFocusedEnd;
					fBtnColor.SelectedBegin = OfficeColor.cl2007StyleBtnSelectedBegin;
					fBtnColor.SelectedEnd = OfficeColor.cl2007StyleBtnSelectedEnd;

					fWndColor.Border = OfficeColor.cl2010SilverWndFrame;
					fWndColor.Background = OfficeColor.cl2010SilverWndBackBegin;
					fWndColor.Shadow = OfficeColor.cl2010SilverWndBackEnd;
					fBtnColor.PaneBegin = OfficeColor.cl2010SilverPaneBegin;
					fBtnColor.PaneEnd = OfficeColor.cl2010SilverPaneEnd;
					fBtnColor.Border = OfficeColor.cl2007StyleBtnFrameSelected;

					fItemColor.Background = OfficeColor.cl2010SilverItemBack;
					fItemColor.Selected = OfficeColor.cl2010SilverItemSelected;
					fItemColor.Pressed = OfficeColor.cl2010SilverItemPressed;
					fItemColor.Border = fWndColor.Border;
					break;
				// Unlike the other Office cases, this one uses the pane colors for the focused
				// gradient and has its own button and item borders.
				case ThemeColorIndex.Office2010_Black:
					fBtnColor.FocusedBegin = OfficeColor.cl2010BlackPaneBegin;
					fBtnColor.FocusedEnd = OfficeColor.cl2010BlackPaneEnd;
					fBtnColor.SelectedBegin = OfficeColor.cl2007StyleBtnSelectedBegin;
					fBtnColor.SelectedEnd = OfficeColor.cl2007StyleBtnSelectedEnd;

					fWndColor.Border = OfficeColor.cl2010BlackWndFrame;
					fWndColor.Background = OfficeColor.cl2010BlackWndBackBegin;
					fWndColor.Shadow = OfficeColor.cl2010BlackWndBackEnd;
					fBtnColor.PaneBegin = OfficeColor.cl2010BlackPaneBegin;
					fBtnColor.PaneEnd = OfficeColor.cl2010BlackPaneEnd;
					fBtnColor.Border = OfficeColor.cl2010BlackBtnBorder;

					fItemColor.Background = OfficeColor.cl2010BlackItemBack;
					fItemColor.Selected = OfficeColor.cl2010BlackItemSelected;
					fItemColor.Pressed = OfficeColor.cl2010BlackItemPressed;
					fItemColor.Border = OfficeColor.cl2010BlackItemBorder;
					break;
				// Only the borders and backgrounds are set here, so the gradient, pane and pressed
				// colors keep whatever the previous scheme left in them.
				case ThemeColorIndex.Aero:
					fWndColor.Border = OfficeColor.clVistaAeroWndFrame;
					fWndColor.Background = OfficeColor.clVistaAeroWndBack;

					fBtnColor.Border = OfficeColor.clVistaAeroBtnFrame;
					fBtnColor.BorderShadow = OfficeColor.clVistaAeroBtnFrameShadow;

					fItemColor.Border = OfficeColor.clVistaAeroItemFrame;
					fItemColor.Background = OfficeColor.clVistaAeroItemBack;
					break;
				// Royale changes nothing here; only the menu colors below are recomputed from the
				// existing button colors.
				case ThemeColorIndex.Royale:
					break;
			}

			// Runs for every index after the switch, so the menu always matches the button colors
			// just chosen.
			fMenuColor.Background = SystemColors.Window;
			fMenuColor.ItemBackground = SystemColors.Window;
			// Menu item border is the button border made darker by 10, and the selected item is
			// the focused gradient end made lighter by 20, both through Utils.
			fMenuColor.ItemBorder = Utils.DarkerColor(fBtnColor.Border, 10);
			fMenuColor.ItemSelected = Utils.LighterColor(fBtnColor.FocusedEnd, 20);
			fMenuColor.ItemIconArea = fBtnColor.PaneBegin;
		}

		/// <summary>
		/// The ratio is never below 1. For example, 120 pixels per inch gives 120 / 96 = 1.25,
		/// while 72 gives 0.75, which is raised to 1.
		/// </summary>
		internal virtual Double GetDPIratio()
		{
			Double DPIratio = 1;
			// The common 96 DPI case skips the division and returns 1.
			if (PixelsPerInch == PixelsPerInchNormal) 
				return DPIratio;

			DPIratio = (Double)PixelsPerInch / PixelsPerInchNormal;
			if (DPIratio < 1) DPIratio = 1;

			return DPIratio;
		}

		#endregion

		#region IDispose
		/// <summary>
		/// Closes the theme data handle when one was opened and frees the transparent bitmap copy
		/// before the base control is disposed.
		/// </summary>
		public void Dispose()
		{
            if (fTheme != 0) 
			{
				// The result of CloseThemeData is stored back in fTheme.
				fTheme = WindowsAPI.CloseThemeData((IntPtr)fTheme);
            }
            if (fThemeResourceBitmapT != null) fThemeResourceBitmapT.Dispose();
		    base.Dispose();
        }
		#endregion

		#region ObdelixTheme members
		internal IntPtr HostHandle
		{
			get 
			{ 
				return fHostHandle;
			}
		}

		/// <summary>
		/// Raised by DoThemeChanged after the colors have been rebuilt, so handlers can read the
		/// new values.
		/// </summary>
		internal event EventHandler OnThemeChanged;

		/// <summary>
		/// Chooses the current scheme and font; any failure is logged and rethrown to the caller.
		/// </summary>
		internal void ObdelixRefresh()
		{
			try 
			{
				// Set on the field, so no colors are rebuilt by this line.
				fThemeIndex = ThemeColorIndex.Classic;

				try {
					WindowsAPI.LogFontStyles FontStyle = WindowsAPI.LogFontStyles.FW_BOLD;
					// Takes the system menu font in bold as this control's font.
					WindowsAPI.LOGFONT lf = WindowsAPI.GetSystemFont(WindowsAPI.NCFont.ncMenuFont, FontStyle);
					if (Math.Abs(lf.lfHeight) < -11) lf.lfHeight = 11;
					this.Font = Font.FromLogFont(lf);
				} catch (Exception err) {
					Log.AddWarning("ObdelixTheme.ObdelixRefresh - Change system font: " + err.Message);
					throw err;
				}

				// Assigning Unknown first resets every color set to system colors, so a later
				// assignment that does not happen still leaves a consistent set.
				ThemeIndex = ThemeColorIndex.Unknown;
				// Hosts flagged by Initialize take the scheme from MSO_Message; if that object is
				// missing, the Unknown colors stay.
				if (fOfficeThemeAvailable)
				{
					if (MSO_Message != null) ThemeIndex = MSO_Message.ThemeIndex;
				}
				else 
				{
					//default to classic theme
					ThemeIndex = ThemeColorIndex.Classic;
					// Without visual styles the index stays Classic; otherwise the theme file and
					// color scheme names decide it.
					if (fThemesAvailable) 
					{
						StringBuilder szThemeFile = new StringBuilder(255);
						StringBuilder szColorBuf = new StringBuilder(255);
						StringBuilder szSizeBuf = new StringBuilder(255);
						// Each buffer holds up to 255 characters; only the file name and the color
						// scheme name are used afterwards.
						WindowsAPI.GetCurrentThemeName(szThemeFile,255,
							szColorBuf,255,
							szSizeBuf,255);
						//  The color scheme name identifies the Luna variant,
						//  i.e. if Color buffer = NORMALCOLOR then
						//      fThemeIndex = ThemeColorIndex.Luna_Blue
						fThemeFileName = szThemeFile.ToString();
						fColorBuf = szColorBuf.ToString();
						//subtract the PATH portion of the theme name
						string sJustFileName = "";
						// When no theme file name comes back, sJustFileName stays empty and no
						// Luna or Aero test can match.
						if (szThemeFile.Length > 0)
						{
							fThemeFileName = szThemeFile.ToString();
                            sJustFileName = System.IO.Path.GetFileName(fThemeFileName);
						}

						// A theme name can be returned while styles are turned off, so the Luna
						// and Aero choices need IsThemeActive to be true.
						fThemeActive = WindowsAPI.IsThemeActive();
						sJustFileName = sJustFileName.ToUpper();
						if (fThemeActive) 
						{
							// Compared in upper case. For example, a theme file named
							// Luna.msstyles with the color scheme Metallic gives Luna_Silver, and
							// an unrecognized color scheme leaves Classic.
							if (sJustFileName.StartsWith("LUNA")) 
							{
								if ((fColorBuf.ToUpper() == "NORMALCOLOR")) 
								{
									ThemeIndex = ThemeColorIndex.Luna_Blue;
								} 
								else if (fColorBuf.ToUpper() == "HOMESTEAD") 
								{
									ThemeIndex = ThemeColorIndex.Luna_Olive;
								} 
								else if (fColorBuf.ToUpper() == "METALLIC") 
								{
									ThemeIndex = ThemeColorIndex.Luna_Silver;
								}
							} 
							else if (sJustFileName.StartsWith("AERO")) 
							{
								// Any theme file name beginning with AERO maps to Aero whatever
								// its color scheme is.
								ThemeIndex = ThemeColorIndex.Aero;
							}
						}
					}
				}
			} 
			catch (Exception Error) 
			{
				Log.AddException(Error.Message, "ObdelixRefresh");
				throw Error;
			}
		}

		/// <summary>
		/// Draws the 3D border once per unit of width, shrinking the same rectangle each pass; the
		/// shrink adds up, so for width 3 the borders sit 0, 1 and 3 pixels inside the original.
		/// </summary>
		internal void DrawFrame3D(System.Drawing.Graphics dc, Rectangle rect, int width, Border3DStyle style, Border3DSide sides)
		{
			try 
			{
				if(width == 0) return;

				// Works on a copy so the caller's rectangle is not changed by Inflate.
				Rectangle _wrect = new Rectangle(rect.Location , rect.Size);

				for (int i = 0; i < width; i++)
				{
					_wrect.Inflate(-i, -i);
					ControlPaint.DrawBorder3D(dc , _wrect , style, sides);
				}
			}
			catch (Exception Error) 
			{
				Log.AddException(Error.Message, "ObdelixTheme.DrawFrame3D");
				throw Error;
			}
		}

		/// <summary>
		/// Same pattern as DrawFrame3D with a flat colored border; a width of zero draws nothing.
		/// </summary>
		internal void DrawFrame(Graphics dc, Rectangle rect, int width, Color BorderColor, ButtonBorderStyle style)
		{
			try
			{

				if (width == 0) return;

				Rectangle _wrect = new Rectangle(rect.Location, rect.Size);

				// Inflate acts on the same rectangle, so for width 3 the borders are inset by 0, 1
				// and 3 pixels.
				for (int i = 0; i < width; i++)
				{
					_wrect.Inflate(-i, -i);
					ControlPaint.DrawBorder(dc, _wrect, BorderColor,style);
				}
			}
			catch (Exception Error) 
			{
				Log.AddException(Error.Message, "ObdelixTheme.DrawFrame 1");
				throw Error;
			}
		}

		/// <summary>
		/// Draws width nested one-pixel rectangles in one pen.
		/// </summary>
		internal void DrawFrame(System.Drawing.Graphics dc, Rectangle rect, int width, Color BorderColor)
		{
			try
			{
				Pen penrect = new Pen(BorderColor);
				if (width == 0) return;

                // Each pass starts again from the caller's rectangle, so for width 3 the insets
                // are 0, 1 and 2 pixels.
                for (int i = 0; i < width; i++)
                {
                    Rectangle _rect = new Rectangle(rect.Location, rect.Size);
                    _rect.Inflate(-i, -i);
                    dc.DrawRectangle(penrect, _rect);
                }
				penrect.Dispose();
			} 
			catch (Exception Error) 
			{
				Log.AddException(Error.Message, "ObdelixTheme.DrawFrame 2");
				throw Error;
			}
		}

		/// <summary>
		/// Draws solid borders of the given width only on the requested sides, by passing a width
		/// of zero for the others to ControlPaint.DrawBorder.
		/// </summary>
		internal void DrawFrame(System.Drawing.Graphics dc, Rectangle rect, int width, Color BorderColor, System.Windows.Forms.Border3DSide sides)
		{
			try
			{

				// A side that is not among the flags keeps width 0 and is not drawn.
				int left = 0; int top = 0; int right = 0; int bottom = 0;
				if ((sides & Border3DSide.Left) > 0 )    left   = width;
				if ((sides & Border3DSide.Right) > 0 )   right  = width;
				if ((sides & Border3DSide.Top) > 0  )    top    = width;
				if ((sides & Border3DSide.Bottom) > 0 )  bottom = width;

				// Border3DSide.All also holds the Middle flag, so this branch runs only when every
				// bit of All is set.
				if ((sides & Border3DSide.All) == Border3DSide.All) 
				{
					left = width; right = width; top = width; bottom = width;
				}

				ControlPaint.DrawBorder(dc ,rect, BorderColor, left, ButtonBorderStyle.Solid,
					BorderColor, top ,ButtonBorderStyle.Solid, BorderColor, right,
					ButtonBorderStyle.Solid, BorderColor, bottom, ButtonBorderStyle.Solid);
			} 
			catch (Exception Error) 
			{
				Log.AddException(Error.Message, "ObdelixTheme.DrawFrame 3");
				throw Error;
			}
		}

		/// <summary>
		/// Default grip: a vertical column of raised dots.
		/// </summary>
		internal void DrawDots(Graphics dc, Rectangle rect) 
		{
			DrawDots(dc, rect, true, false);
		}

		/// <summary>
		/// Draws up to five grip dots centered in rect, raised or pressed, through a transparent
		/// bitmap the size of rect.
		/// </summary>
		internal void DrawDots(Graphics dc, Rectangle rect, Boolean Vertical, Boolean Pressed) 
		{
			Color _ColorDraw = Color.FromArgb(95,95,95);

			int ndots = 0;
			int y = 0;
			int x = 0;
			double fvalue;
			if (Vertical == true ) 
			{
				// Dots are spaced 4 pixels apart with 6 pixels reserved. For a height of 20: (20 -
				// 6) / 4 = 3.5 rounds to 4 dots, y = (20 - 16) / 2 = 2 gives dots at 2, 6, 10 and
				// 14, and for a width of 10, x = (10 - 3) / 2 = 3.5 rounds to 4.
				fvalue = (rect.Height -6) /(double)4;
				ndots = (int)(Math.Round(fvalue));
				if (ndots> 5) ndots = 5;
				fvalue = (rect.Height - (ndots*4))/(double)2;
				y = (int)Math.Round(fvalue);
				fvalue = (rect.Width -3) /(double)2;
				x = (int)Math.Round(fvalue);
			} 
			else 
			{
				fvalue = (rect.Width -6) /(double)4;
				ndots = (int)Math.Round(fvalue);
				if (ndots > 5) ndots = 5;
				fvalue= (rect.Width - (ndots*4))/(double)2;
				x = (int)Math.Round(fvalue);
				fvalue= (rect.Height -3)/(double)2;
				y = (int)Math.Round(fvalue);
			}

			// Each dot covers up to 3 by 3 pixels from its start, so rect must be at least that
			// big in both directions for SetPixel to stay inside the bitmap.
			Bitmap _BitmapDots = new Bitmap(rect.Width, rect.Height);
			try 
			{
				// The color of the untouched first pixel is made transparent, so only the dot
				// pixels show when drawn over the background.
				_BitmapDots.MakeTransparent(_BitmapDots.GetPixel(0, 0));
				for (int i = 0; i < ndots; i++) 
				{
					int _x, _y;

					if (Vertical == true) 
					{
						_x = x;
						_y = y + (i * 4);
					} 
					else 
					{
						_y = y;
						_x = x + (i * 4);
					}
				
					// A pressed dot is a 2 by 2 grey square moved by one pixel across the grip,
					// while a raised dot has a light top-left and a grey bottom-right edge.
					if (Pressed == true) 
					{
						if (Vertical == true) _x ++; else _y ++;
						_BitmapDots.SetPixel(_x, _y, _ColorDraw);
						_BitmapDots.SetPixel(_x+1, _y, _ColorDraw);
						_BitmapDots.SetPixel(_x, _y+1, _ColorDraw);
						_BitmapDots.SetPixel(_x+1, _y+1, _ColorDraw);
					} 
					else 
					{
						_BitmapDots.SetPixel(_x, _y, SystemColors.Window);
						_BitmapDots.SetPixel(_x+1, _y, SystemColors.Window);
						_BitmapDots.SetPixel(_x, _y+1, SystemColors.Window);
						_BitmapDots.SetPixel(_x+1, _y+1, SystemColors.Control);

						_BitmapDots.SetPixel(_x+2, _y+1, _ColorDraw);

						_BitmapDots.SetPixel(_x+1, _y+2, _ColorDraw);
						_BitmapDots.SetPixel(_x+2, _y+2, _ColorDraw);
					}
				}
				// Stretches the bitmap into rect; the two are the same size, so pixels map one to
				// one.
				dc.DrawImage(_BitmapDots, rect);
			} 
			catch (Exception Error) 
			{
				Log.AddException(Error.Message, "ObdelixTheme.DrawDots: ");
				throw Error;
			} 
			finally 
			{
				// The temporary bitmap is freed whether drawing worked or threw.
				if (_BitmapDots != null) _BitmapDots.Dispose();
			}
		}

		/// <summary>
		/// Default frame: a sunken outer edge on all four sides.
		/// </summary>
		internal void DrawFrameAPI(IntPtr WinHandle, int BorderSize, DrawMode Mode) 
		{
			DrawFrameAPI(WinHandle, BorderSize, Mode, BDR_SUNKENOUTER, BORDER_ALL);
		}

		/// <summary>
		/// Paints a frame directly on the window's device context, covering the non-client area,
		/// either in the theme's window border color or as a system edge.
		/// </summary>
		internal void DrawFrameAPI(IntPtr WinHandle, int BorderSize, DrawMode Mode, uint flags, uint sides) 
		{
			try 
			{
				IntPtr DC = IntPtr.Zero;
				IntPtr hollowBrush = IntPtr.Zero;

				// GetWindowDC covers the whole window, so the coordinates below must be relative
				// to the window's top-left corner rather than its client area.
				DC = WindowsAPI.GetWindowDC(WinHandle);
				// A hollow brush keeps Rectangle from filling the window's interior when the frame
				// is drawn.
				hollowBrush = WindowsAPI.GetStockObject(WindowsAPI.HOLLOW_BRUSH);

				IntPtr oldBrush = WindowsAPI.SelectObject(DC, hollowBrush);
				IntPtr oldPen = IntPtr.Zero;
				IntPtr penrect = IntPtr.Zero;
				WindowsAPI.RECT Rect;
				WindowsAPI.GetWindowRect(WinHandle, out Rect);
				// GetWindowRect gives screen coordinates, and moving the rectangle to the origin
				// turns them into window DC coordinates.
				WindowsAPI.OffsetRect(ref Rect, -Rect.Left, -Rect.Top);
				switch (Mode) 
				{
					case DrawMode.drwThemed:
						// The pen color is built from the red, green and blue parts of the current
						// window border color.
						uint rgbColorFrame = WindowsAPI.ColorToRGB(this.fWndColor.Border.R, this.fWndColor.Border.G, this.fWndColor.Border.B);
						penrect = WindowsAPI.CreatePen(WindowsAPI.PS_SOLID, BorderSize, rgbColorFrame);
						oldPen = WindowsAPI.SelectObject(DC, penrect);
			
						// All four sides at once use a single rectangle; any other mix is drawn
						// line by line.
						if ((sides & BORDER_ALL) == BORDER_ALL) WindowsAPI.RectangleCE(DC, Rect.Left, Rect.Top, Rect.Right, Rect.Bottom);
						else 
						{
							WindowsAPI.POINT pnt;
							if ((sides & BORDER_LEFT)   != 0) 
							{
								WindowsAPI.MoveToEx(DC, Rect.Left, Rect.Top, out pnt);
								WindowsAPI.LineTo(DC, Rect.Left, Rect.Bottom);
							}

							if ((sides &  BORDER_TOP)  != 0) 
							{
								WindowsAPI.MoveToEx(DC, Rect.Left, Rect.Top, out pnt);
								WindowsAPI.LineTo(DC, Rect.Right, Rect.Top);
							}

							if ((sides & BORDER_RIGHT)   != 0) 
							{
								// Right and Bottom lie just outside the window, so those edges are
								// drawn one pixel in.
								WindowsAPI.MoveToEx(DC, Rect.Right - 1, Rect.Top, out pnt);
								WindowsAPI.LineTo(DC, Rect.Right - 1, Rect.Bottom);
							}
							if ((sides & BORDER_BOTTOM) != 0) 
							{
								WindowsAPI.MoveToEx(DC, Rect.Left, Rect.Bottom - 1, out pnt);
								WindowsAPI.LineTo(DC, Rect.Right, Rect.Bottom - 1);
							}
						}
						break;

					case DrawMode.drwSimple:
						// In this mode the look comes from DrawEdge with the given edge flags and
						// sides.
						penrect = WindowsAPI.CreatePen(WindowsAPI.PS_SOLID, BorderSize, (uint)SystemColors.Control.ToArgb());
						oldPen = WindowsAPI.SelectObject(DC, penrect);
						WindowsAPI.DrawEdge(DC, ref Rect, flags, sides);
						break;
				}
			
				// The original brush and pen are put back before the pen is deleted and the DC
				// released, because a GDI object should not be deleted while still selected.
				WindowsAPI.SelectObject(DC, oldBrush);
				WindowsAPI.SelectObject(DC, oldPen);
			
				WindowsAPI.DeleteObject(penrect);
				WindowsAPI.ReleaseDC(WinHandle, DC);
			} 
			catch (Exception Error) 
			{
				Log.AddException(Error.Message, "ObdelixTheme.DrawFrameAPI");
				throw Error;
			}
		}

		#endregion

		#region ObdelixUserControls members

		/// <summary>
		/// Must run before the colors are used: it stores the host data, creates MSO_Message when
		/// needed, sets the DPI ratio and chooses the first scheme.
		/// </summary>
		internal virtual void Initialize(int AAppVersion, int ItemType, IntPtr AHostHandle)
		{
			fAppVersion = AAppVersion;
			// Host versions 12 and 14 are the ones treated as having an Office theme, which
			// switches ObdelixRefresh to MSO_Message.
			fOfficeThemeAvailable = (AAppVersion == 12 || AAppVersion == 14);
			fHostHandle = AHostHandle;
			fItemType = ItemType;

			// The null test keeps a second Initialize from replacing an existing MSO_Message.
			if (MSO_Message == null && fOfficeThemeAvailable)
			{
			    MSO_Message = new ObdelixMSOTheme(this, (OBDELIXHostVersion)AAppVersion);
			}

			// fOfficeThemeAvailable and MSO_Message are set above because ObdelixRefresh reads
			// both.
			fDPIratio = GetDPIratio();
			ObdelixRefresh();
		}

		/// <summary>
		/// Rebuilds the scheme before raising the event, so handlers see the new colors.
		/// </summary>
		internal virtual void DoThemeChanged()
		{
			ObdelixRefresh();
			if (OnThemeChanged != null)
				OnThemeChanged(this, new EventArgs());
		}

		#endregion

		#region Form events

		protected override void WndProc(ref Message m) 
		{
			// The base handler runs first; WM_THEMECHANGED then triggers the refresh and the
			// OnThemeChanged event.
			base.WndProc(ref m);
			switch (m.Msg) 
			{
				case WM_THEMECHANGED:
					DoThemeChanged();
					break;
			}
		}
        #endregion
    }
}
