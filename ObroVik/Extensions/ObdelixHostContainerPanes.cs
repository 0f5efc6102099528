/*
 * Supplies host-specific variants of ObdelixContainerPane that change how the pane is framed,
 * offset, layered and painted for each host kind and host version. Each class overrides only what
 * differs, such as pane offsets per window layout, a fixed z-order position, frame and splitter
 * drawing, and presets applied after the base Initialize has run. Most overrides check AppVersion
 * first and fall back to the base implementation for versions they do not handle. Two classes
 * filter WM_WINDOWPOSCHANGING so that, under v2010, the window is not shown while ObdelixControl
 * reports itself invisible. One class also moves the host window's own scroll bars under v2010.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Drawing;


namespace ObroVik.Extensions 
{

/// <summary>
/// Pane variant whose frame and header each gain one extra pixel of height, with exceptions that
/// depend on the inspector state and fItemType 13.
/// </summary>
internal class ObdelixContainerPaneOLService : ObdelixContainerPane 
{
  #region C-N
  public ObdelixContainerPaneOLService(ObdelixContainer owner) : base(owner) { }
  #endregion

  #region Override
  internal override void DrawPaneFrame(Graphics dc, Rectangle rect, 
    int width, DrawMode mode) 
  {
    // Works on a copy with one extra pixel of height, so a 200-high rect gives a 201-high frame
    // unless the next check takes the pixel back.
    Rectangle r = new Rectangle(rect.Location, rect.Size);
    r.Height += 1;
	// Client layout in an inspector, with fItemType other than 13, cancels the extra pixel, so the
	// frame keeps the caller's height.
	if(ObdelixControl.IsClientLayout && ObdelixControl.IsInspector() && ObdelixControl.fItemType != 13)
	  r.Height -= 1;
    // drwSimple draws a raised inner 3D edge on all four sides, and drwThemed draws a flat frame
    // in the window border color; any other mode draws nothing.
    switch(mode)
    {
      case DrawMode.drwSimple:
        this.DrawFrame3D(dc, r,  width, Border3DStyle.RaisedInner, Border3DSide.Left | Border3DSide.Top | Border3DSide.Right | Border3DSide.Bottom);
        break;
      case DrawMode.drwThemed:
        DrawFrame(dc, r,  width, fWndColor.Border);
        break;
    } 
  }

	/// <summary>
	/// The header is one pixel taller for an inspector whose fItemType is not 13. With no
	/// ObdelixControl the base height is returned unchanged.
	/// </summary>
	internal override int HeaderHeight 
	{
		get 
		{
			int raiseVal = base.HeaderHeight;
			if (ObdelixControl != null)
				if (ObdelixControl.IsInspector() && ObdelixControl.fItemType != 13)
					raiseVal++;
			return raiseVal;
		}
		// The setter passes straight through, so the extra pixel is added on every read and is
		// never stored.
		set => base.HeaderHeight = value;
	}

	#endregion

}

/// <summary>
/// Variant where v2007 and v2010 switch to 2007-style themed drawing, and where screen positions
/// are nudged by single pixels per version and layout.
/// </summary>
internal class ObdelixContainerPaneXL : ObdelixContainerPane 
{
  #region C-N
  public ObdelixContainerPaneXL(ObdelixContainer owner) : base(owner) { }
  #endregion

  #region Override
  /// <summary>
  /// Without the toDraw2007 option, and outside Bottom layout, a fixed offset of (0, 2, 0, 0) is
  /// used. Because Initialize sets toDraw2007 for v2007 and v2010, those versions normally take the
  /// base offset.
  /// </summary>
  internal override OBDELIXRect PaneOffset
  {
    get 
    {
      if ( (Options & ObdelixTaskPaneOption.toDraw2007) != ObdelixTaskPaneOption.toDraw2007 &&
        FormLayout != OBDELIXWindowLayout.Bottom) 
        return  new OBDELIXRect(0, 2, 0, 0);
      else
        return base.PaneOffset;
    }

  }
  /// <summary>
  /// Always returns 1, whatever the version or layout.
  /// </summary>
  internal override IntPtr PositionInZOrder
  {
    get {return (IntPtr)1;}
  }
  /// <summary>
  /// Shifts ScreenPos of the pane and of AppWindow by one pixel, depending on host version and
  /// layout. A pair such as AppWindow x++ with cx-- moves the host window's left edge right by one
  /// while its right edge stays put: x=10, cx=300 becomes x=11, cx=299, still ending at 310.
  /// Nothing changes without an AppWindow.
  /// </summary>
  internal override void OffsetPanePosition()
  {
    if (AppVersion == OBDELIXHostVersion.v2007) 
    {
      if (AppWindow!=null) 
      {
        switch (FormLayout) {
          case (OBDELIXWindowLayout.Left) :
            ScreenPos.x++;
            AppWindow.ScreenPos.x++;
            AppWindow.ScreenPos.cx--;
            break;
          case (OBDELIXWindowLayout.Right) :
            // Under v2007, Right and Top change position only in the hidden state. Bottom and any
            // other layout are left alone.
            if (IsHiddenState()) 
            {
              ScreenPos.x--;
              AppWindow.ScreenPos.cx--;
            }
            break;
          case (OBDELIXWindowLayout.Top) :
            if (IsHiddenState()) 
            {
              ScreenPos.y++;
              AppWindow.ScreenPos.y++;
              AppWindow.ScreenPos.cy--;
            }
            break;
        }
      }
    }
    else if (AppVersion == OBDELIXHostVersion.v2010) 
    {
      // Under v2010, Left and Right also grow the pane one pixel above and below: y=100, cy=300
      // becomes y=99, cy=302, so the bottom moves from 400 to 401.
      if (AppWindow!=null) 
      {
        switch (FormLayout) {
          case (OBDELIXWindowLayout.Left) :
            ScreenPos.x--;
            AppWindow.ScreenPos.x--;
            AppWindow.ScreenPos.cx++;
            ScreenPos.y -= 1;
            ScreenPos.cy += 2;
            break;
          case (OBDELIXWindowLayout.Right) :
            ScreenPos.x++;
            AppWindow.ScreenPos.cx++;
            ScreenPos.y -= 1;
            ScreenPos.cy += 2;
            break;
          case (OBDELIXWindowLayout.Top) :
            ScreenPos.y--;
            AppWindow.ScreenPos.y--;
            AppWindow.ScreenPos.cy++;
            break;
          case (OBDELIXWindowLayout.Bottom) :
            ScreenPos.y++;
            AppWindow.ScreenPos.cy++;
            break;
        }
      }
    }
    else
    {
      // Other versions adjust only the pane itself, except Right, where AppWindow also loses one
      // pixel of width.
      if (AppWindow!=null) 
      {
        switch (FormLayout) {
          case (OBDELIXWindowLayout.Left) :
            ScreenPos.x++;
            ScreenPos.y++;
            ScreenPos.cy--;
            break;
          case (OBDELIXWindowLayout.Right) :
            ScreenPos.x--;
            AppWindow.ScreenPos.cx--;
            ScreenPos.y++;
            ScreenPos.cy--;
            break;
          case (OBDELIXWindowLayout.Top) :
            ScreenPos.x++;
            ScreenPos.cx--;
            ScreenPos.y++;
            break;
          case (OBDELIXWindowLayout.Bottom) :
            ScreenPos.x++;
            ScreenPos.cx--;
            break;
        }
      }
    }
  }

  /// <summary>
  /// Under v2007 and v2010 the splitter area is painted as themed background. Other versions use
  /// the base splitter drawing.
  /// </summary>
  internal override void DrawSplitter(Graphics dc, Rectangle rect) 
  {
    switch (AppVersion) 
    {
      case OBDELIXHostVersion.v2007 :
      case OBDELIXHostVersion.v2010 :
        DrawBackGround(dc, rect, DrawMode.drwThemed);
        break;
      default :
        base.DrawSplitter(dc, rect); 
        break;
    }
  }

  /// <summary>
  /// A width of zero or less draws no frame. One pixel is taken off the width, so a rect with Width
  /// 150 is framed as 149.
  /// </summary>
  internal override void DrawPaneFrame(Graphics dc, Rectangle rect, 
    int width, DrawMode mode) 
  {
    if (width>0) 
    {
      Rectangle r = new Rectangle(rect.Left, rect.Top, 
        rect.Width - 1, rect.Height);
      if (mode == DrawMode.drwSimple)
        this.DrawFrame3D(dc, r,  width, Border3DStyle.RaisedInner, Border3DSide.Left | Border3DSide.Top | Border3DSide.Right | Border3DSide.Bottom);
      else
        DrawFrame(dc, r,  width, fWndColor.Border);
    }
  }
  /// <summary>
  /// The switch reads AppVersion only after the base Initialize has run. For v2007 and v2010
  /// Options is replaced outright, not OR-ed, and the XP preset is selected.
  /// </summary>
  internal override void Initialize(int AAppVersion, int ItemType, IntPtr AHostHandle) 
  {
    base.Initialize(AAppVersion, ItemType, AHostHandle);
    switch (AppVersion) 
    {
      case OBDELIXHostVersion.v2007 :
      case OBDELIXHostVersion.v2010 :
        Options = ObdelixTaskPaneOption.toDraw2007;
        Preset = ObdelixTaskPanePreset.tpsXP;
        break;
    }
  }

  /// <summary>
  /// Empty override, so requests to enable or disable the host window have no effect for this pane.
  /// </summary>
  internal override void HostEnableWindow(bool enabled)
  {
  }

  #endregion

}

/// <summary>
/// Same offset, z-order, splitter, frame and Initialize behavior as the XL variant, without its
/// position nudging or its host-window enable override.
/// </summary>
internal class ObdelixContainerPanePP : ObdelixContainerPane 
{
  #region C-N
  public ObdelixContainerPanePP(ObdelixContainer owner) : base(owner) { }
  #endregion

  #region Override
  /// <summary>
  /// Falls back to the base offset once toDraw2007 is set, which Initialize does for v2007 and
  /// v2010.
  /// </summary>
  internal override OBDELIXRect PaneOffset
  {
    get 
    {
      if ( (Options & ObdelixTaskPaneOption.toDraw2007) != ObdelixTaskPaneOption.toDraw2007 &&
        FormLayout != OBDELIXWindowLayout.Bottom) 
        return  new OBDELIXRect(0, 2, 0, 0);
      else
        return base.PaneOffset;
    }

  }
  internal override IntPtr PositionInZOrder
  {
    get {return (IntPtr)1;}
  }
  internal override void DrawSplitter(Graphics dc, Rectangle rect) 
  {
    switch (AppVersion) 
    {
      case OBDELIXHostVersion.v2007 :
      case OBDELIXHostVersion.v2010 :
        DrawBackGround(dc, rect, DrawMode.drwThemed);
        break;
      default :
        base.DrawSplitter(dc, rect); 
        break;
    }
  }

  internal override void DrawPaneFrame(Graphics dc, Rectangle rect, 
    int width, DrawMode mode) 
  {
    if (width>0) 
    {
      Rectangle r = new Rectangle(rect.Left, rect.Top, 
        rect.Width - 1, rect.Height);
      if (mode == DrawMode.drwSimple)
        this.DrawFrame3D(dc, r,  width, Border3DStyle.RaisedInner, Border3DSide.Left | Border3DSide.Top | Border3DSide.Right | Border3DSide.Bottom);
      else
        DrawFrame(dc, r,  width, fWndColor.Border);
    }
  }
  /// <summary>
  /// Setting Options here to exactly toDraw2007 is what makes PaneOffset fall back to the base
  /// value for these versions.
  /// </summary>
  internal override void Initialize(int AAppVersion, int ItemType, IntPtr AHostHandle) 
  {
    base.Initialize(AAppVersion, ItemType, AHostHandle);
    switch (AppVersion) 
    {
      case OBDELIXHostVersion.v2007 :
      case OBDELIXHostVersion.v2010 :
        Options = ObdelixTaskPaneOption.toDraw2007;
        Preset = ObdelixTaskPanePreset.tpsXP;
        break;
    }
  }
  #endregion

}

/// <summary>
/// Like the PP variant, plus a sunken border for v2000 and v2002 and a message filter that stops
/// the window being shown under v2010 while the control is invisible.
/// </summary>
internal class ObdelixContainerPaneWD : ObdelixContainerPane 
{
  #region C-N
  public ObdelixContainerPaneWD(ObdelixContainer owner) : base(owner)
  {}
  #endregion

  #region Override
  internal override OBDELIXRect PaneOffset
  {
    get 
    {
      if ( (Options & ObdelixTaskPaneOption.toDraw2007) != ObdelixTaskPaneOption.toDraw2007 &&
        FormLayout != OBDELIXWindowLayout.Bottom) 
        return  new OBDELIXRect(0, 2, 0, 0);
      else
        return base.PaneOffset;
    }

  }

  internal override void DrawSplitter(Graphics dc, Rectangle rect) 
  {
    switch (AppVersion) 
    {
      case OBDELIXHostVersion.v2007 :
      case OBDELIXHostVersion.v2010 :
        DrawBackGround(dc, rect, DrawMode.drwThemed);
        break;
      default :
        base.DrawSplitter(dc, rect); 
        break;
    }
  }
  /// <summary>
  /// v2000 and v2002 draw a sunken outer 3D edge of the given depth on all four sides. Other
  /// versions use the base border.
  /// </summary>
  internal override void DrawBorder(Graphics dc, Rectangle rect, int depth) 
  {
    if (AppVersion == OBDELIXHostVersion.v2000 || 
      AppVersion == OBDELIXHostVersion.v2002) 
      this.DrawFrame3D(dc, rect, depth, Border3DStyle.SunkenOuter, Border3DSide.Left | Border3DSide.Top | Border3DSide.Right | Border3DSide.Bottom);
    else
      base.DrawBorder(dc, rect, depth); 
  }

  internal override void DrawPaneFrame(Graphics dc, Rectangle rect, 
    int width, DrawMode mode) 
  {
    if (width>0) 
    {
      Rectangle r = new Rectangle(rect.Left, rect.Top, 
        rect.Width - 1, rect.Height);
      if (mode == DrawMode.drwSimple)
        this.DrawFrame3D(dc, r,  width, Border3DStyle.RaisedInner, Border3DSide.Left | Border3DSide.Top | Border3DSide.Right | Border3DSide.Bottom);
      else
        DrawFrame(dc, r,  width, fWndColor.Border);
    }
  }
  internal override IntPtr PositionInZOrder
  {
    get {return (IntPtr)1;}
  }
  internal override void Initialize(int AAppVersion, int ItemType, IntPtr AHostHandle) 
  {
    base.Initialize(AAppVersion, ItemType, AHostHandle);
    switch (AppVersion) 
    {
      case OBDELIXHostVersion.v2007 :
      case OBDELIXHostVersion.v2010 :
        Options = ObdelixTaskPaneOption.toDraw2007;
        Preset = ObdelixTaskPanePreset.tpsXP;
        break;
    }
  }

  /// <summary>
  /// Intercepts WM_WINDOWPOSCHANGING before default handling. If the pending change carries
  /// SWP_SHOWWINDOW while ObdelixControl is invisible under a v2010 host, the flag is cleared. The
  /// move or resize still goes ahead, but the window is not shown.
  /// </summary>
  protected override void WndProc(ref Message m) 
  {
    try 
    {
      if (m.Msg == (int)SubclassMessages.WM_WINDOWPOSCHANGING) 
      {
        WindowsAPI.WINDOWPOS pos = ObdelixMarshal.PtrToWINDOWPOS(m.LParam);
        bool frmVisible = (pos.flags & (int) SubclassMessages.SWP_SHOWWINDOW) > 0;
        if (frmVisible && ObdelixControl.HostVersion == (int)OBDELIXHostVersion.v2010 && !ObdelixControl.Visible) 
        {
          Log.AddMessage("EXCLUDE SWP_SHOWWINDOW");
          pos.flags &= ~(int) SubclassMessages.SWP_SHOWWINDOW;
          // pos is a marshalled copy, so the cleared flag reaches the window manager only once it
          // is written back into LParam.
          Marshal.StructureToPtr(pos, m.LParam, false);
        }
      }
      // The base procedure runs for every message, filtered or not.
      base.WndProc (ref m);
    } 
    catch (Exception ex) 
    {
      // On failure, the message, WParam and LParam are logged in hex and Result is zeroed. A new
      // Exception is then thrown, combining the original message with this source text.
      string sSource = string.Format("OBDELIXContainerPaneWD.WndProc({0:x}; {1:x}; {2:x})", m.Msg, (int)m.WParam, (int)m.LParam);
      Log.AddException(ex.Message, sSource);
      m.Result = IntPtr.Zero;
      throw new Exception(ex.Message + " - " + sSource); 
    }
  }
  #endregion

}

/// <summary>
/// Variant with the most host-specific logic. Offsets depend on version, layout and form item type,
/// drawing branches on inspector forms, and under v2010 it lays out the host window's scroll bars
/// itself.
/// </summary>
internal class ObdelixContainerPaneOL : ObdelixContainerPane 
{
  #region C-N
  public ObdelixContainerPaneOL(ObdelixContainer owner) : base(owner) { }
  #endregion

  #region Override
  /// <summary>
  /// Only v2007 and v2010 get custom offsets; every other version uses the base offset.
  /// </summary>
  internal override OBDELIXRect PaneOffset
  {
    get 
    {

      if (AppVersion == OBDELIXHostVersion.v2010 ||
        AppVersion == OBDELIXHostVersion.v2007 
        ) 
      {
        OBDELIXWindowLayout layout =  FormLayout;
        ObdelixItemType itemType = FormItemType;
        // For inspector forms, each layout zeroes one of the four values: Left the third, Right
        // the first, Top the fourth and Bottom the second. The other values are 5, 6, 5 and 7 in
        // slot order.
        if (IsInspectorForm()) 
        {
          switch (layout) 
          {
            case OBDELIXWindowLayout.Left : 
              return new OBDELIXRect(5, 6, 0, 7);
            case OBDELIXWindowLayout.Right :
              return new OBDELIXRect(0, 6, 5, 7);
            case OBDELIXWindowLayout.Top :
              return new OBDELIXRect(5, 6, 5, 0);
            case OBDELIXWindowLayout.Bottom :
              return new OBDELIXRect(5, 0, 5, 7);
            case OBDELIXWindowLayout.Client :
              // Client layout drops the last value to 0 only when IsClientLayout() is true;
              // otherwise all four margins apply.
              if (IsClientLayout()) 
                return new OBDELIXRect(5, 6, 5, 0);
              else
                return new OBDELIXRect(5, 6, 5, 7);
            default :
              return base.PaneOffset;
          }
        }
        else 
        {
          // OfficeTaskPane items use 3 in three slots and 0 in one slot for each Dock layout.
          // Non-dock layouts, for example plain Left, get the base offset.
          if (itemType == ObdelixItemType.OfficeTaskPane) 
          {
            switch (layout) 
            {
              case OBDELIXWindowLayout.DockLeft : 
                return new OBDELIXRect(3, 3, 0, 3);
              case OBDELIXWindowLayout.DockRight :
                return new OBDELIXRect(0, 3, 3, 3);
              case OBDELIXWindowLayout.DockTop :
                return new OBDELIXRect(3, 3, 3, 0);
              case OBDELIXWindowLayout.DockBottom :
                return new OBDELIXRect(3, 0, 3, 3);
              default :
                return base.PaneOffset;
            }
          }
          else if (itemType == ObdelixItemType.OlNavigationPane &&
            AppVersion == OBDELIXHostVersion.v2010)
          {
            return new OBDELIXRect(4, 0, 0, 4);
          }
          else
            return base.PaneOffset;
        }
      }
      else
        return base.PaneOffset;
    }
  }
  /// <summary>
  /// The getter reports tpsDefault for a v2003 inspector form whatever was stored. The setter still
  /// stores the value, and the getter returns it in every other case.
  /// </summary>
  internal override ObdelixTaskPanePreset Preset 
  {
    get
    {
      if (AppVersion == OBDELIXHostVersion.v2003 && IsInspectorForm()) 
        return ObdelixTaskPanePreset.tpsDefault;
      else
        return base.Preset;
    }
    set 
    {
      base.Preset = value;
    }
  }
  /// <summary>
  /// v2010 always returns 1. v2007 returns 1 only for Top layout when the item is not the reading
  /// pane, and every other case defers to the base.
  /// </summary>
  internal override IntPtr PositionInZOrder
  {
    get 
    {
      if (AppVersion == OBDELIXHostVersion.v2010)
        return (IntPtr)1;
      else if (AppVersion == OBDELIXHostVersion.v2007 && 
        FormLayout == OBDELIXWindowLayout.Top &&
        FormItemType !=  ObdelixItemType.OlReadingPane
        )
        return (IntPtr)1;
      else
        return base.PositionInZOrder;
    }
  }
  /// <summary>
  /// For versions numerically below v2010 this calls APILockWindowUpdate and returns its result.
  /// Otherwise nothing is locked and true is returned.
  /// </summary>
  internal override bool ObdelixLockWindowUpdate(IntPtr HwndLock) 
  {
    if ((int)AppVersion < (int)OBDELIXHostVersion.v2010)
      return WindowsAPI.APILockWindowUpdate(HwndLock);
    return true;
  }
  /// <summary>
  /// drw records whether a host-specific painter handled the area. If none applied, or a helper
  /// returned false, the base background is drawn instead.
  /// </summary>
  internal override void DrawBackGround(Graphics dc, Rectangle rect, DrawMode mode)
  {
    try {
      bool drw = false;
      if (AppVersion == OBDELIXHostVersion.v2007 ||
        AppVersion == OBDELIXHostVersion.v2010
        ) 
      {
        ObdelixItemType itemType = FormItemType;
        // OfficeTaskPane items use DrawCTPBackground. A navigation pane under v2010 is filled with
        // the shadow color, and other non-inspector forms get a gradient.
        if (itemType == ObdelixItemType.OfficeTaskPane) 
          drw = DrawCTPBackground(dc, new Rectangle(rect.Left, rect.Top, rect.Width, rect.Height));
        else if (itemType == ObdelixItemType.OlNavigationPane && 
          AppVersion == OBDELIXHostVersion.v2010) 
        {
          DrawBackGround(dc, rect, fWndColor.Shadow);
          drw = true;
        }
        else if (!IsInspectorForm()) 
          drw = DrawGradient(dc, rect);
      }

      if (!drw)
        base.DrawBackGround(dc, rect, mode);
    } 
    catch (Exception ex) 
    {
      // Errors are logged with the rectangle, then passed to ExceptionManager.ProcessError with
      // the type and method name; they are not rethrown here.
      Log.AddException(ex.Message, string.Format("OBDELIXContainerPaneOL.DrawBackGround( rect = {0})", rect.ToString()));
      ExceptionManager.ProcessError(ex, this, GetType().Name + "." + 
        System.Reflection.MethodBase.GetCurrentMethod().Name); 
    }
  }

  /// <summary>
  /// A v2003 inspector form gets a flat frame in the item border color, and every other case uses
  /// the base border.
  /// </summary>
  internal override void DrawBorder(Graphics dc, 
    Rectangle rect, int depth)
  {
    try 
    {
      if (AppVersion == OBDELIXHostVersion.v2003 && IsInspectorForm() ) 
        DrawFrame(dc, rect, depth, fItemColor.Border);
      else
        base.DrawBorder(dc, rect, depth);
    } 
    catch (Exception ex) 
    {
      Log.AddException(ex.Message, string.Format("OBDELIXContainerPaneOL.DrawBorder( rect = {0})", rect.ToString()));
      ExceptionManager.ProcessError(ex, this, GetType().Name + "." + System.Reflection.MethodBase.GetCurrentMethod().Name); 
    }
  }

  internal override void DrawPaneFrame(Graphics dc, Rectangle rect, 
    int width, DrawMode mode) 
  {
    try 
    {
      // A v2003 inspector form draws no pane frame at all. Otherwise, as in the other variants,
      // zero width draws nothing and the frame is one pixel narrower.
      if (AppVersion == OBDELIXHostVersion.v2003 && IsInspectorForm()) 
        return;

      if (width>0) 
      {
        Rectangle r = rect;
        r.Width -= 1;
        switch (mode)
        {
          case DrawMode.drwSimple:
            DrawFrame3D(dc, r,  width, Border3DStyle.RaisedInner, Border3DSide.Left | Border3DSide.Top | Border3DSide.Right | Border3DSide.Bottom);
            break;
          case DrawMode.drwThemed:
            DrawFrame(dc, r,  width, fWndColor.Border);
            break;
        } 
      }
    } 
    catch (Exception ex) 
    {
      Log.AddException(ex.Message, string.Format("OBDELIXContainerPaneOL.DrawPaneFrame( rect = {0})", rect.ToString()));
      ExceptionManager.ProcessError(ex, this, GetType().Name + "." + System.Reflection.MethodBase.GetCurrentMethod().Name); 
    }
  }

  /// <summary>
  /// Under v2010, with an AppWindow, finds the host window's direct child scroll bars by class name
  /// and moves them onto its right and bottom edges. Where both bars exist, a scroll-bar-sized gap
  /// is left at the corner.
  /// </summary>
  internal override void UpdateAppScrollBar() 
  {
    // Bar thickness scales with DPIratio: 17 at 1.0, and Math.Round(25.5) = 26 at 1.5, since the
    // default rounding goes to even.
    int ScrollBarSize = (int)Math.Round(17 * DPIratio);
    IntPtr childHandle = IntPtr.Zero;
    IntPtr vHandle = IntPtr.Zero;
    IntPtr hHandle = IntPtr.Zero;
    WindowsAPI.RECT rect;
    Rectangle ParentRect, ChildRect;
    int widthIndent = 0;
    bool foundVScroll = false;
    bool foundHScroll = false;

    if (AppVersion == OBDELIXHostVersion.v2010 && AppWindow != null) 
    {
      // ItemType 7 is skipped entirely.
      if (ItemType == 7)
        return;

      try {
        // The host window's original procedure is queried directly. A msgResult reply ends the
        // update, and so does any exception, which is logged.
        if ((int)WindowsAPI.CallWindowProc(AppWindow.OldWindowProc, AppWindow.Handle, (int)SubclassMessages.msgExists, IntPtr.Zero, IntPtr.Zero) == OBDELIXWindowMessage.msgResult )
          return;
      } 
      catch (Exception ex) 
      {
        Log.AddException(ex.Message, "ObdelixContainerPaneOL.UpdateAppScrollBar");
        return;
      }

      // Walks only direct children through GW_CHILD and GW_HWNDNEXT. If several bars share one
      // orientation, the last one found wins.
      childHandle = WindowsAPI.GetWindow(AppWindow.Handle, (uint)SpecWnd.GW_CHILD);

      while (childHandle != IntPtr.Zero) 
      {
        if (Utils.GetWindowClassName(childHandle) == "NUIScrollbar") 
        {
          switch (WindowsAPI.GetScrollType(childHandle)) 
          {
            case WindowsAPI.ScrollType.vertical :
              vHandle = childHandle;
              foundVScroll = true;
              break;
            case WindowsAPI.ScrollType.horizontal :
              hHandle = childHandle;
              foundHScroll = true;
              break;
          }
        }
        childHandle = WindowsAPI.GetWindow(childHandle, (uint)SpecWnd.GW_HWNDNEXT);
      }

      widthIndent = 0;
      bool tryIndent = true;
      // ItemType 6 keeps a DPI-scaled 36-pixel indent from the right edge. If the host window's
      // class is SUPERGRID, neither bar is moved.
      if (ItemType == 6)
      {
        widthIndent = (int)Math.Round(DPIratio*36);
        string parentClass = Utils.GetWindowClassName(AppWindow.Handle);
        tryIndent = parentClass != "SUPERGRID";
      }
        
      if (tryIndent)
      {

        if (foundVScroll) 
        {
          WindowsAPI.GetWindowRect(AppWindow.Handle, out rect);
          ParentRect = WindowsAPI.GetNetRect(rect);
          WindowsAPI.GetWindowRect(vHandle, out rect);
          ChildRect = WindowsAPI.GetNetRect(rect);
          // Moving ParentRect to the origin makes Right and Bottom equal to the host window's
          // width and height.
          ParentRect.Offset(-ParentRect.Left, -ParentRect.Top);
          // The vertical bar moves only if the host is wider than the indent plus the bar. For a
          // 400x300 host with a 17-wide bar, no indent and both bars present, the bar goes to
          // x=383 with height 300-17=283.
          if (ParentRect.Width - widthIndent > ChildRect.Width) 
          {
            if (foundHScroll)
              ParentRect.Height -= ScrollBarSize;
            WindowsAPI.SetWindowPosAndRestoreStyle(vHandle, IntPtr.Zero, ParentRect.Right - ChildRect.Width - widthIndent, 0, ChildRect.Width, ParentRect.Bottom, (int)(ObdelixUnsafeNativeMethods.SWP.NOACTIVATE | ObdelixUnsafeNativeMethods.SWP.NOZORDER));
          }
        }
        
        if (foundHScroll) 
        {
          WindowsAPI.GetWindowRect(AppWindow.Handle, out rect);
          ParentRect = WindowsAPI.GetNetRect(rect);
          WindowsAPI.GetWindowRect(hHandle, out rect);
          ChildRect = WindowsAPI.GetNetRect(rect);
          ParentRect.Offset(-ParentRect.Left, -ParentRect.Top);

          if (foundVScroll)
            ParentRect.Width -= ScrollBarSize;
          // The horizontal bar sits on the bottom edge, and its width is the host width minus the
          // indent, minus one bar thickness when a vertical bar exists: 400-17=383 with no indent.
          WindowsAPI.SetWindowPosAndRestoreStyle(hHandle, IntPtr.Zero, 0, ParentRect.Bottom - ChildRect.Height, ParentRect.Right - widthIndent, ChildRect.Height, (int)(ObdelixUnsafeNativeMethods.SWP.NOACTIVATE | ObdelixUnsafeNativeMethods.SWP.NOZORDER));
        }
      }
    }
  }

  /// <summary>
  /// Same show-flag filter and error handling as the WD variant, including writing the changed
  /// structure back to LParam.
  /// </summary>
  protected override void WndProc(ref Message m) 
  {
    try 
    {
      if (m.Msg == (int)SubclassMessages.WM_WINDOWPOSCHANGING) 
      {
        WindowsAPI.WINDOWPOS pos = ObdelixMarshal.PtrToWINDOWPOS(m.LParam);
        bool frmVisible = (pos.flags & (int) SubclassMessages.SWP_SHOWWINDOW) > 0;
        if (frmVisible && ObdelixControl.HostVersion == (int)OBDELIXHostVersion.v2010 && 
          !ObdelixControl.Visible) 
        {
          Log.AddMessage("EXCLUDE SWP_SHOWWINDOW");
          pos.flags &= ~(int) SubclassMessages.SWP_SHOWWINDOW;
          Marshal.StructureToPtr(pos, m.LParam, false);
        }
      }
      base.WndProc (ref m);
    } 
    catch (Exception ex) 
    {
      string sSource = string.Format("OBDELIXContainerPaneOL.WndProc({0:x}; {1:x}; {2:x})", m.Msg, (int)m.WParam, (int)m.LParam);
      Log.AddException(ex.Message, sSource);
      m.Result = IntPtr.Zero;
      throw new Exception(ex.Message + " - " + sSource); 
    }
  }
  #endregion
}

/// <summary>
/// Variant keyed on raw version values 106 and 107 in Initialize and on vOEVista elsewhere. It has
/// fixed button metrics, its own DPI scaling and a hand-drawn minimize area.
/// </summary>
internal class ObdelixContainerPaneOE : ObdelixContainerPane 
{
  #region C-N
  public ObdelixContainerPaneOE(ObdelixContainer owner) : base(owner) { }
  #endregion

  #region Override
  internal override IntPtr PositionInZOrder
  {
    get {return (IntPtr)1;}
  }
  /// <summary>
  /// The parameter AppVersion hides the property of the same name, so this switch reads the raw
  /// int. Value 107 also fixes HeaderHeight at 23.
  /// </summary>
  internal override void Initialize(int AppVersion, int ItemType, IntPtr AHostHandle) 
  {
    base.Initialize(AppVersion, ItemType, AHostHandle);
    switch (AppVersion)
    {
      case 106:
        Options = ObdelixTaskPaneOption.toShowBorder;
        Preset = ObdelixTaskPanePreset.tpsDefault;
        break;
      case 107:
        Options = ObdelixTaskPaneOption.toNone;
        Preset = ObdelixTaskPanePreset.tpsXP;
        HeaderHeight = 23;
        break;
    }
  }
  /// <summary>
  /// Returns 1 at normal pixels per inch. Otherwise the raw ratio is divided by 0.85 when below 1,
  /// and multiplied by 0.93 (0.89 on vOEVista) when above 1. A raw ratio of 1.25 gives 1.1625, or
  /// 1.1125 on vOEVista.
  /// </summary>
  internal override double GetDPIratio() 
  {
    double DPI96 = 0.93, officeDPI = 0.85;
    double rt = 1;
    if (PixelsPerInch != PixelsPerInchNormal) 
    {
      if (AppVersion == OBDELIXHostVersion.vOEVista)
      {
        DPI96 = 0.89;
      }

      // The cast to double keeps the division fractional rather than integer.
      rt = PixelsPerInch/(double)PixelsPerInchNormal;
      if (rt < 1)	
        rt /= officeDPI; 
      else	
        rt *= DPI96;
    }
    return rt;
  }

  /// <summary>
  /// Under vOEVista the button height follows the current HeaderHeight instead of the base metric.
  /// </summary>
  internal override int TaskButtonHeight 
  {
    get 
    {
      if (AppVersion == OBDELIXHostVersion.vOEVista) 
        return this.HeaderHeight;
      else
        return base.TaskButtonHeight;
    }
  }

  internal override int TaskButtonOffset 
  {
    get 
    {
      if (AppVersion == OBDELIXHostVersion.vOEVista) 
        return 0;
      else
        return base.TaskButtonOffset;
    }
  }

  internal override int TaskButtonWidth 
  {
    get 
    {
      // vOEVista uses a fixed 21-pixel button width, not scaled by DPI.
      if (AppVersion == OBDELIXHostVersion.vOEVista) 
        return 21;
      else
        return base.TaskButtonWidth;
    }
  }

  internal override int ScaledButtonHeight 
  {
    get 
    {
      // vOEVista uses a fixed scaled height of 23, and other versions use the base value.
      if (AppVersion == OBDELIXHostVersion.vOEVista) 
        return 23;
      else
        return base.ScaledButtonHeight;
    }
  }

  /// <summary>
  /// The background is drawn first. Themed mode then fills with the item background and draws a
  /// white outline. Other modes fill with the control color, draw a shadow outline, and add a white
  /// outline one pixel inside it.
  /// </summary>
  internal override void DrawPaneMinimize(Graphics dc, Rectangle rect, 
    DrawMode mode, int BorderSize)
  {
    DrawBackGround(dc, rect, mode);
    SolidBrush myBrush = new SolidBrush(fItemColor.Background);
    Pen myPen = new Pen(fItemColor.Border);
    try 
    {

      if (mode == DrawMode.drwThemed)
      {
        dc.FillRectangle(myBrush, rect);
        myPen.Color = Color.White;
        // Width and height shrink by one so the outline stays inside rect; the inner outline in
        // the non-themed branch shrinks by three.
        dc.DrawRectangle(myPen, new Rectangle(rect.Left, rect.Top, rect.Width - 1, rect.Height-1));
      }
      else 
      {
        myBrush.Color = SystemColors.Control;
        dc.FillRectangle(myBrush, rect);
        myPen.Color = Utils.GetSystemColor((int)WindowsAPI.SystemColors.COLOR_BTNSHADOW);
        dc.DrawRectangle(myPen, new Rectangle(rect.Left, rect.Top, rect.Width - 1, rect.Height-1));
        myPen.Color = Color.White;
        dc.DrawRectangle(myPen, new Rectangle(rect.Left+1, rect.Top+1, rect.Width-3, rect.Height-3));
      }
    } 
    finally 
    { 
      // The brush and pen are disposed in finally, so they are freed even if drawing throws.
      myBrush.Dispose();
      myPen.Dispose();
    }
  }

  internal override void DrawPaneButtonFrame(Graphics dc, Rectangle rect, 
    ObdelixTaskPaneButtonState state) 
  {
    // Under vOEVista, focused draws one frame grown one pixel vertically. Pressed draws a shadow
    // frame, then a border frame one pixel narrower on each side and taller. Other states draw
    // nothing.
    if (AppVersion == OBDELIXHostVersion.vOEVista)
    {
      Rectangle r = new Rectangle(rect.Location, rect.Size);
      switch (state) 
      {
        case ObdelixTaskPaneButtonState.isFocused :
          r.Inflate(0, 1);
          DrawFrame(dc, r,  1, fBtnColor.Border);
          break;
        case ObdelixTaskPaneButtonState.isPressed :
          DrawFrame(dc, r,  1, fBtnColor.BorderShadow);
          r.Inflate(-1, 1);
          DrawFrame(dc, r,  1, this.fBtnColor.Border);
          break;
      }
    }
    else
      base.DrawPaneButtonFrame(dc, rect, state); 
  }


  internal override void DrawPaneFrame(Graphics dc, Rectangle rect, 
    int width, DrawMode mode) 
  {
    // Nothing is drawn without an ObdelixControl. Themed mode draws only the right edge for Left
    // layout and only the left edge for Right; other layouts draw nothing, and non-themed modes
    // use the base frame.
    if (ObdelixControl != null)
      switch(mode) 
      {
        case DrawMode.drwThemed:
          switch (ObdelixControl.ObdelixLayout) 
          {
            case OBDELIXWindowLayout.Left :
              DrawFrame(dc, rect, width, fWndColor.Border, Border3DSide.Right);
              break;
            case OBDELIXWindowLayout.Right :
              DrawFrame(dc, rect, width, fWndColor.Border, Border3DSide.Left);
              break;
          }
          break;
        default :
          base.DrawPaneFrame(dc, rect, width, mode); 
          break;
      }
  }

  #endregion
}
}
