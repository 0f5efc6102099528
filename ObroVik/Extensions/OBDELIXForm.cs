/*
 * Embeds a Windows Forms window into a host application's window. The form is re-parented into an
 * ObdelixContainerPane and talks to the host app window by sending SubclassMessages values with
 * structures marshalled into unmanaged memory. Initialize must run before InitProprties, because
 * it creates the region, theme, app-window, container and pane helpers that InitProprties
 * configures. ShowInternal registers the form through ObdelixInject, and Hide and Dispose undo
 * that through ObdelixReject, which may hand the container over to another form with
 * ObdelixExtract. WndProc answers the same message family from other windows and paints the
 * floating border. fInjected, fVisible, FormRegion.State and fAppWindow's procedure pointers carry
 * the shared state.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Reflection;
using Microsoft.Win32;

namespace ObroVik.Extensions
{
	/// <summary>
	/// OBDELIXForm is a docking and adjacent utility form embedded into the window of a host application.
	/// </summary>
	public class OBDELIXForm : Form
    {
        #region internal fields

        internal const int DefaultBorderSize = 1;
        /// <summary>
        /// Bit mask of all four sides, using the same flags the WM_NCCALCSIZE handler tests: left
        /// 1, top 2, right 4 and bottom 8, so 1 + 2 + 4 + 8 = 15 keeps a frame on every edge.
        /// </summary>
        internal const uint DefaultBorderSides = 15u;

	    /// <summary>
	    /// Set to true by ObdelixInject only when the host's msgAddForm reply is not SUCCESSCODE
	    /// and the window procedure was installed. It is cleared by ObdelixReject, by a successful
	    /// ObdelixExtract and by a failed inject, and most sizing, storing and reject branches test
	    /// it.
	    /// </summary>
	    internal bool fInjected;
        internal AppWindowProperty fAppWindowProperty;
        internal IntPtr fHostHandle;

        /// <summary>
        /// When this handle is greater than zero, InitProprties routes all app-window messages to
        /// it instead of fAppHandle.
        /// </summary>
        internal IntPtr fEmulateWindow;
        internal OBDELIXWindowLayout fObdelixLayout;
        internal IntPtr fAppHandle = IntPtr.Zero;
        internal int fItemType;
        internal int fContainerType;
        internal int fHostVersion;
        /// <summary>
        /// InitProprties normalizes this to 0 or 2. Only 0 lets the user resize the form (see
        /// EnableSize).
        /// </summary>
        internal int fSplitterStyle;
        /// <summary>
        /// Backs the public Visible property, which hides Form.Visible. It records whether the form
        /// is logically embedded, which can differ from whether its window is actually shown
        /// (base.Visible).
        /// </summary>
        internal bool fVisible;
        internal Icon fIcon;
        internal FormWindowState fWindowState;
        internal int VOffset;
        internal bool FSplitButtonVisible = true;

        /// <summary>
        /// Its x and y give the location passed to base.SetBoundsCore when a dock layout changes
        /// size.
        /// </summary>
        internal WindowsAPI.WINDOWPOS ScreenPos = new WindowsAPI.WINDOWPOS();
        internal FormBorderStyle fFormBorderStyle = FormBorderStyle.None;
        /// <summary>
        /// fUserWidth and fUserHeight hold the user size without the region border. UserWidth and
        /// UserHeight add that border back when the values are read.
        /// </summary>
        internal int fUserHeight = 0;
        internal int fUserWidth = 0;
        /// <summary>
        /// Initial size captured in Initialize. InitProprties resets the user size to it, and
        /// msgGetFormDefaultSize reports it.
        /// </summary>
        internal int fDefaultWidth = 0;
        internal int fDefaultHeight = 0;
        /// <summary>
        /// Makes Activated and Deactivate alternate: DoActivated raises only while this is false
        /// and then sets it, and DoDeactivate raises only while it is true and then clears it.
        /// </summary>
        internal bool ActivateEventFlag = false;
        internal Color oldBackColor = SystemColors.Control;

        internal ObdelixContainerPane fContainerPane;
        internal ObdelixContainer fContainer;
        internal ObdelixFormParam FormParam;
        internal ObdelixTheme fTheme;
        internal ObdelixFormRegion fFormRegion;
        internal ObdelixAppWindow fAppWindow;

        private OBDELIXInternalRegionBorderStyle fRegionBorderStyle = OBDELIXInternalRegionBorderStyle.FixedSingle;
        internal bool AlwaysShowHeader = false;
        internal bool CloseButtonOnHeader = false;
        #endregion

        #region private fields
        private const int WM_NCPAINT = 0x0085;
        private const int WM_THEMECHANGED = 0x031A;
        private const int RGN_XOR = 3;
        private const int COLOR_BTNSHADOW = 16;

        private Container components = null;
        private bool childMode = true;
        private CreateParams fCreateParams = new CreateParams();
        private Icon defaultIcon = null;
        private Bitmap fIconImage = null;
        /// <summary>
        /// Snapshot of fVisible taken when LockVisible is switched on; it is copied back into
        /// fVisible when the lock is released.
        /// </summary>
        internal bool UserVisible = false;
        /// <summary>
        /// While true, the Visible setter only stores the flag and neither shows nor hides the
        /// window.
        /// </summary>
        private bool _lockVisible = false;
        internal bool fIsClientLayout = false;
        private bool fIsFloating = false;
        /// <summary>
        /// Cached window handle. It is filled lazily by ObdelixHandle and reset by Initialize.
        /// </summary>
        private IntPtr _obdelixHandle = IntPtr.Zero;
        private bool fInstanceFocused = false;
        private Size verifySize = new Size();
        /// <summary>
        /// Non-null only while the form floats. TrackingFloating creates it, and ReleaseFloating
        /// disposes it.
        /// </summary>
        private OBDELIXFormHook fFormHook = null;
        /// <summary>
        /// Region state asked for through SetRegionState while the form was not injected and the
        /// message path (SetRegionStateByMessage) did not accept it.
        /// </summary>
        internal ObdelixInternalRegionState NeededRegionState = ObdelixInternalRegionState.ssUnknown;
        private bool socialConnectorAddinConnected = false;
        #endregion

        #region Constructor and Destructror
        /// <summary>
        /// Instantiates an OBDELIXForm class.
        /// </summary>
        public OBDELIXForm()
        {
            using (new LogIndent("OBDELIXForm"))
            {
                InitializeComponent();
	            fIsClientLayout = false;
                // Captures the colour just set by InitializeComponent, before any theme colour
                // replaces BackColor.
                oldBackColor = this.BackColor;
            }
		}
        /// <summary>
        /// Releases the unmanaged resources used by the OBDELIXForm object and optionally releases the managed resources.
        /// </summary>
        /// <param name="disposing"></param>
        protected override void Dispose(bool disposing)
        {
            using (new LogIndent(String.Format("*** Dispose({0})[{1}][{2}]", disposing, GetType().Name, Text)))
            {
                if (disposing)
                {
                    if (components != null)
                    {
                        components.Dispose();
                        components = null;
                    }
                    if (!this.DesignMode)
                    {
                        if (fVisible)
                        {
                            // Reject runs before the helpers are disposed, because ObdelixReject
                            // uses fAppWindow, fContainer and fContainerPane, which
                            // DisposeObdelixObject sets to null.
                            ObdelixReject();
                        }
                        DisposeObdelixObject();
                        GC.SuppressFinalize(this);
                    }
                    
                }
                base.Dispose(disposing);
            }           
        }
        #endregion

        #region Hidden Methods and properties
        /// <summary>
        /// Resets the embedding state and builds the helper objects. Call it once after
        /// construction and before InitProprties, which dereferences fAppWindow, fFormRegion,
        /// fTheme and fContainerPane without null checks.
        /// </summary>
        internal void Initialize()
        {
            if (!this.DesignMode)
            {
                using (new LogIndent("Initialize"))
                {
                    fSplitterStyle = 0;
                    fInjected = false;
                    _obdelixHandle = IntPtr.Zero;
                    base.AutoSize = false;
                    base.Visible = false;
                    fVisible = false;
                    fIcon = null;
                    fIsFloating = false;
                    _lockVisible = false;
                    UserVisible = fVisible;
                    ActivateEventFlag = false;
                    fFormBorderStyle = FormBorderStyle.None;
                    WindowState = FormWindowState.Normal;
                    fWindowState = FormWindowState.Normal;
                    Log.AddMessage("WindowsAPI.SetParent");
                    // Reading ObdelixHandle forces window creation here. Passing a zero parent
                    // detaches the window from any previous parent.
                    WindowsAPI.SetParent(ObdelixHandle, IntPtr.Zero);
                    CreateObdelixObjectInstances();
                    // The null check matters because CreateObdelixObjectInstances is virtual and
                    // an override may leave fTheme unset.
                    if (fTheme != null) fTheme.OnThemeChanged += new EventHandler(DoThemeChanged);
                    Log.AddMessage("fAppWindow.SetAddress(this.ObdelixHandle)");
                    fAppWindow.SetAddress(ObdelixHandle);
                    // Dimentions
                    fDefaultWidth = Width + BorderSize * 2;
		            fDefaultHeight = Height + BorderSize * 2;
                    fUserWidth = fDefaultWidth;
                    fUserHeight = fDefaultHeight;
                }
            }
        }

        /// <summary>
        /// Builds the client-layout service form. The flag and the layout are set first so that the
        /// later InitProprties call keeps the layout Client, whatever the host property says.
        /// </summary>
        internal static OBDELIXForm CreateInstanceForClientLayout()
        {
            using (new LogIndent("OBDELIXForm.CreateInstanceForClientLayout"))
            {
                OBDELIXOlServiceForm clientLayoutForm = new OBDELIXOlServiceForm();
                clientLayoutForm.fIsClientLayout = true;
                clientLayoutForm.fObdelixLayout = OBDELIXWindowLayout.Client;
                Log.AddMessage("clientLayoutForm.Initialize");
                clientLayoutForm.Initialize();
                return clientLayoutForm;
            }
        }

        internal bool SocialConnectorAddinConnected
        {
            get { return socialConnectorAddinConnected; }
            set { socialConnectorAddinConnected = value; }
        }

        #endregion

        #region Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.SuspendLayout();
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.AutoScroll = true;
            base.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.ClientSize = new System.Drawing.Size(292, 266);
            this.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
            this.Name = "OBDELIXForm";
            this.ShowInTaskbar = false;
            this.Text = "OBDELIXForm";
            this.ResumeLayout(false);
        }
        #endregion

        #region internal Method and properties	
        internal ObdelixFormRegion FormRegion
        {
            get { return fFormRegion;}
        }

        /// <summary>
        /// SWP_FRAMECHANGED with no move, size, z-order or activation makes Windows send
        /// WM_NCCALCSIZE again and repaint the frame, so the handler in WndProc reapplies the
        /// current BorderSize and BorderSides.
        /// </summary>
        internal void BorderChanged()
        {
            WindowsAPI.SetWindowPosAndRestoreStyle(ObdelixHandle, IntPtr.Zero, 0, 0, 0, 0, (int) (WindowsAPI.SWPCOMMANDS.SWP_NOZORDER |
                WindowsAPI.SWPCOMMANDS.SWP_NOACTIVATE |
                WindowsAPI.SWPCOMMANDS.SWP_FRAMECHANGED | WindowsAPI.SWPCOMMANDS.SWP_NOSIZE | WindowsAPI.SWPCOMMANDS.SWP_NOMOVE));
        }

        /// <summary>
        /// 6-pixel frame only while floating. Docked forms get 0, so WM_NCCALCSIZE leaves their
        /// client rectangle equal to the window rectangle.
        /// </summary>
        internal virtual int BorderSize
        {
            get { return IsFloating ? 6 : 0; }
        }

        /// <summary>
        /// FixedSingle gives 1 pixel per edge. None, and any other value, gives 0.
        /// </summary>
        internal int RegionBorderSize
        {
            get
            {
                int borderSize = 0;
                switch (RegionBorderStyle)
                {
                    case OBDELIXInternalRegionBorderStyle.None:
                        borderSize = 0;
                        break;
                    case OBDELIXInternalRegionBorderStyle.FixedSingle:
                        borderSize = 1;
                        break;
                }
                return borderSize;
            }
        }

        /// <summary>
        /// With fUserHeight 200, a FixedSingle border reads as 202. With no region border and a
        /// visible header it reads as 201, and with neither it reads as 200. The setter applies the
        /// same rule in reverse, so a write followed by a read returns the same value.
        /// </summary>
        internal int UserHeight
        {
            get
            {
                int borderSize = this.RegionBorderSize;
                if (IsHeaderVisible() && borderSize == 0)
                    return fUserHeight + 1;
                else
                    return fUserHeight + borderSize*2;
            }
            set
            {
                int borderSize = this.RegionBorderSize;
                if (IsHeaderVisible() && borderSize == 0)
                    fUserHeight = value - 1;
                else
                    fUserHeight = value - borderSize * 2;
            }
        }

        /// <summary>
        /// With FixedSingle borders, fUserWidth 300 reads as 302, and assigning 302 stores 300.
        /// </summary>
        internal int UserWidth
        {
            get { return fUserWidth + RegionBorderSize*2;}
            set { fUserWidth = value - RegionBorderSize*2;}
        }

        internal virtual bool OSCConnected
        {
            get { return false;}
        }

        internal OBDELIXInternalRegionBorderStyle RegionBorderStyle
        {
            get { return fRegionBorderStyle;}
            set
            {
                // The app window is refreshed only on an actual change, so assigning the same
                // style again costs nothing.
                if (fRegionBorderStyle != value)
                {
                    fRegionBorderStyle = value;
                    if (fAppWindow != null && fAppWindow != null)
                        fAppWindow.ObdelixRefresh();
                }
            }
        }

        /// <summary>
        /// Uses the same side flags as WM_NCCALCSIZE. Every side is framed unless the form is
        /// docked with no region border; in that case no side is framed, or only the top side (flag
        /// 2) when the header is shown.
        /// </summary>
        internal virtual uint BorderSides
        {
            get
            {
                uint _BorderSides = DefaultBorderSides;
                if (!IsFloating && RegionBorderStyle == OBDELIXInternalRegionBorderStyle.None)
                {
                    _BorderSides = 0;
                    if (IsHeaderVisible())
                        _BorderSides = 2;
                }
                return _BorderSides;
            }
        }

        internal int MinFormOnContainerWhenShowHeader
        {
            get
            {
                // The || binds tighter than ?:, so either condition selects 0. IsHeaderVisible
                // compares the container count against this value: 0 means the header always
                // shows, and 2 means it shows only when two or more forms share the container.
                return AlwaysShowHeader || 
                        FormRegion.State == ObdelixInternalRegionState.ssMinimized
                        ? 0
                        : 2;
            }
        }
        
        /// <summary>
        /// fContainer must exist before fContainerPane, because the pane is built from it.
        /// </summary>
        internal virtual void CreateObdelixObjectInstances()
        {
            using (new LogIndent("CreateObdelixObjectInstances"))
            {
                fFormRegion = new ObdelixFormRegion(this);
                fTheme = new ObdelixTheme();
                fAppWindow = new ObdelixAppWindow(this);
                fContainer = new ObdelixContainer(this);
                fContainerPane = new ObdelixContainerPane(fContainer);
            }
        }
        
        /// <summary>
        /// Disposes in roughly the reverse order of creation. fFormRegion is only released, not
        /// disposed.
        /// </summary>
        internal virtual void DisposeObdelixObject()
        {
            if (fContainerPane != null)
            {
                fContainerPane.Dispose();
                fContainerPane = null;
            }

            if (fContainer != null)
            {
                fContainer.Dispose();
                fContainer = null;
            } 
            
            if (fAppWindow != null)
            {
                fAppWindow.Dispose();
                fAppWindow = null;
            } 
               
            if (fTheme != null)
            {
                fTheme.Dispose();
                fTheme = null;
            }
                
            if (fFormRegion != null)
            {
                fFormRegion = null;
            }
           
        }

        /// <summary>
        /// Adds or removes WS_CHILD on the live window only when the value changes. The
        /// obdelixSetChildMode command in WndProc drives it.
        /// </summary>
        private bool ChildMode
        {
            get { return childMode;	}
            set
            {
                if (childMode != value)
                {
                    childMode = value;
                    if (childMode)
				        WindowsAPI.SetWinAPIProperty(ObdelixHandle, WindowsAPI.WindowStyles.WS_CHILD);
                    else
                        WindowsAPI.UnSetWinAPIProperty(ObdelixHandle, WindowsAPI.WindowStyles.WS_CHILD);
                }
            }
        }
	
        /// <summary>
        /// Replaces the style bits computed by the base class with one fixed value each time the
        /// window is created. All other fields come from base.CreateParams.
        /// </summary>
        protected override CreateParams CreateParams
        {
            get 
            { 
                fCreateParams = base.CreateParams;
                fCreateParams.Style = 1174405120;
                return fCreateParams;
            }
        }

        /// <summary>
        /// Draws only when BorderSize is positive, which in the base class means floating. OLxp and
        /// OL2003 use the simple drawing mode, OL2007 to OL2013 use the themed mode, and other host
        /// versions get no frame.
        /// </summary>
        internal virtual void DrawBorder()
        {
            if (BorderSize > 0)
            {
                switch (fHostVersion)
                {
                    case (int)OBDELIXVersionSupport.OLxp:
                    case (int)OBDELIXVersionSupport.OL2003:
                        fTheme.DrawFrameAPI(ObdelixHandle, BorderSize, DrawMode.drwSimple, (int)OBDELIXActiveColorCode.bfXPColor,
                            BorderSides);
		        break;
                    case (int)OBDELIXVersionSupport.OL2007:
                    case (int)OBDELIXVersionSupport.OL2010:
                    case (int)OBDELIXVersionSupport.OL2013:
                        fTheme.DrawFrameAPI(ObdelixHandle, BorderSize, DrawMode.drwThemed, (int)OBDELIXActiveColorCode.bfXPColor,
                            BorderSides);
                        break;
                }
	        }
        }

        /// <summary>
        /// Paints the frame directly into the window DC. System colours are used unless the host is
        /// OL2007 to OL2013, where the theme item colours replace them. The code fills the ring
        /// between the window edge and a rectangle inset by BorderSize, then outlines both edges of
        /// that ring.
        /// </summary>
        internal void DrawBorderFloating()
        {
            if (fTheme == null)
                return;

	        Color border = Utils.GetSystemColor(COLOR_BTNSHADOW);
	        Color fill = Utils.DarkerColor(SystemColors.Control, (int)OBDELIXColorDarker.cdrkLight);
	        TaskItemColor ThemeItemColor = fTheme.fItemColor;
	        if (fHostVersion == (int)OBDELIXVersionSupport.OL2007 ||
		        fHostVersion == (int)OBDELIXVersionSupport.OL2010 ||
                fHostVersion == (int)OBDELIXVersionSupport.OL2013)
	        {
                border = ThemeItemColor.Border;
                fill = ThemeItemColor.Background;
	        }
            IntPtr hdc = WindowsAPI.GetWindowDC(ObdelixHandle);
            Graphics grObject = Graphics.FromHdc(hdc);
            WindowsAPI.RECT wndRect;
            WindowsAPI.GetWindowRect(ObdelixHandle, out wndRect);
            // The window DC has its origin at the window's top-left corner, so the screen
            // rectangle is shifted to start at 0,0. For a 100x50 window with a 6-pixel border,
            // rctBorder becomes (6,6,88,38).
            WindowsAPI.OffsetRect(ref wndRect, -wndRect.Left, -wndRect.Top);
            Rectangle rctBorder = WindowsAPI.GetNetRect(wndRect);
            int nIndentSize = BorderSize;

            rctBorder.Inflate(-nIndentSize, -nIndentSize);
            Region grRgn = new Region(WindowsAPI.GetNetRect(wndRect));
            SolidBrush bBrush = new SolidBrush(fill);
            Pen pen = new Pen(border);

            try
            {
                grRgn.Exclude(rctBorder);
                grObject.FillRegion(bBrush, grRgn);

                // DrawRectangle covers width+1 by height+1 pixels, hence the -1. In the 100x50
                // example the outer outline is (0,0,99,49), and the inner one, drawn just outside
                // the client area, is (5,5,89,39).
                Rectangle elRect = new Rectangle(wndRect.Left, wndRect.Top, wndRect.Right - wndRect.Left - 1,
                    wndRect.Bottom - wndRect.Top - 1);
                grObject.DrawRectangle(pen, elRect);

                elRect = new Rectangle(rctBorder.Left - 1, rctBorder.Top - 1, rctBorder.Width + 1,
                    rctBorder.Height + 1);
                grObject.DrawRectangle(pen, elRect);
                // For OLxp and OL2003, two extra white lines are drawn at insets 1 and 4:
                // (1,1,97,47) and (4,4,91,41) in the 100x50 example.
                if (fHostVersion == (int)OBDELIXVersionSupport.OLxp ||
                    fHostVersion == (int)OBDELIXVersionSupport.OL2003)
                {
                    pen.Color = Color.White;
                    elRect = new Rectangle(wndRect.Left, wndRect.Top, wndRect.Right - wndRect.Left - 1,
                        wndRect.Bottom - wndRect.Top - 1);
                    elRect.Inflate(-1, -1);
                    grObject.DrawRectangle(pen, elRect);
                    elRect.Inflate(-3, -3);
                    grObject.DrawRectangle(pen, elRect);
                }
            }
            finally
            {
                if (pen != null)
                    pen.Dispose();
                if (bBrush != null)
                    bBrush.Dispose();
                if (grRgn != null)
                    grRgn.Dispose();
                if (grObject != null)
                    grObject.Dispose();
                // Pairs the GetWindowDC call and runs even if drawing throws.
                WindowsAPI.ReleaseDC(ObdelixHandle, hdc);
            }
        }
    
        /// <summary>
        /// Reads the non-public static Form.DefaultIcon through reflection the first time it is
        /// used and caches it for later calls.
        /// </summary>
        internal Icon DefaultIcon
        {
            get
            {
                if (defaultIcon == null)
                {
                    Type typeForm = typeof(Form);
                    defaultIcon = (Icon) typeForm.InvokeMember("DefaultIcon",
                                        BindingFlags.NonPublic | 
                                        BindingFlags.Static |
                                        BindingFlags.GetProperty , null, null, null);
                }
                return defaultIcon;
            }
        }

        /// <summary>
        /// Built once from Icon when ShowIcon is set, and later Icon changes do not update it. If
        /// there is no icon, or ShowIcon is false, it stays null and the next call tries again.
        /// </summary>
        internal Bitmap IconImage
        {
            get
            {
                if (fIconImage == null)
                {
                    if (Icon != null && ShowIcon)
                        fIconImage = Icon.ToBitmap();
                }
                return fIconImage;
            }
        }
		
        internal virtual IntPtr PositionInZOrder
        {
            get
            { 
                return (IntPtr)0;
            }
        }

        /// <summary>
        /// Switching the lock on snapshots fVisible, and switching it off restores that snapshot.
        /// Visible writes made during the lock are therefore discarded: visible true, lock, Visible
        /// = false, unlock leaves fVisible true, and the window is never shown or hidden along the
        /// way.
        /// </summary>
        internal bool LockVisible
        {
            get { return _lockVisible; }
            set
            {
                if (_lockVisible != value)
                {
                    _lockVisible = value;
                    if (value)
                    {
                        UserVisible = fVisible;
                    }
                    else
                    {
                        fVisible = UserVisible;
                    }
                }
            }
        }

        internal bool EnableMinimizeRegion()
        {
            return true;
        }

        internal virtual bool EnableOverDragMinimizeEvent()
        {
            return true;
        }
        
        internal bool EnableSize
        {
            // False when the splitter style is nonzero or the item type is OlVisio (IsDockLayout).
            // SetBoundsCore, SetFloatingPos, RegionParamStore and SendFormContainer then switch to
            // the stored user size.
            get { return fSplitterStyle == 0 && !IsDockLayout(); }
        }

        internal bool Injected
        {
            get { return fInjected; }
        }

        internal bool IsClientLayout
        {
            get { return fIsClientLayout;}
        }

        internal bool IsFloating
        {
            get { return fIsFloating; }
        }

        /// <summary>
        /// Reading Handle creates the window if it does not exist yet. Initialize clears the cache,
        /// so the next read fetches the handle again.
        /// </summary>
        internal IntPtr ObdelixHandle
        {
            get
            {
                if (_obdelixHandle == IntPtr.Zero)
                {
                    _obdelixHandle = Handle;
                }
                return _obdelixHandle;
            }
        }
        
        internal virtual void OnActivated()
        {
            if (Activated != null)
            {
                using (new OBDELIXEventRaising("Activated", EventOptions.LockRegionState))
                {
                    Activated(this, new EventArgs());
                }
            }
        }
        
        /// <summary>
        /// Runs only while Visible, meaning fVisible and not the base window state. The flag is set
        /// before the event is raised, so a nested DoActivated call from a handler does nothing.
        /// </summary>
        internal void DoActivated()
	    {
		    if (Visible)
            {
		        if (!ActivateEventFlag)
		        {
		            UpdateCTPParam(ADXCTPUpdateParamType.SetSplitter, 0);
		            ActivateEventFlag = true;
		            OnActivated();
		        }
	        }
	    }

	    internal void DoDeactivate()
        {
		    if (Visible)
            {
                // The flag is cleared even when nobody subscribes to Deactivate, which keeps the
                // pairing with DoActivated intact.
                if (ActivateEventFlag)
                {
			        ActivateEventFlag = false;
			        if (this.Deactivate != null)
                    {
                        using (new OBDELIXEventRaising("Deactivate", EventOptions.LockRegionState))
                        {
                            Deactivate(this, new EventArgs());
                        }
			        }
		        }
	        }
	    }

	    internal virtual void DoInstanceFocused(bool focused)
	    {
		    if (focused)
			    OnOBDELIXEnter();
		    else
			    OnOBDELIXLeave();
	    }

	    /// <summary>
	    /// Wraps the native data object only when a pointer is supplied, so the hook can receive
	    /// null. Effect and Expand go through the virtual OnDragOverMinimized as ref values and are
	    /// copied back into the struct, which the WndProc caller then writes back to LParam.
	    /// </summary>
	    internal void DoInternalDragOverMinimized(ref ObdelixDragOverMinimizedParams DragParams)
        {
		    IDataObject dataObject = null;
		    if (DragParams.DataObject != IntPtr.Zero)
			    dataObject = new DataObject(Marshal.GetObjectForIUnknown(DragParams.DataObject));
		    DragDropEffects Effect = (DragDropEffects) DragParams.Effect;
            bool Expand = DragParams.Expand;
		    OnDragOverMinimized(dataObject, DragParams.KeyState, WindowsAPI.GetNetPoint(DragParams.pt),
			    ref Effect, ref Expand);
            DragParams.Expand = Expand;
            DragParams.Effect = (int) Effect;
		    dataObject = null;
	    }
        
        internal virtual void OnDragOverMinimized(IDataObject dataObject, int keyState, Point pt,
		    ref DragDropEffects effect, ref bool expand)
        {
	    }

        /// <summary>
        /// The enter or leave hook runs only on a change. The obdelixFormFocused command in WndProc
        /// sets this value.
        /// </summary>
        internal bool InstanceFocused
        {
            get { return fInstanceFocused; }
            set
            {
                if (fInstanceFocused != value)
                {
                    fInstanceFocused = value;
                    DoInstanceFocused(fInstanceFocused);
                }
            }
        }

        internal virtual void OffsetFormPosition(OBDELIXWindowLayout layout)
        {
        }

        internal virtual bool IsInspector()
        {
	        // && binds tighter than ||, so the result is true for item types 12 to 17 inclusive or
	        // for OlInspectoItem.
	        return ItemType >= 12 && ItemType <= 17 || ItemType == (int)OBDELIXItemType.OlInspectoItem;
	    }
	
	    internal virtual bool IsSupportAdjacentWindow()
        {
	        // True only for the OlOutLook item type, with a host version from OL2007 to OL2013
	        // inclusive, and when OSCConnected holds, which the base class always reports as
	        // false.
	        if (fItemType == (int)OBDELIXItemType.OlOutLook &&
		        (fHostVersion >= (int) OBDELIXVersionSupport.OL2007 && fHostVersion <= (int) OBDELIXVersionSupport.OL2013))
                return OSCConnected;
            return false;
	    }
	    
        /// <summary>
        /// False before the helpers exist. Otherwise, with AlwaysShowHeader off and the form not
        /// minimized, one form in the container gives 1 &gt;= 2, so no header is shown, while two
        /// forms show it.
        /// </summary>
        internal bool IsHeaderVisible()
        {
            if (fContainer != null)
            {
                return fContainer.Count >= MinFormOnContainerWhenShowHeader;
            }
            return false;
        }
	    
        internal bool IsSplitterVisible()
        {
            // Dock layouts never show a splitter. A Client layout shows one only on the
            // client-layout service form.
            return !IsDockLayout() && (fObdelixLayout != OBDELIXWindowLayout.Client || IsClientLayout);
	    }
	    
        internal bool IsDockLayout()
        {
	        return fItemType == (int)OBDELIXItemType.OlVisio;
	    }
	
	    internal bool IsRedesignSupport(int version)
        {
		    return version == (int)ObdelixRedesignSupportVersion.adrsVersion2;
	    }
	
	    /// <summary>
	    /// FormParam is a reused struct field, so it is refreshed before every send. Count and List
	    /// are zeroed here and filled from fContainer by SendFormContainer.
	    /// </summary>
	    internal void InitFormParamStructure()
        {
		    FormParam.Caption = this.Text;
		    FormParam.FormHandle = this.ObdelixHandle;
		    FormParam.AppHandle = fAppWindow.Handle;
		    FormParam.NewWindowProc = fAppWindow.NewWindowProc;
		    FormParam.OldWindowProc = fAppWindow.OldWindowProc;
		    FormParam.Layout = ObdelixLayout;
		    FormParam.ItemType = ItemType;
		    FormParam.Count = 0;
		    FormParam.List = IntPtr.Zero;
		    FormParam.MainPos = fAppWindow.MainPos;
	    }

        /// <summary>
        /// Registers the form with the host app window and installs the window procedure. It does
        /// nothing when the form is already injected or has no window handle, and it refreshes the
        /// app window whether the inject succeeded or not.
        /// </summary>
        internal void ObdelixInject()
        {
            using (new LogIndent(String.Format("OBDELIXForm[{0}][{1:X}].ObdelixInject", Text, (int)Handle)))
            {
                if (!fInjected)
                {
                    fInjected = false;
                    bool needRefreshChild = false;
                    int setLatestProcResult;
                    if((int) ObdelixHandle == 0)
                    {
                        return;
                    }
                    // The current procedure is set back to the old one before msgAddForm is sent
                    // to the host.
                    fAppWindow.SetCurrentProcToOldWindowProc();
                    InitFormParamStructure();
                    try
                    {
                        // A SUCCESSCODE reply skips the whole setup and leaves fInjected false.
                        // Any other reply continues by refreshing fAppWindow.MainPos from the
                        // host.
                        int result =
                            (int) SendFormContainer((int) SubclassMessages.msgAddForm, fFormRegion.State);
                        if (result != WindowsAPI.SUCCESSCODE)
                        {
                            SendQueryGetMainPos((int) SubclassMessages.msgGetAppWindowPos);
                            // определяем - нужно ли перенастраивать дочерние окна
                            switch (Utils.OrderLayout)
                            {
                                case OBDELIXOrdersLayout.olVTotal:
                                    if (ObdelixLayout == OBDELIXWindowLayout.Left || ObdelixLayout == OBDELIXWindowLayout.Right || ObdelixLayout == OBDELIXWindowLayout.Client)
                                    {
                                        needRefreshChild = true;
                                    }
                                    break;
                                case OBDELIXOrdersLayout.olHTotal:
                                    if (ObdelixLayout == OBDELIXWindowLayout.Bottom || ObdelixLayout == OBDELIXWindowLayout.Top || ObdelixLayout == OBDELIXWindowLayout.Client)
                                    {
                                        needRefreshChild = true;
                                    }
                                    break;
                            }

                            // When the pane does not connect a controller and child windows need
                            // re-layout, msgSetLatestProc asks the app window to adopt the new
                            // procedure and writes the old one back. Only a non-SUCCESSCODE reply
                            // falls back to setting the procedure directly.
                            if (!fContainerPane.ConnectController() && needRefreshChild)
                            {
                                setLatestProcResult =
                                    (int)
                                    SendMessageToAppWindowWithOldWindowProc((int) SubclassMessages.msgSetLatestProc,
                                                                            fAppWindow.NewWindowProc);
                                if (setLatestProcResult != WindowsAPI.SUCCESSCODE)
                                {
                                    fAppWindow.SetNewWindowProc();
                                }
                            }
                            else
                            {
                                fAppWindow.SetNewWindowProc();
                            }
                            fInjected = true;
                        }
                    }
                    catch (Exception e)
                    {
                        // Restores the saved procedure so a half-finished inject does not leave
                        // the host pointing at this form's procedure.
                        fAppWindow.RestoreWndProc();
                        fInjected = false;
                        Log.AddException(e.Message, "OBDELIXForm.ObdelixInject");
                        ExceptionManager.ProcessError(e, this, GetType().Name + "." + MethodBase.GetCurrentMethod().Name);
                    }
                    fAppWindow.ObdelixRefresh();
                }
            }
        }
        /// <summary>
        /// Unregisters the form from the host. Window updates on the app window's parent are locked
        /// for the whole sequence, and the lock is released in the inner finally. Errors are
        /// reported rather than thrown.
        /// </summary>
        internal void ObdelixReject()
        {
            using (new LogIndent(String.Format("OBDELIXForm[{0}][{1:X}].ObdelixReject", Text, (int)Handle)))
            {
                try
                {
                    ObdelixLockWindowUpdate(fAppWindow.Parent);
                    try
                    {
                        InitFormParamStructure();
                        int formIndex = -1;
                        if (fContainer != null)
                        {
                            // The index is read before msgDeleteForm is sent. It stays -1 when
                            // there is no container.
                            formIndex = fContainer.GetIndex(FormParam);
                        }
                        SendFormContainer((int) SubclassMessages.msgDeleteForm, fFormRegion.State);
                        if (fInjected)
                        {
                            // Asks whether this form currently owns the container. If it does not,
                            // the form only has to give its window procedure back.
                            int result = (int) SendFormContainer((int) SubclassMessages.msgGetContainerForm, fFormRegion.State);
		                    bool isContainer = result == Utils.obdelixMessage_IsContainer;
                            if (!isContainer)
                            {
                                // When the host's current procedure is still ours, the old
                                // procedure first receives msgSetMainPos with MainPos and is then
                                // restored. Otherwise the procedures are swapped back instead.
                                if (fAppWindow.CurrentProcEqualMyNewProc())
                                {
                                    CallWindowProcWithMainPos(fAppWindow.OldWindowProc, fAppWindow.Handle,
                                                              (int) SubclassMessages.msgSetMainPos,
                                                              ref fAppWindow.MainPos);
                                    fAppWindow.RestoreWndProc();
                                }
                                else
                                {
                                    fAppWindow.IntSwapWndProc();
                                }
                            }
                            else
                            {
                                if (fContainer.Count > 0)
                                {
                                    // An index past the end falls back to 0. For example,
                                    // formIndex 3 with two forms extracts form 0. A formIndex of
                                    // -1 reaches ObdelixExtract, which returns at once for
                                    // negative indexes.
                                    if (formIndex < fContainer.Count)
                                        ObdelixExtract(formIndex);
                                    else
                                        ObdelixExtract(0);

                                    // With at most one form left, no header or switching is
                                    // needed, so the list is cleared and the pane is hidden.
                                    if (fContainer.Count <= 1)
                                    {
                                        fContainer.ClearListForm();
                                        fContainerPane.Hide();
                                    }
                                }
                                else
                                {
                                    fAppWindow.IntSwapWndProc();
                                }
                            }
                        }

                        // Cleared on every path, including the no-container case, before the
                        // adjacent-window controller is disconnected or the app window is
                        // refreshed.
                        fInjected = false;
                        if (IsSupportAdjacentWindow())
                            fContainerPane.DisconnectController();
                        else
                            fAppWindow.ObdelixRefresh();

                        fContainerPane.UpdateAppScrollBar();

                    }
                    finally
                    {
                        ObdelixLockWindowUpdate(IntPtr.Zero);
                    }
                }
                catch (Exception e)
                {
                    ExceptionManager.ProcessError(e, this, GetType().Name + "." + MethodBase.GetCurrentMethod().Name);
                }
            }
        }

        /// <summary>
        /// Hands container ownership to the form at index. It returns early for a negative index,
        /// no container, an index beyond Count or a null entry. Failures are reported, and the
        /// window-update lock on AppWindow.Parent is always released.
        /// </summary>
        internal void ObdelixExtract(int index)
        {
            if (index < 0)
                return;
            if (ContainerForm == null)
                return;
            if (fContainer.Count < index + 1)
                return;
            ObdelixLockWindowUpdate(AppWindow.Parent);
            try
            {
                InitFormParamStructure();
                if (fContainer[index] == null)
                    return;
                ObdelixContainerForm containerForm = (ObdelixContainerForm)fContainer[index];
                // Sends this form's OldWindowProc to the receiving form, whose WndProc stores it
                // on msgSetOldProc and answers SUCCESSCODE.
                int result = (int) SendMessageWithNewAndOldWindowProc(containerForm.Param.FormHandle,
                                                                      (int) SubclassMessages.msgSetOldProc,
                                                                      IntPtr.Zero, ref fAppWindow.OldWindowProc);
                if (result == WindowsAPI.SUCCESSCODE)
                {
                    // Asks the app window to replace this form's procedure with the receiver's. If
                    // that fails, the receiver's procedure is told the main position directly and
                    // the procedures are swapped by hand. The SwapController second argument is 1
                    // only when SwapWndProc returns false.
                    int setNewProcResult = (int) SendMessageWithNewAndOldWindowProc(fAppWindow.Handle,
                                                                          (int) SubclassMessages.msgSetNewProc,
                                                                          fAppWindow.NewWindowProc,
                                                                          ref containerForm.Param.NewWindowProc);
                    if (setNewProcResult != WindowsAPI.SUCCESSCODE)
                    {
                        CallWindowProcWithMainPos(containerForm.Param.NewWindowProc, fAppWindow.Handle,
                                                  (int) SubclassMessages.msgSetMainPos, ref fAppWindow.MainPos);
                        if (fAppWindow.SwapWndProc(containerForm.Param.NewWindowProc, fAppWindow.NewWindowProc))
                            fContainerPane.SwapController(containerForm.Param.FormHandle, IntPtr.Zero,
                                                            IntPtr.Zero);
                        else
                            fContainerPane.SwapController(containerForm.Param.FormHandle, (IntPtr) 1, IntPtr.Zero);
                    }
                    else
                        fContainerPane.SwapController(containerForm.Param.FormHandle, IntPtr.Zero, IntPtr.Zero);
                    ObdelixInternalRegionState newMode = fFormRegion.State;
                    // A minimized state is kept only if the receiver answers msgSupportMinimize
                    // with SUCCESSCODE, as OBDELIXForm.WndProc always does. Otherwise the
                    // container is handed over as Normal.
                    if (fFormRegion.State == ObdelixInternalRegionState.ssMinimized)
                    {
                        if (
                            (int)
                            SubclassMessages.msgSupportMinimize.SendMessage(containerForm.Param.FormHandle,
                                                                            IntPtr.Zero,
                                                                            IntPtr.Zero) != WindowsAPI.SUCCESSCODE)
                            newMode = ObdelixInternalRegionState.ssNormal;
                    }
                    int setContainerResult = (int) SendFormContainer((int) SubclassMessages.msgSetContainer, newMode);

                    // Only an accepted msgSetContainer makes this form give up its place: it stops
                    // being injected, leaves the top and empties its local container list.
                    if (setContainerResult == WindowsAPI.SUCCESSCODE)
                    {
                        fInjected = false;
                        HideOfTop();
                        fContainer.Clear();
                    }
                    fAppWindow.ObdelixRefresh();
                }
            }
            catch (Exception e)
            {
                ExceptionManager.ProcessError(e, this, GetType().Name + "." + MethodBase.GetCurrentMethod().Name);
            }
            finally
            {
                ObdelixLockWindowUpdate(IntPtr.Zero);
            }
        }

        internal void ObdelixSwapWndProc(IntPtr Handle)
        {
        }

        internal virtual void AppWindowUpdateChild()
        {
        }

        internal void SetFocusToHost()
        {
            WindowsAPI.SetForegroundWindow(fHostHandle);
        }

        /// <summary>
        /// For host versions above OL2003, the theme window background darkened by cdrkMedium is
        /// used. Older hosts keep the current BackColor, so assigning the result changes nothing.
        /// </summary>
        internal Color GetBackColor()
        {
            if (fTheme != null && (int) fTheme.AppVersion > (int) OBDELIXVersionSupport.OL2003)
            {
                WindowColor winColor = fTheme.fWndColor;
                return Utils.DarkerColor(winColor.Background, (int) OBDELIXColorDarker.cdrkMedium);
            }
            return BackColor;
        }

        internal virtual bool UseOfficeThemeBackColor()
        {
            return true;
        }

	    /// <summary>
	    /// Computes the client size the splitter move would produce and lets OnOBDELIXSplitterMove
	    /// accept or refuse it. Left and Top grow with a positive offset, and Right and Bottom
	    /// shrink: a Right form 300 wide with splitPos.X 20 becomes 280. Client and other layouts
	    /// keep the current size.
	    /// </summary>
	    internal bool VerifyConstraints(Point splitPos)
        {
		    Size viewSize = ClientSize;
		    switch(ObdelixLayout)
            {
			    case OBDELIXWindowLayout.Left:
			        viewSize.Width += splitPos.X;
			        break;
                case OBDELIXWindowLayout.Right:
                    viewSize.Width -= splitPos.X;
                    break;
                case OBDELIXWindowLayout.Top:
			        viewSize.Height += splitPos.Y;
			        break;
                case OBDELIXWindowLayout.Bottom:
			        viewSize.Height -= splitPos.Y;
			        break;
            }

	        verifySize = viewSize;
	        return OnOBDELIXSplitterMove(viewSize);
	    }

	    /// <summary>
	    /// Reapplies the theme background (when allowed), invalidates the window and redraws the
	    /// frame. Initialize subscribes this to fTheme.OnThemeChanged.
	    /// </summary>
	    internal void DoThemeChanged(object sender, EventArgs args)
        {
		    if (UseOfficeThemeBackColor())
			    BackColor = GetBackColor();
		    WindowsAPI.Invalidate(ObdelixHandle);
		    DrawBorder();
	    }

	    internal virtual RegistryKey ObdelixRegistryKey()
	    {
		    return null;
	    }

	    internal static string StateKeyValue
	    {
		    get { return "_State"; }
	    }

	    internal static string SizeKeyValue
	    {
		    get { return "_Size"; }
	    }

	    internal virtual ObdelixInternalRegionState GetDefaultRegionState()
        {
		    return ObdelixInternalRegionState.ssNormal;
	    }

	    /// <summary>
	    /// Horizontal layouts set the width and vertical ones the height, both through the
	    /// properties, so the region border is subtracted. Client and unlisted layouts ignore the
	    /// value.
	    /// </summary>
	    internal void SetUserSize(int ASize)
        {
		    switch(ObdelixLayout)
            {
		        case OBDELIXWindowLayout.Left:
		        case OBDELIXWindowLayout.Right:
		        case OBDELIXWindowLayout.DockLeft:
		        case OBDELIXWindowLayout.DockRight:
		            UserWidth = ASize;
		            break;
		        case OBDELIXWindowLayout.Top:
		        case OBDELIXWindowLayout.Bottom:
		        case OBDELIXWindowLayout.DockTop:
		        case OBDELIXWindowLayout.DockBottom:
                    UserHeight = ASize;
		            break;
            }
	    }

	    /// <summary>
	    /// Client layout reports 0. Unlisted layouts leave ASize as the caller passed it.
	    /// </summary>
	    internal void GetUserSize(ref int ASize)
        {
		    switch (ObdelixLayout)
            {
		        case OBDELIXWindowLayout.Left:
		        case OBDELIXWindowLayout.Right:
		        case OBDELIXWindowLayout.DockLeft:
		        case OBDELIXWindowLayout.DockRight:
			        ASize = UserWidth;
			        break;
		        case OBDELIXWindowLayout.Top:
		        case OBDELIXWindowLayout.Bottom:
		        case OBDELIXWindowLayout.DockTop:
		        case OBDELIXWindowLayout.DockBottom:
			        ASize = UserHeight;
		            break;
		        case OBDELIXWindowLayout.Client:
                    ASize = 0;
                    break;
            }
        }

        /// <summary>
        /// Adds the pane's offsets to the region size, but only for dock layouts. For example, size
        /// 200 in DockTop with top offset 2, bottom offset 3 and a 20-pixel visible header gives
        /// 225. DockLeft and DockRight add the left and right offsets and no header.
        /// </summary>
        internal int GetCTPSize()
        {
            int Result = FormRegion.Size;
            int headerHeight = 0;
            OBDELIXRect paneOffset;
	        paneOffset = new OBDELIXRect();

            if (fContainerPane != null)
            {          
                paneOffset = fContainerPane.PaneOffset;
		        if (IsHeaderVisible())
                    headerHeight = fContainerPane.HeaderHeight;
            }

		    switch (ObdelixLayout)
            {
                case OBDELIXWindowLayout.DockLeft:
                case OBDELIXWindowLayout.DockRight:
                    Result = Result + paneOffset.Left + paneOffset.Right;
				    break;
                case OBDELIXWindowLayout.DockTop:
                case OBDELIXWindowLayout.DockBottom:
                    Result = Result + paneOffset.Top + paneOffset.Bottom + headerHeight;
                    break;
            }

		    return Result;
	    }

	    internal virtual RegistryKey ObdelixLocalRegistryKey()
	    {
		    return null;
	    }
	
	    internal virtual string ObdelixLayoutKey()
        {
		    return "Unknown";
	    }

	    /// <summary>
	    /// A zero handle releases the lock. Every caller pairs the lock and release in try/finally.
	    /// </summary>
	    internal virtual bool ObdelixLockWindowUpdate(IntPtr HwndLock)
        {
		    return WindowsAPI.APILockWindowUpdate(HwndLock);
	    }

        internal virtual void SetDragItems(ref ObdelixRegionDragContainer dragContainer)
        {
        }

        internal virtual void SetDragItems(ref ArrayList ADragItems)
        {
        }

        /// <summary>
        /// Reports the current user size for the proposed layout and forbids dragging an OlMail
        /// item to the Bottom layout. Layouts other than Left, Right, Top and Bottom leave
        /// LayoutSize untouched.
        /// </summary>
        internal virtual void GetDragLayoutParams(ref ObdelixDragLayoutParams lParams)
        {
            lParams.Disabled = false;
		    switch (lParams.Layout)
            {
                case OBDELIXWindowLayout.Left:
                case OBDELIXWindowLayout.Right:
                    lParams.LayoutSize = UserWidth;
				    break;
                case OBDELIXWindowLayout.Top:
                case OBDELIXWindowLayout.Bottom:
                    lParams.LayoutSize = UserHeight;
				    break;
            }
	        
            if (lParams.ItemType == ObdelixItemType.OlMail && lParams.Layout == OBDELIXWindowLayout.Bottom)
                lParams.Disabled = true;
        }

        internal virtual void SetDragForm(ObdelixItemType AItemType, OBDELIXWindowLayout ALayout)
        {
        }

        internal void UpdateColor(int AHostVersion)
        {
		    if (UseOfficeThemeBackColor() && fTheme != null)
            {
			    fTheme.Initialize(AHostVersion, 0, IntPtr.Zero);
                BackColor = GetBackColor();
		    }
	    }

        /// <summary>
        /// Copies the host's property set into fAppWindowProperty and derives the working fields
        /// from it. It must follow Initialize, because it writes into fAppWindow and initializes
        /// fFormRegion, fTheme and fContainerPane.
        /// </summary>
        internal void InitProprties(AppWindowProperty appWindowProperty)
        {
            Utils.CopyAppWindowProperty(ref fAppWindowProperty, appWindowProperty);
		    fObdelixLayout = (OBDELIXWindowLayout)fAppWindowProperty.Layout;
            // The client-layout service form always stays Client, whatever layout the host
            // supplies.
            if (IsClientLayout)
                fObdelixLayout = OBDELIXWindowLayout.Client;
		    fItemType = fAppWindowProperty.ItemType;
		    fHostHandle = fAppWindowProperty.HostHandle;
		    fHostVersion = fAppWindowProperty.HostVersion;
		    fContainerType = fAppWindowProperty.ContainerType;
		    VOffset = fAppWindowProperty.Offset;
		    fSplitterStyle = fAppWindowProperty.Splitter;
		    if (fSplitterStyle != 0)
                fSplitterStyle = 2;

		    fEmulateWindow = fAppWindowProperty.EmulateWindowHandle;
		    fAppHandle = fAppWindowProperty.WindowHandle;
		    AlwaysShowHeader = fAppWindowProperty.AlwaysShowHeader;
		    CloseButtonOnHeader = fAppWindowProperty.CloseButton;
		    FSplitButtonVisible = fAppWindowProperty.SplitterButton;

		    fRegionBorderStyle = fAppWindowProperty.RegionBorder;

		    // A positive emulate handle wins. With EmulateWindowHandle 0, messages go to
		    // WindowHandle.
		    if ((int)fEmulateWindow > 0)
                fAppWindow.Handle = fEmulateWindow;
		    else
                fAppWindow.Handle = fAppHandle;

		    // An empty caption keeps the current Text. Any other caption passes through SetText
		    // and is cut to 60 characters.
		    if (fAppWindowProperty.Caption != String.Empty)
                Text = fAppWindowProperty.Caption;
		    fIsFloating = false;
		    fUserWidth = fDefaultWidth;
		    fUserHeight = fDefaultHeight;

		    fFormRegion.Initialize();
		    fTheme.Initialize(fHostVersion, fItemType, fHostHandle);
		    fContainerPane.Initialize(fHostVersion, fItemType, fHostHandle);

            // Forms that cannot be resized take their user size from the stored region size. For
            // example, an OlVisio dock form gets FormRegion.Size.
            if (!EnableSize)
                SetUserSize(FormRegion.Size);
	    }

	    /// <summary>
	    /// Embeds the form. It returns early when the form is already visible or injected, or when
	    /// no app window handle is set. fVisible becomes true once ObdelixInject returns, even if
	    /// the form did not become injected.
	    /// </summary>
	    internal void ShowInternal()
	    {
		    using (new LogEvent(String.Format("OBDELIXForm[{0}][{1:X}].Show", Text, (int) Handle)))
		    {
		        try
		        {
			        if (fVisible || fInjected || fAppWindow.Handle == IntPtr.Zero)
				        return;

			        fAppWindow.InitMainPos();
			        if (UseOfficeThemeBackColor())
				        BackColor = GetBackColor();

			        ObdelixInject();

			        fVisible = true;
			        if (fInjected)
                    {
				        Log.AddMessage("Injected");
				        if (fContainerPane != null)
                        {
				            fContainerPane.TaskCaption = " " + Text;
				            fContainerPane.Show();
				        }
				        // Hidden and minimized regions keep the form out of the pane. Only other
				        // states re-parent the form into the pane, show it and raise Activated.
				        if (FormRegion.State != ObdelixInternalRegionState.ssHidden &&
				            FormRegion.State != ObdelixInternalRegionState.ssMinimized)
                        {
				            WindowsAPI.SetParent(ObdelixHandle, fContainerPane.ObdelixHandle);
				            if (!WindowsAPI.IsWindowVisible(ObdelixHandle))
					            base.Visible = true;
				            DoActivated();
				        }
			        }
		        }
		        catch (Exception e)
		        {
			        ExceptionManager.ProcessError(e, this, GetType().Name + "." + MethodBase.GetCurrentMethod().Name);
		        }
		    }
	    }

        /// <summary>
        /// Copies in the opposite direction to InitProprties: the stored property set is written
        /// into the caller's structure.
        /// </summary>
        internal void SetAppWindowProperty(ref AppWindowProperty appWindowProperty)
        {
            // FAppWindowProperty -> appWindowProperty
            Utils.CopyAppWindowProperty(ref appWindowProperty, fAppWindowProperty);
	    }

	    /// <summary>
	    /// Brings the form back as the visible page of its container. Floating ends first, and the
	    /// form is re-parented and shown only in the Normal state. Activated is raised only if the
	    /// window was hidden, and the region parameters are stored last.
	    /// </summary>
	    internal void ShowOnTop()
        {
            try
            {
                ReleaseFloating();
                if (fFormRegion.State == ObdelixInternalRegionState.ssNormal)
                {
                    WindowsAPI.SetParent(ObdelixHandle, fContainerPane.ObdelixHandle);
                    BorderChanged();
                    if (!WindowsAPI.IsWindowVisible(ObdelixHandle))
                    {
                        base.Show();
                        DoActivated();
                    }
                }

                if (fContainerPane != null)
                {
                    fContainerPane.TaskCaption = " " + Text;
                    fContainerPane.Show();
                }

		        RegionParamStore();
            }
            catch (Exception e)
            {
                ExceptionManager.ProcessError(e, this, GetType().Name + "." + MethodBase.GetCurrentMethod().Name);
            }
        }

        /// <summary>
        /// Stores only while injected. Resizable forms store the region size. Other forms store
        /// their user size, for example UserWidth 302 for Left, and only when it is positive, so a
        /// Client layout, which reports 0, stores nothing.
        /// </summary>
        internal void RegionParamStore()
	    {
		    if (fInjected)
            {
                if (EnableSize)
                {
                    FormRegion.Store(FormRegion.Size, FormRegion.State);
                }
                else
                {
                    int tmpSize = 0;
                    GetUserSize(ref tmpSize);
                    if (tmpSize > 0)
                        FormRegion.Store(tmpSize, FormRegion.State);
                }
            }
        }
	
	
	    /// <summary>
	    /// Works in host-window coordinates taken from fHostHandle. For a host at screen (100,50)
	    /// and a pane at screen (110,80,310,380), the rectangle (10,30,210,330) is XOR-combined
	    /// into region, which toggles the pane area in or out of it.
	    /// </summary>
	    internal void UpdateRegion(IntPtr destDC, IntPtr region)
	    {
		    WindowsAPI.WINDOWINFO target;
		    WindowsAPI.GetWindowInfo(fHostHandle, out target);

            WindowsAPI.RECT wndRect;
            WindowsAPI.RECT pWndRect = target.rcWindow;
            WindowsAPI.RECT cWndRect = target.rcClient;

            if (fInjected)
                {
                    WindowsAPI.GetWindowRect(fContainerPane.ObdelixHandle, out wndRect);
                    WindowsAPI.OffsetRect(ref wndRect, -pWndRect.Left, -pWndRect.Top);
                    WindowsAPI.RECT rct = wndRect;
                    IntPtr rgn = WindowsAPI.CreateRectRgnIndirect(ref rct);

                    WindowsAPI.CombineRgn(region, region, rgn, RGN_XOR);
                    WindowsAPI.DeleteObject(rgn);
                }
	    }
	
	    internal virtual void UpdateCTPParam(ADXCTPUpdateParamType uType, int ASize)
	    {
		    // do nothing
	    }

	    /// <summary>
	    /// Takes the form off the top of its container. A floating form only clears the pane's
	    /// floating handle, while a docked form raises Deactivate and is hidden. The pane stays
	    /// visible in the Minimized and Hidden states. Region parameters are stored before the
	    /// window is detached.
	    /// </summary>
	    internal void HideOfTop()
	    {
            try
            {
                if (IsFloating)
                {
                    if (fContainerPane != null)
                        fContainerPane.FloatingFormHandle = IntPtr.Zero;
                }
                else
                {
                    DoDeactivate();
                    base.Hide();
                }
                if (fContainerPane != null)
                    if (FormRegion.State != ObdelixInternalRegionState.ssMinimized && FormRegion.State != ObdelixInternalRegionState.ssHidden)
                        fContainerPane.Hide();

                RegionParamStore();
                WindowsAPI.SetParent(ObdelixHandle, IntPtr.Zero);
            }
            catch (Exception e)
            {
                ExceptionManager.ProcessError(e, this, GetType().Name + "." + MethodBase.GetCurrentMethod().Name);
            }
	    }

	    /// <summary>
	    /// Moves the floating window to the given position. For resizable Left and Right forms the
	    /// current width is kept, and for Top and Bottom the current height. For example, a Left
	    /// form 214 wide keeps cx 214 whatever FloatingPos.cx says.
	    /// </summary>
	    internal void SetFloatingPos(WindowsAPI.WINDOWPOS FloatingPos)
	    {
		    int cx = FloatingPos.cx;
		    int cy = FloatingPos.cy;

            try
            {
                if (EnableSize)
                {
                    switch(fObdelixLayout)
                    {
                        case OBDELIXWindowLayout.Left:
                        case OBDELIXWindowLayout.Right:
                            cx = Width;
                            break;
                        case OBDELIXWindowLayout.Top:
                        case OBDELIXWindowLayout.Bottom:
                            cy = Height;
                            break;
                    }
                }
                WindowsAPI.SetWindowPosAndRestoreStyle(ObdelixHandle, IntPtr.Zero, FloatingPos.x, FloatingPos.y, cx, cy,
                    (int) (WindowsAPI.SWPCOMMANDS.SWP_NOZORDER | WindowsAPI.SWPCOMMANDS.SWP_NOACTIVATE));
		                
		    }
            catch (Exception e)
            {
                ExceptionManager.ProcessError(e, this, GetType().Name + "." + MethodBase.GetCurrentMethod().Name);
            }
	    }

        internal virtual bool IsExpandFromMinimizedState()
        {
	        return false;
	    }

        internal virtual bool IsDragDropAllowed()
        {
	        return true;
	    }

	    /// <summary>
	    /// Places the form as a floating strip along one edge of the container rectangle in
	    /// FloatingPos. The header offset applies only when the container answers
	    /// msgRedesignSupport for version 2 with SUCCESSCODE.
	    /// </summary>
	    internal void ShowFloating(IntPtr ContainerHandle, WindowsAPI.WINDOWPOS FloatingPos)
        {
		    if (fFormRegion != null)
                fFormRegion.Initialize();
		    int headerOffset = 0;
            int result = (int)SubclassMessages.msgRedesignSupport.SendMessage(
                    ContainerHandle, (IntPtr)(int)ObdelixRedesignSupportVersion.adrsVersion2, IntPtr.Zero);

            if (result == WindowsAPI.SUCCESSCODE)
            {
                headerOffset = fContainerPane.HeaderHeight;
            }
            
		    OBDELIXRect paneOffset = fContainerPane.PaneOffset;
		    WindowsAPI.WINDOWPOS ASDKFloatingPos = FloatingPos;
		    try
            {
		        // The 12 equals two 6-pixel floating borders. For example, Left with x 100, header
		        // 20, left offset 2 and UserWidth 202 gives x 121 and cx 214. Right with x 100, cx
		        // 500 and right offset 2 gives x = 600 - 214 - 20 - 2 + 1 = 365.
		        switch(fObdelixLayout)
                {
                    case OBDELIXWindowLayout.Left:
                        ASDKFloatingPos.x = ASDKFloatingPos.x + headerOffset + paneOffset.Left;
                        ASDKFloatingPos.x = ASDKFloatingPos.x - 1;
                        ASDKFloatingPos.cx = UserWidth + 12;
                        ASDKFloatingPos.y = ASDKFloatingPos.y + paneOffset.Top;
                        ASDKFloatingPos.cy = ASDKFloatingPos.cy - (paneOffset.Top + paneOffset.Bottom);
					    break;
                    case OBDELIXWindowLayout.Right:
                        ASDKFloatingPos.x = ASDKFloatingPos.x + ASDKFloatingPos.cx - 
                            (UserWidth + 12) - headerOffset - paneOffset.Right;
                        ASDKFloatingPos.x = ASDKFloatingPos.x + 1;
                        ASDKFloatingPos.cx = UserWidth + 12;
                        ASDKFloatingPos.y = ASDKFloatingPos.y + paneOffset.Top;
                        ASDKFloatingPos.cy = ASDKFloatingPos.cy - (paneOffset.Top + paneOffset.Bottom);
					    break;
                    case OBDELIXWindowLayout.Top:
                        ASDKFloatingPos.y = ASDKFloatingPos.y + headerOffset + paneOffset.Top;
                        ASDKFloatingPos.y = ASDKFloatingPos.y - 1;
                        ASDKFloatingPos.cy = UserHeight + 12;
                        ASDKFloatingPos.x = ASDKFloatingPos.x + paneOffset.Left;
                        ASDKFloatingPos.cx = ASDKFloatingPos.cx - (paneOffset.Left + paneOffset.Right);
					    break;
                    case OBDELIXWindowLayout.Bottom:
                        ASDKFloatingPos.y = ASDKFloatingPos.y + ASDKFloatingPos.cy -
                            (UserHeight + 12) - headerOffset - paneOffset.Bottom;
                        ASDKFloatingPos.y = ASDKFloatingPos.y + 1;
                        ASDKFloatingPos.cy = UserHeight + 12;
                        ASDKFloatingPos.x = ASDKFloatingPos.x + paneOffset.Left;
                        ASDKFloatingPos.cx = ASDKFloatingPos.cx - (paneOffset.Left + paneOffset.Right);
					    break;
                }

		        // Any earlier hook is released before floating starts. BorderChanged then
		        // recomputes the frame, now 6 pixels, so the size is applied again if showing
		        // changed it.
		        ReleaseFloating();
		        fIsFloating = true;
		        WindowsAPI.SetParent(ObdelixHandle, fAppWindow.Parent);
		        WindowsAPI.SetWindowPosAndRestoreStyle(ObdelixHandle, IntPtr.Zero, ASDKFloatingPos.x, ASDKFloatingPos.y,
			        ASDKFloatingPos.cx, ASDKFloatingPos.cy, (int)WindowsAPI.SWPCOMMANDS.SWP_NOACTIVATE);
		        BorderChanged();
		        fAppWindow.SetClippingStyle();
		        base.Visible = true;
		        if (Width != ASDKFloatingPos.cx || Height != ASDKFloatingPos.cy)
			        WindowsAPI.SetWindowPosAndRestoreStyle(ObdelixHandle, IntPtr.Zero, ASDKFloatingPos.x,
				        ASDKFloatingPos.y, ASDKFloatingPos.cx, ASDKFloatingPos.cy,
                        (int)WindowsAPI.SWPCOMMANDS.SWP_NOACTIVATE);

                TrackingFloating(ContainerHandle, ObdelixHandle);
		        DoActivated();
            }
            catch (Exception e)
            {
                ExceptionManager.ProcessError(e, this, GetType().Name + "." + MethodBase.GetCurrentMethod().Name);
            }
        }

	    /// <summary>
	    /// Undoes ShowFloating in reverse order: clipping, deactivation, hiding, detaching and a
	    /// frame recalculation back to 0 pixels. It does nothing when the form is not floating.
	    /// </summary>
	    internal void HideFloating()
        {
		    try
            {
                if (IsFloating)
                {
                    fIsFloating = false;
                    fAppWindow.RestoreClippingStyle();
                    DoDeactivate();
                    base.Visible = false;
                    WindowsAPI.SetParent(ObdelixHandle, IntPtr.Zero);
                    BorderChanged();
                    ReleaseFloating();
                }
            }
            catch (Exception e)
            {
                ExceptionManager.ProcessError(e, this, GetType().Name + "." + MethodBase.GetCurrentMethod().Name);
            }
	    }

	    /// <summary>
	    /// Focus returns to the host only when a hook actually existed and the host window is
	    /// visible. fIsFloating is cleared in every case.
	    /// </summary>
	    internal void ReleaseFloating()
	    {
            if (fFormHook != null)
            {
                fFormHook.Dispose();
                fFormHook = null;
                if (WindowsAPI.IsWindowVisible(fHostHandle))
                    WindowsAPI.SetFocus(fHostHandle);
            }
            fIsFloating = false;
	    }

        internal void TrackingFloating(IntPtr ContainerHandle, IntPtr FormHandle)
        {
            // The third argument is false only for the OlWord item type.
            fFormHook = new OBDELIXFormHook(ContainerHandle, FormHandle,!(ItemType == (int)OBDELIXItemType.OlWord));
            fIsFloating = true;
        }

        internal void SetFormRegionState(ObdelixInternalRegionState Value)
        {
            if (FormRegion != null)
                FormRegion.State = Value;
        }

        internal ObdelixAppWindow AppWindow
        {
            get { return fAppWindow;}
        }

        internal int ItemType
        {
            get { return fItemType; }
        }

        internal int HostVersion
        {
            get { return fHostVersion; }
        }

        internal IntPtr HostHandle
        {
            get { return fHostHandle; }
        }
        #endregion

        #region Public Methods and properties
        internal ObdelixContainerPane ContainerPane
        {
            get { return fContainerPane; }
        }
        
        internal ObdelixContainer ContainerForm
        {
            get { return fContainer;}
        }
        
        internal OBDELIXWindowLayout ObdelixLayout
        {
            get { return fObdelixLayout;}
        }

        /// <summary>
        /// While injected, a docked form accepts only the dimension its layout controls and takes
        /// the other from its window. A resizable floating form keeps its current window size, so
        /// only the position changes.
        /// </summary>
        protected override void SetBoundsCore(int x, int y, int width, int height, BoundsSpecified specified)
        {
            bool needUpdateWindow = false;
            int diff = 0;
            
            if (! this.DesignMode)
            {
                // Starts true for an injected, resizable, docked form, so the app window is
                // refreshed after the base call.
                needUpdateWindow = fInjected && EnableSize && !IsFloating;

                if (EnableSize && IsFloating)
                {
                    WindowsAPI.RECT wndRect;
                    WindowsAPI.GetWindowRect(ObdelixHandle, out wndRect);
                    width = wndRect.Right - wndRect.Left;
                    height = wndRect.Bottom - wndRect.Top;
                }
                else if (fInjected)
                {
                    WindowsAPI.RECT wndRect;
                    WindowsAPI.GetWindowRect(ObdelixHandle, out wndRect);
                    switch(fObdelixLayout)
                    {
                        case OBDELIXWindowLayout.Left:
                        case OBDELIXWindowLayout.Right:
                            height = wndRect.Bottom - wndRect.Top;
                            if (Width != width)
                            {
                                fUserWidth = width;
                                needUpdateWindow = true;
				            }
				            break;
                        case OBDELIXWindowLayout.Top:
                        case OBDELIXWindowLayout.Bottom:
                            width = wndRect.Right - wndRect.Left;
                            if (Height != height)
                            {
                                fUserHeight = height;
                                needUpdateWindow = true;
				            }
				            break;
                        case OBDELIXWindowLayout.DockLeft:
                        case OBDELIXWindowLayout.DockRight:
                            height = Height;
                            // Dock widths are clamped to at least 74. For example, Width 150 with
                            // a request of 60 becomes 74, diff -76 goes to UpdateCTPParam, and the
                            // bounds are applied at ScreenPos without the refresh below.
                            if (width < 74)
                                width = 74;
                            if (Width != width)
                            {
                                diff = width - Width;
                                fUserWidth = width;
                                UpdateCTPParam(ADXCTPUpdateParamType.UpdateSize, diff);
                                base.SetBoundsCore(ScreenPos.x, ScreenPos.y, width, height, specified);
                                return;
                            }
				            break;
		                case OBDELIXWindowLayout.DockTop:
                        case OBDELIXWindowLayout.DockBottom:
                            width = Width;
                            // Heights below 33 are raised to 33 only when no header is visible.
                            if (height < 33 && !IsHeaderVisible())
                                height = 33;
                            if (Height != height)
                            {
                                diff = height - Height;
                                fUserHeight = height;
                                UpdateCTPParam(ADXCTPUpdateParamType.UpdateSize, diff);
                                base.SetBoundsCore(ScreenPos.x, ScreenPos.y, width, height, specified);
                                return;
                }
                            break;
                    }
                }
            }
            base.SetBoundsCore(x, y, width, height, specified);
            if (! this.DesignMode)
            {
                if (needUpdateWindow)
                    fAppWindow.ObdelixRefresh();
            }
        }

        /// <summary>
        /// While the form is embedded (this class's Visible), only the dimension that matches the
        /// layout is taken. A Left form keeps its current client height, and a Top form keeps its
        /// width. A hidden form accepts both values.
        /// </summary>
        protected override void SetClientSizeCore(int x, int y)
        {
            if (DesignMode)
            {
                base.SetClientSizeCore(x, y);
            }
            else
            {
                Size LastSize = this.ClientSize;
                if (Visible)
                {
                    switch(fObdelixLayout)
                    {
                        case OBDELIXWindowLayout.Left:
                        case OBDELIXWindowLayout.Right:
                        case OBDELIXWindowLayout.DockLeft:
                        case OBDELIXWindowLayout.DockRight:
                            base.SetClientSizeCore(x, LastSize.Height);
                            break;
                        case OBDELIXWindowLayout.Top:
                        case OBDELIXWindowLayout.Bottom:
                        case OBDELIXWindowLayout.DockTop:
                        case OBDELIXWindowLayout.DockBottom:
                            base.SetClientSizeCore(LastSize.Width, y);
                            break;
                        default:
                            base.SetClientSizeCore(x, y);
                            break;
                    }
                }
                else
                {
                    base.SetClientSizeCore(x, y);
                }
            }
        }

        /// <summary>
        /// Collects the drag items through the virtual SetDragItems and sends the header pointer to
        /// the drag container. SendMessage returns only after the receiver has handled it, so the
        /// unmanaged header and list are freed in finally afterwards.
        /// </summary>
        internal void SendDragItemsToContainer(IntPtr DragContainerHandle)
        {
            ObdelixDragItemListHeader DragItemListHeader = new ObdelixDragItemListHeader();
            ArrayList DragItems = new ArrayList();
            IntPtr DragItemListHeaderPtr = Marshal.AllocHGlobal(Marshal.SizeOf(DragItemListHeader));
            try
            {
                SetDragItems(ref DragItems);
                DragItemListHeader.Count = DragItems.Count;
                DragItemListHeader.Allowed = IsDragDropAllowed();
                DragItemListHeader.ListItems = ObdelixMarshal.NewPtrForObdelixDragItems(DragItems);
                Marshal.StructureToPtr(DragItemListHeader,DragItemListHeaderPtr, false);
                WindowsAPI.SendMessage(DragContainerHandle, (int)SubclassMessages.msgSetDragItems, IntPtr.Zero,
                    DragItemListHeaderPtr);
            }
            finally
            {
                if ( DragItemListHeader.ListItems != IntPtr.Zero)
                    Marshal.FreeHGlobal(DragItemListHeader.ListItems);
                Marshal.FreeHGlobal(DragItemListHeaderPtr);
                DragItems.Clear();
                DragItems = null;
            }

        }

        /// <summary>
        /// Sends Msg to the app window with FormParam (including the container's form array) in
        /// lParam. msgSetContainer also carries a region parameter block in wParam: the given state
        /// plus the region size, or the user size for forms that cannot be resized. All buffers are
        /// freed after the reply is returned.
        /// </summary>
        internal IntPtr SendFormContainer(int Msg, ObdelixInternalRegionState DefaultRegionState)
        {
            IntPtr Result = IntPtr.Zero;
            FormParam.List = ObdelixMarshal.NewPtrForObdelixFormParamArray(fContainer);
            FormParam.Count = fContainer.Count;
            IntPtr formParamPtr = ObdelixMarshal.NewPtr(FormParam);
            IntPtr RegionParamPtr;
            if (Msg == (int)SubclassMessages.msgSetContainer)
            {
                ObdelixRegionParam RegionParam;
                RegionParam = new ObdelixRegionParam();
                RegionParam.State = DefaultRegionState;
                RegionParam.Size = FormRegion.Size;
                if (!EnableSize)
                    GetUserSize(ref RegionParam.Size);
                RegionParamPtr = Marshal.AllocHGlobal(Marshal.SizeOf(RegionParam));
                Marshal.StructureToPtr(RegionParam, RegionParamPtr, false);
                if (Msg == (int)SubclassMessages.msgSetContainer)
                {
                    int nResult = (int)WindowsAPI.SendMessage(fAppWindow.Handle,
                        (int)SubclassMessages.msgGetTypeSublass, IntPtr.Zero, IntPtr.Zero);
                } 
                    Result = WindowsAPI.SendMessage(fAppWindow.Handle, Msg, RegionParamPtr, formParamPtr);
                if (RegionParamPtr != IntPtr.Zero)
                {
		                Marshal.FreeHGlobal(RegionParamPtr);
	                }
            }
            else
            {
                Result = WindowsAPI.SendMessage(fAppWindow.Handle, Msg, IntPtr.Zero, formParamPtr);
            }

            Marshal.FreeHGlobal(FormParam.List);
            Marshal.FreeHGlobal(formParamPtr);

            return Result;
        }

        /// <summary>
        /// Sends a copy of MainPos and reads it back, so the app window can fill it. The buffer is
        /// freed even if reading fails.
        /// </summary>
        internal IntPtr SendQueryGetMainPos(int Msg)
        {
            IntPtr MainPosPtr = ObdelixMarshal.NewPtr(fAppWindow.MainPos);
            IntPtr Result = IntPtr.Zero;
            try
            {
                Result = WindowsAPI.SendMessage(fAppWindow.Handle, Msg, IntPtr.Zero, MainPosPtr);
                fAppWindow.MainPos = ObdelixMarshal.PtrToWINDOWPOS(MainPosPtr);
            }
            finally
            {
                Marshal.FreeHGlobal(MainPosPtr);
            }
            return Result;
        }

        /// <summary>
        /// Passes both procedure pointers by address. For msgSetLatestProc, the receiver's write to
        /// the old-procedure slot becomes the new fAppWindow.OldWindowProc.
        /// </summary>
        internal IntPtr SendMessageToAppWindowWithOldWindowProc(int Msg, IntPtr NewWindowProc)
        {

            IntPtr oldWindowProcPtr = Marshal.AllocHGlobal(Marshal.SizeOf(typeof (IntPtr)));
            Marshal.WriteIntPtr(oldWindowProcPtr, fAppWindow.OldWindowProc);

            IntPtr newWindowProcPtr = Marshal.AllocHGlobal(Marshal.SizeOf(typeof(IntPtr)));
            Marshal.WriteIntPtr(newWindowProcPtr, NewWindowProc);

            IntPtr Result = WindowsAPI.SendMessage(fAppWindow.Handle, Msg, newWindowProcPtr, oldWindowProcPtr);
            if (Msg == (int)SubclassMessages.msgSetLatestProc)
            {
                fAppWindow.OldWindowProc = Marshal.ReadIntPtr(oldWindowProcPtr);
            }

            Marshal.FreeHGlobal(oldWindowProcPtr);
            Marshal.FreeHGlobal(newWindowProcPtr);
            return Result;
        }

        /// <summary>
        /// Design mode always gives Normal. A hidden form under a locked RegionStateGuard, an
        /// unknown state or a non-injected form under the lock, and a missing FormRegion all raise
        /// an error. The error is reported and the value 99 cast to the enum is returned.
        /// </summary>
        internal ObdelixInternalRegionState GetRegionState()
        {
            ObdelixInternalRegionState State;
            if (this.DesignMode)
                return ObdelixInternalRegionState.ssNormal;
            try
            {
                if (!Visible && RegionStateGuard.Instance.IsLock)
                {
                    throw new Exception("It is not possible to get the RegionState property at the moment.");
                }
                if (FormRegion != null)
                {
                    // An unknown or not-yet-injected form predicts its state from the host message
                    // or the registry instead of reading FormRegion.
                    if (FormRegion.State == ObdelixInternalRegionState.ssUnknown || !fInjected)
                    {
                        if (RegionStateGuard.Instance.IsLock)
                        {
                            throw new Exception("It is not possible to get the RegionState property at the moment (2).");
                        }
                        State = GetFutureRegionState();
                        return State;
                    }
                    return FormRegion.State;
                }
                if (!DesignMode)
                {
                    throw new Exception("It is not possible to get the RegionState property at the moment (3).");
                }
                return ObdelixInternalRegionState.ssNormal;
			}
			catch (Exception e)
			{
			    ExceptionManager.ProcessError(e, this, GetType().Name + "." + MethodBase.GetCurrentMethod().Name);
                return (ObdelixInternalRegionState)99;
			}
        }

        /// <summary>
        /// Does nothing unless the form is embedded and has a region. When injected, the state
        /// changes only if it is already known and different. Otherwise the message path is tried,
        /// and a refusal leaves the value in NeededRegionState.
        /// </summary>
        internal void SetRegionState(ObdelixInternalRegionState value)
        {
            try
            {
                if (Visible)
                {
                    if (FormRegion != null)
                    {
                        if (RegionStateGuard.Instance.IsLock)
                        {
                            throw new Exception("It is not possible to set the RegionState property at the moment.");
                        }
                        if (Injected)
                        {
                            if (FormRegion.State != ObdelixInternalRegionState.ssUnknown)
                            {
                                if (FormRegion.State != value)
                                {
                                    SetFormRegionState(value);
                                }
                            }
                        }
                        else
                        {
                            if (!SetRegionStateByMessage(value))
                            {
                                NeededRegionState = value;
                            }
                        }
                    }
                }
			}
			catch (Exception e)
			{
			    ExceptionManager.ProcessError(e, this, GetType().Name + "." + MethodBase.GetCurrentMethod().Name);
			}
        }

        /// <summary>
        /// Asks the host window by message first. Only if that fails is the state loaded from the
        /// registry through FormRegion.
        /// </summary>
        internal ObdelixInternalRegionState GetFutureRegionState()
        {
            ObdelixRegionParam RegionParam;
            RegionParam = new ObdelixRegionParam();

            if (ObdelixFormRegion.GetRegionParam(fAppWindowProperty.WindowHandle, ref RegionParam, (OBDELIXWindowLayout)fAppWindowProperty.Layout))
            {
                return RegionParam.State;
            }
            FormRegion.RegistryLoad(ref RegionParam);
            return RegionParam.State;
        }

        internal bool SetRegionStateByMessage(ObdelixInternalRegionState RegionState)
        {
            ObdelixRegionParam RegionParam;
            RegionParam = new ObdelixRegionParam();
            RegionParam.State = RegionState;
            // Size -1 sends only the state, leaving the stored size alone.
            RegionParam.Size = -1;
            return ObdelixFormRegion.SetRegionParam(fAppWindowProperty.WindowHandle, RegionParam, (OBDELIXWindowLayout)fAppWindowProperty.Layout);

        }

        
        /// <summary>
        /// OldWindowProc is passed in and out through the lParam buffer, so the receiver may
        /// overwrite it. The new procedure travels in wParam, and both buffers are freed before
        /// returning.
        /// </summary>
        internal IntPtr SendMessageWithNewAndOldWindowProc(IntPtr ReceiverHandle, int Msg, IntPtr NewWindowProc, 
            ref IntPtr OldWindowProc)
        {
            IntPtr lpWindowProc = Marshal.AllocHGlobal(IntPtr.Size);
            Marshal.WriteIntPtr(lpWindowProc, OldWindowProc);

            IntPtr lpNewWindowProc = Marshal.AllocHGlobal(IntPtr.Size);
            Marshal.WriteIntPtr(lpNewWindowProc, NewWindowProc);

            IntPtr Result = WindowsAPI.SendMessage(ReceiverHandle, Msg, lpNewWindowProc, lpWindowProc);

            OldWindowProc = Marshal.ReadIntPtr(lpWindowProc);

            Marshal.FreeHGlobal(lpWindowProc);
            Marshal.FreeHGlobal(lpNewWindowProc);
            return Result;
        }

        /// <summary>
        /// Calls the given window procedure with a copy of winPos and reads the structure back, so
        /// the procedure can update it.
        /// </summary>
        internal void CallWindowProcWithMainPos(IntPtr winProc, IntPtr Handle, int Msg, ref WindowsAPI.WINDOWPOS winPos)
        {
            IntPtr winPosPtr = ObdelixMarshal.NewPtr(winPos);
            try
            {
                WindowsAPI.CallWindowProc(winProc, Handle, Msg, IntPtr.Zero, winPosPtr);
                winPos = ObdelixMarshal.PtrToWINDOWPOS(winPosPtr);
            }
            finally
            {
                Marshal.FreeHGlobal(winPosPtr);
            }

        }
        #endregion

        #region Overriden properties and methods
        protected override bool ShowFocusCues
        {
            get
            {
                return true;
            }
        }

        /// <summary>
        /// Follows ActiveControl through nested ContainerControls, up to cmxUpperControl levels,
        /// and returns the innermost one. A container without an active control ends the chain with
        /// null.
        /// </summary>
        private Control GetUpperControl(Control SendControl, ref int maxLoop)
        {
            if ((SendControl is ContainerControl) && SendControl.Controls.Count > 0 && 
                maxLoop < (int) OBDELIXConstrain.cmxUpperControl)
            {
                ContainerControl FirstContainerControl = SendControl as ContainerControl;
                if (FirstContainerControl != null)
                {
                    maxLoop = maxLoop + 1;
                    return GetUpperControl(FirstContainerControl.ActiveControl, ref maxLoop);
                }
                return null;
            } 
            else
            { 
                return SendControl;
            }
        }

        internal virtual void OnOBDELIXEnter()
        {
        }

        internal virtual void OnOBDELIXLeave()
        {
        }

        internal virtual bool OnOBDELIXSplitterMove(Size newSize)
        {
            return true;
        }

        internal virtual void OnOBDELIXPostMessageReceived(IntPtr wParam, IntPtr lParam)
        {
        }
		
        internal void OBDELIXPostMessage(IntPtr wParam, IntPtr lParam)
        {
            Utils.SendMessageCluster(Handle, wParam, lParam);
        }

        internal void DoReceiveObdelixPostMessageCluster(Message msg)
        {
            IntPtr wParam;
            IntPtr lParam;
            Utils.ReceiveMessageCluster(msg, out wParam, out lParam);
            OnOBDELIXPostMessageReceived(wParam, lParam);
        }

        internal void HideByManager()
        {
            HideByManager(false);
        }
        
        internal virtual void HideByManager(bool UsingVisibleProperty)
        {
            Hide();
        }

        /// <summary>
        /// Cuts the text to 60 characters, so a 75-character caption keeps its first 60, and
        /// mirrors it into the pane's item caption. Design mode keeps the full text.
        /// </summary>
        internal virtual void SetText(string value)
        {
            if (!this.DesignMode)
            {
                string txt = value;
                if (txt.Length > Int32.Parse("60"))
                    txt = txt.Substring(0, Int32.Parse("60"));
                base.Text = txt;
                if (fContainerPane != null)
                    fContainerPane.SetItemCaption(FormParam, txt);
            }
            else
                base.Text = value;
        }
        
        internal virtual void DoAppWindowProcessWM_PARENTNOTIFY(IntPtr hwnd, int uMsg, IntPtr wParam, IntPtr lParam)
        {
        }
        #endregion

        #region WndProc and WindowsAPI messages
        /// <summary>
        /// Handles the custom SubclassMessages and sets Result; most handlers return without
        /// calling the base. WM_THEMECHANGED, WM_NCCALCSIZE with a zero wParam, msgSetDragItems
        /// without a target, msgDragOverMinimized without data and every unhandled message fall
        /// through to base.WndProc. So does a message whose handler threw, after its Result has
        /// been zeroed.
        /// </summary>
        protected override void WndProc(ref Message m)
        {
            if (!this.DesignMode)
            {
                try
                {
                    if (m.Msg == (int) SubclassMessages.msgGetPicture)
                    {
                        IntPtr handle = IntPtr.Zero;
                        // The client-layout form returns with Result untouched, so the sender sees
                        // no picture.
                        if (!IsClientLayout)
                        {
                            PictureHelper.GetPicturePointer(IconImage, ref handle);
                            Marshal.WriteIntPtr(m.LParam, handle);
                            m.Result = (IntPtr) WindowsAPI.SUCCESSCODE;
                        }
                        return;
                    }
                    else if (m.Msg == WindowsAPI.WM_ENDSESSION)
                    {
                        Log.AddMessage("OBDELIXForm.WndProc.WM_ENDSESSION");
                        return;
                    }
                    else if (m.Msg == (int) SubclassMessages.msgObdelixMouseLeave)
                    {
                        if (fFormHook != null)
                            fFormHook.MouseCapture = true;
                        return;
                    }
                    else if (m.Msg == (int) SubclassMessages.msgSetOldProc)
                    {
                        fAppWindow.OldWindowProc = Marshal.ReadIntPtr(m.LParam);
                        m.Result = (IntPtr) WindowsAPI.SUCCESSCODE;
                        return;
                    }
                    else if (m.Msg == (int) SubclassMessages.msgSupportMinimize)
                    {
                        // Always accepts, so a container handed over by ObdelixExtract keeps its
                        // minimized state.
                        m.Result = (IntPtr) WindowsAPI.SUCCESSCODE;
                        return;
                    }
                    else if (m.Msg == (int) SubclassMessages.msgRedesignSupport)
                    {
                        m.Result = IntPtr.Zero;
                        if (IsRedesignSupport((int) m.WParam))
                            m.Result = (IntPtr) WindowsAPI.SUCCESSCODE;
                        return;
                    }
                    else if (m.Msg == (int) SubclassMessages.msgSwapController)
                    {
                        m.Result = IntPtr.Zero;
                        if (fContainerPane != null)
                        {
                            fContainerPane.SwapController(IntPtr.Zero, m.WParam, m.LParam);
                            m.Result = (IntPtr) WindowsAPI.SUCCESSCODE;
                        }
                        return;
                    }
                    else if (m.Msg == (int) SubclassMessages.msgGetDragLaoyoutParams)
                    {
                        if (m.LParam != IntPtr.Zero)
                        {
                            ObdelixDragLayoutParams dragLayoutParams =
                                (ObdelixDragLayoutParams) Marshal.PtrToStructure(m.LParam, typeof(ObdelixDragLayoutParams));

                            GetDragLayoutParams(ref dragLayoutParams);
                            Marshal.StructureToPtr(dragLayoutParams, m.LParam, false);
                            m.Result = (IntPtr) WindowsAPI.SUCCESSCODE;
                        }
                        else
                        {
                            m.Result = IntPtr.Zero;
                        }
                        return;
                    }
                    else if (m.Msg == (int) SubclassMessages.msgGetFormDefaultSize)
                    {
                        if (m.LParam != IntPtr.Zero)
                        {
                            // Writes the Initialize-time default size into the caller's buffer.
                            Size formSize = new Size(fDefaultWidth, fDefaultHeight);
                            Marshal.StructureToPtr(formSize, m.LParam, false);
                            m.Result = (IntPtr) WindowsAPI.SUCCESSCODE;
                        }
                        else
                        {
                            m.Result = IntPtr.Zero;
                        }
                        return;
                    }
                    else if (m.Msg == (int) SubclassMessages.msgSetDragItems)
                    {
                        if (m.WParam != IntPtr.Zero)
                        {
                            SendDragItemsToContainer(m.WParam);
                            m.Result = (IntPtr) WindowsAPI.SUCCESSCODE;
                            return;
                        }
                    }
                    else if (m.Msg == (int) SubclassMessages.msgSetDragForm)
                    {
                        SetDragForm((ObdelixItemType) (int) m.WParam, (OBDELIXWindowLayout) (int) m.LParam);
                        m.Result = (IntPtr) WindowsAPI.SUCCESSCODE;
                        return;
                    }
                    else if (m.Msg == (int) SubclassMessages.msgShowFloating)
                    {
                        // When the form expands from minimized, it does not float. Instead it
                        // re-enables the app window and posts itself an obdelixSetFocus command.
                        if (IsExpandFromMinimizedState())
                        {
                            WindowsAPI.EnableWindow(AppWindow.Handle, true);
                            WindowsAPI.PostMessage(ObdelixHandle, (int) SubclassMessages.msgObdelixCommand,
                                                   (IntPtr) (int) ObdelixCommand.obdelixSetFocus, IntPtr.Zero);
                            m.Result = IntPtr.Zero;
                        }
                        else
                        {
                            WindowsAPI.WINDOWPOS FloatingPos = (WindowsAPI.WINDOWPOS) Marshal.PtrToStructure(m.LParam, typeof(
                                WindowsAPI.WINDOWPOS));
                            ShowFloating(m.WParam, FloatingPos);
                            m.Result = (IntPtr) WindowsAPI.SUCCESSCODE;
                        }
                        return;
                    }
                    else if (m.Msg == (int) SubclassMessages.msgHideFloating)
                    {
                        HideFloating();
                        m.Result = (IntPtr) WindowsAPI.SUCCESSCODE;
                        return;
                    }
                    else if (m.Msg == (int) SubclassMessages.msgSetFloatingPos)
                    {
                        WindowsAPI.WINDOWPOS FloatingPos = (WindowsAPI.WINDOWPOS) Marshal.PtrToStructure(m.LParam, typeof(
                            WindowsAPI.WINDOWPOS));
                        SetFloatingPos(FloatingPos);
                        m.Result = (IntPtr) WindowsAPI.SUCCESSCODE;
                        return;
                    }
                    else if (m.Msg == (int) SubclassMessages.msgObdelixCommand)
                    {
                        // Computed for every command, but only obdelixEmulateKey uses it.
                        int maxLoop = 0;
                        Control ascendControl = GetUpperControl(ActiveControl, ref maxLoop);
                        switch ((ObdelixCommand) (int) m.WParam)
                        {
                            case ObdelixCommand.obdelixPostMessageCmd:
                                DoReceiveObdelixPostMessageCluster(m);
                                break;
                            case ObdelixCommand.obdelixSetFocus:
                                if (m.LParam != IntPtr.Zero)
                                {
                                    Control ctrl = Control.FromHandle(m.LParam);
                                    if (ctrl != null)
                                        ctrl.Focus();
                                }
                                else
                                {
                                    if (ActiveControl != null)
                                        ActiveControl.Focus();
                                }
                                break;
                            // LParam points to a Message structure. SUCCESSCODE is returned only
                            // if the innermost active control consumed the key in
                            // PreProcessMessage.
                            case ObdelixCommand.obdelixEmulateKey:
                                Message msg =
                                    (Message)
                                    Marshal.PtrToStructure(m.LParam, typeof (Message));
                                if (ascendControl != null)
                                {
                                    if (ascendControl.PreProcessMessage(ref msg))
                                    {
                                        m.Result = (IntPtr) WindowsAPI.SUCCESSCODE;
                                    }
                                }
                                break;
                            case ObdelixCommand.obdelixSetChildMode:
                                ChildMode = (m.LParam != IntPtr.Zero);
                                break;
                            case ObdelixCommand.obdelixFormFocused:
                                // Any nonzero LParam means focused.
                                InstanceFocused = Convert.ToBoolean((int) m.LParam);
                                break;
                            case ObdelixCommand.obdelixHideForm:
                                HideByManager();
                                break;
                            case ObdelixCommand.obdelixFormActivate:
                                Activate();
                                m.Result = (IntPtr) WindowsAPI.SUCCESSCODE;
                                break;
                        }
                        return;
                    }
                    else if (m.Msg == (int) SubclassMessages.msgExistServiceForm)
                    {
                        if (IsClientLayout)
                            m.Result = (IntPtr) WindowsAPI.SUCCESSCODE;
                        return;
                    }
                    else if (m.Msg == WM_NCPAINT)
                    {
                        // The base frame is painted first, and the custom border is drawn over it.
                        // Minimized forms use the floating-style drawing, and forms without a
                        // region use DrawBorder.
                        base.WndProc(ref m);

                        if (fFormRegion != null)
                        {
                            if (fFormRegion.State == ObdelixInternalRegionState.ssMinimized)
                                DrawBorderFloating();
                            else
                                DrawBorder();
                        }
                        else
                        {
                            DrawBorder();
                        }
                        return;
                    }
                    else if (m.Msg == WindowsAPI.WM_NCCALCSIZE)
                    {
                        // A nonzero wParam means rect0 holds the proposed window rectangle, which
                        // is shrunk into the client rectangle. With sides 15 and size 6,
                        // (0,0,100,50) becomes (6,6,94,44).
                        if (m.WParam.ToInt32() > 0)
                        {
                            base.WndProc(ref m);

                            WindowsAPI.NCCalcSizePARAM param = (WindowsAPI.NCCalcSizePARAM)Marshal.PtrToStructure(m.LParam,
                                typeof(WindowsAPI.NCCalcSizePARAM));

                            int size = BorderSize;
                            uint sides = BorderSides;
                                const uint LeftFlag = 1;
                                const uint TopFlag = 2;
                                const uint RightFlag = 4;
                                const uint BottomFlag = 8;
		                        if ((sides & LeftFlag) != 0)
                            param.rect0.Left += size;
		                    if ((sides & TopFlag) != 0)
                            param.rect0.Top += size;
		                    if ((sides & RightFlag) != 0)
                            param.rect0.Right -= size;
		                    if ((sides & BottomFlag) != 0)
                            param.rect0.Bottom -= size;

                            Marshal.StructureToPtr(param, m.LParam, false);
                            return;
                        }
                    }
                    else if (m.Msg == WM_THEMECHANGED)
                    {
                        // The theme is refreshed, then the message still reaches the base form.
                        fTheme.ObdelixRefresh();
                    }
                    else if (m.Msg == (int) SubclassMessages.msgDragOverMinimized)
                    {
                        ObdelixDragOverMinimizedParams DragParams = new ObdelixDragOverMinimizedParams();
                        if (m.LParam != IntPtr.Zero)
                        {
                            DragParams =
                                (ObdelixDragOverMinimizedParams) Marshal.PtrToStructure(m.LParam,
                                                                                    typeof(ObdelixDragOverMinimizedParams));
                            DoInternalDragOverMinimized(ref DragParams);
                            Marshal.StructureToPtr(DragParams, m.LParam, false);
                            m.Result = (IntPtr) WindowsAPI.SUCCESSCODE;
                            return;
                        }
                    }
                }
                catch (Exception ex)
                {
                    Log.AddException(ex.Message,
                                     String.Format("OBDELIXForm.WndProc({0:x}; {1:x}; {2:x})", m.Msg, (int) m.WParam,
                                                   (int) m.LParam));
                    m.Result = IntPtr.Zero;
                    ExceptionManager.ProcessError(ex, this, GetType().Name + "." + MethodBase.GetCurrentMethod().Name);
                }
            }
            // The base call is guarded separately, so an error there is reported instead of
            // escaping the message loop.
            try
            {
                base.WndProc(ref m);
            }
            catch(Exception ex)
            {
                ExceptionManager.ProcessError(ex, this, "base.WndProc: " + GetType().Name + "." +
                                              MethodBase.GetCurrentMethod().Name);
            }
        }

        #endregion										   

        #region Public Methods
        /// <summary>
        /// Setting Visible to true calls this method, so in this class that only logs a warning.
        /// Embedding itself is done by ShowInternal.
        /// </summary>
        [Description("This method should be overridden by the descendants of the class.")]
        public virtual void Show()
        {
            Log.AddWarning("OBDELIXForm.Show could not be called.");
        }

        /// <summary>
        /// Shows the form on top of the set of OBDELIXForm instances in the current layout.
        /// </summary>
        [Description("Places the form on top of form instances in the current layout.")]
        public virtual void Activate()
        {
            if (!this.DesignMode)
            {
                if (!fInjected)
                {
                    InitFormParamStructure();
                    int Result = (int)SendFormContainer((int)SubclassMessages.msgSetActivate, fFormRegion.State);
                    if (Result == WindowsAPI.SUCCESSCODE)
                    {
                        base.Activate();
                    }
                }
		        else if(! (fFormRegion.State == ObdelixInternalRegionState.ssNormal))
                {
                    ObdelixLockWindowUpdate(fHostHandle);
                    try
                    {
                        fFormRegion.State = ObdelixInternalRegionState.ssNormal;
                        ShowOnTop();
                        fAppWindow.ObdelixRefresh();
                    }
                    finally	
                    {
                        ObdelixLockWindowUpdate(IntPtr.Zero);
                    }
                }
		    }
        }

        /// <summary>
        /// Hides the form window but does not destroy it.
        /// </summary>
        [Description("Hides the form.")]
        public virtual void Hide()
        {
            using (new LogIndent(String.Format("OBDELIXForm[{0}][{1:X}].Hide", Text, (int) Handle)))
            {
                try
                {
                    if (this.DesignMode)
                    {
                        base.Hide();
                        return;
                    }
                    if (!fVisible)
                        return;

                    ReleaseFloating();
                    RegionParamStore();
                    ObdelixReject();

                    if (fFormRegion.State != ObdelixInternalRegionState.ssHidden)
                        DoDeactivate();
                    base.Hide();
                    fVisible = false;
                    WindowsAPI.SetParent(ObdelixHandle, IntPtr.Zero);

                    if (fContainerPane != null)
                        fContainerPane.Hide();
                }
                catch (Exception e)
                {
                    ExceptionManager.ProcessError(e, this, GetType().Name + "." + MethodBase.GetCurrentMethod().Name);
                }
            }
        }
        #endregion Public Methods

        #region Public Properties
        /// <summary>
        /// Gets or sets the text associated with this form.
        /// </summary>
        [Description("Gets or sets the text associated with this form.")]
        public string Text
        {
            get { return base.Text; }
            set { SetText(value); }
        }

        /// <summary>
        /// Gets or sets a value indicating whether the form is embedded.
        /// </summary>
        [Browsable(false)]
        [Description("Gets or sets a value indicating whether the form is embedded.")]
        public bool Visible
        {
            get { return fVisible; }
            set
            {
                if (fVisible != value)
                {
                    if (this.DesignMode)
                    {
					    fVisible = value;
				    }
                    else if (_lockVisible)
                    {
                        fVisible = value;
                    }
				    else
                    {
                        if (value)
                            Show();
                        else
                            HideByManager(true);
                    }
                }
            }
        }

		/// <summary>
        /// Returns false. You cannot set this property.
		/// </summary>
		[Description("Returns false. You cannot set this property.")]
		[Browsable(false)]
		public bool AutoSize
		{
            // Always reads false, and writes are ignored.
            get { return false; }
            set
            {
                // IGNORED
            }
		}

        /// <summary>
        /// Gets or sets the border style of the form.
        /// </summary>
        [Description("Gets or sets the border style of the form.")]
        [Browsable(false)]
        public FormBorderStyle FormBorderStyle
		{
            get { return fFormBorderStyle; }
            set
            {
                // Any assigned style is replaced by None.
                fFormBorderStyle = FormBorderStyle.None;
            }
        }

        /// <summary>
        /// Gets a boolean value indicating whether the form is on top of the set of OBDELIXForm instances in the current layout.
        /// </summary>
        [Description("Gets a boolean value indicating whether the form is on top of the set of OBDELIXForm instances in the current layout.")]
        [Browsable(false)]
        public bool Active
        {
            // A floating form is active whenever its window is visible. A docked form must also be
            // injected and in the Normal region state.
            get
            {
                if (IsFloating)
                    return WindowsAPI.IsWindowVisible(ObdelixHandle);
                else
                    return WindowsAPI.IsWindowVisible(ObdelixHandle) && (fInjected && 
                        (fFormRegion.State == ObdelixInternalRegionState.ssNormal));
            }
        }

        /// <summary>
        /// Occurs when the form becomes placed on top of the set of OBDELIXForm instances in the current layout.
        /// </summary>
        [Category("Add-in Express"), Description("Occurs when the form becomes placed on top of the set of OBDELIXForm instances in the current layout.")]
        public event EventHandler Activated;

	    /// <summary> 
        /// Occurs when the form is moved from the top of the set of OBDELIXForm instances in the current layout.
        /// </summary>
        [Category("Add-in Express"), Description("Occurs when the form is moved from the top of the set of OBDELIXForm instances in the current layout.")]
        public event EventHandler Deactivate;

        #endregion Public Properties
    }
}
