/*
 * Draws and drives a window that sits beside an application window and shows a header or strip for
 * a container of forms. Painting goes through a cached bitmap that a tree of pane parts draws
 * into, and it is rebuilt only after CanvasChanged marks it dirty. Window messages hit-test that
 * tree with FindPart inside BeginUpdate/EndUpdate, so a burst of state changes ends in one posted
 * WM_PAINT. Layout is computed by RecalcScreenPosition or GetRequiredSize, which consume the
 * pending splitter offset and write ScreenPos, and DoResize later applies it to this window and
 * the owning control. Drag-and-drop, the floating form and the drag container are tracked as
 * handles shared between the mouse handlers and the action methods.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Imaging;
using System.ComponentModel;
using System.Runtime.InteropServices;
namespace ObroVik.Extensions
{
	internal class ObdelixContainerPane : ObdelixTheme
	{
		/// <summary>
		/// Number of left-button mouse moves that are only counted before a form drag starts; see
		/// WmMouseMove.
		/// </summary>
		private const int MaxDelayBeforeDrag = 5;
		/// <summary>
		/// Counts left-button moves since the last button-up; reset to 0 in WmLButtonUp.
		/// </summary>
		private int DelayBeforeDrag = 0;
		/// <summary>
		/// True while a TrackMouseEvent leave request is armed; cleared on WM_MOUSELEAVE so the
		/// next move re-arms it.
		/// </summary>
		private bool fIsMouseTracking; 
		/// <summary>
		/// Client-relative point where the left button went down; WmMouseMove subtracts it to get
		/// the drag offset.
		/// </summary>
		private System.Drawing.Point fDragMousePos = new System.Drawing.Point(0,0);
		private ObdelixTaskPanePreset fPreset;
		private ObdelixPanePart fMainParts = null;
		private ObdelixPanePart fSelectedPart = null;
		private ObdelixContainer fContainer = null;
		private int fHeaderHeight;
		private string fTaskCaption;
		private ObdelixTaskPaneOption fOptions;
		private OBDELIXForm	fObdelixControl = null;
		/// <summary>
		/// Handle of the form currently shown floating next to the pane, or zero; only changed
		/// through the FloatingFormHandle setter.
		/// </summary>
		private IntPtr fFloatingFormHandle = IntPtr.Zero;
		/// <summary>
		/// Form that a drag currently hovering over a gallery item would be reported to; zero when
		/// the hovered part is not a gallery item.
		/// </summary>
		private IntPtr tempFormHandle = IntPtr.Zero;
		private ObdelixPanePart fDragSelectedPart = null;
		private bool fVisible = false;
		private IntPtr obdelixHandle = IntPtr.Zero;
		private ObdelixAppWindow fAppWindow = null;
		/// <summary>
		/// Target position of this window, in the same coordinates as the app window's MainPos;
		/// written by RecalcScreenPosition and applied by DoResize.
		/// </summary>
		internal WindowsAPI.WINDOWPOS ScreenPos;
		private ObdelixSplitterRuler fSplitterRuler = null;
		private ObdelixRegionDragContainer dragContainer = null;
		internal int fStartIndex;
		/// <summary>
		/// Nesting depth of BeginUpdate calls; EndUpdate posts a repaint only when it drops back to
		/// zero.
		/// </summary>
		private int fUpdateCount = 0;
		/// <summary>
		/// Dirty flag for fPaneBitmap; set by CanvasChanged and cleared only after PaintTo has
		/// copied a fresh bitmap to the screen.
		/// </summary>
		private bool fCanvasChanged = false;
		/// <summary>
		/// Forces DoResize to reposition even when the current bounds already equal ScreenPos.
		/// </summary>
		private bool fNeedResize = false;
		private System.Drawing.Bitmap fPaneBitmap = null;
		private System.Drawing.Bitmap fGradientBitmap = null;
		/// <summary>
		/// Pending splitter drag offset; set by DrawMoveSplitter and reset to zero once
		/// GetRequiredSize has used it.
		/// </summary>
		private System.Drawing.Point fSplitterMove = new System.Drawing.Point(0,0);
		internal ObdelixContextMenu ListControl = null;
		/// <summary>
		/// COM data object of the OLE drag in progress, kept between OleDragEnter and OleDragOver
		/// and dropped on leave or drop.
		/// </summary>
		private object dropObject = null;
		internal virtual ObdelixTaskPanePreset Preset
		{
			get{return fPreset;}
			set
			{
				// Header height is stored unscaled, so switching presets picks 19 or 26 before DPI
				// scaling in the HeaderHeight getter.
				if(fPreset != value)
				{
					fPreset = value;
					switch(fPreset)
					{
						case ObdelixTaskPanePreset.tpsDefault:
							HeaderHeight = 19;
							break;
						case ObdelixTaskPanePreset.tpsXP:
							HeaderHeight = 26;
							break;
					}
				}
			}
		}
		internal ObdelixPanePart SelectedPart
		{
			get{return fSelectedPart;}
			set
			{
				// Resetting the previous part to isUp clears its hover or pressed look; the new
				// part's state is left for the mouse handlers to set.
				if(fSelectedPart != value)
				{
					if(fSelectedPart != null)
						fSelectedPart.State = ObdelixTaskPaneButtonState.isUp; 
					fSelectedPart = value;
				}
			}
		}
		internal int StartIndex
		{
			get{return fStartIndex;}
			set
			{
				ArrayList tmpItems = PaneItems;
				if(tmpItems != null)
				{
					// Out-of-range values are ignored silently, so the start index always points
					// at an existing item.
					if(value < 0)return;
					if(value > (tmpItems.Count - 1))return;
					fStartIndex = value;
					if(fMainParts != null)
					{
						// Assigns the parts their own bounds again so the Bounds setter lays them
						// out for the new start index.
						fMainParts.Bounds = fMainParts.fBounds;
						Graphics tmpg = Graphics.FromHwnd(this.Handle);
						// Paints at once instead of posting; OnPaint ignores the passed Graphics
						// and draws through the window DC.
						OnPaint(new PaintEventArgs(tmpg, new Rectangle()));
					}
				}
			}
		}
		internal virtual int HeaderHeight
		{
			get
			{
				// Example: a stored height of 19 at DPIratio 1.5 gives Math.Round(28.5), which
				// rounds to even, so 28.
				int tmpHeight = (int)Math.Round(fHeaderHeight*DPIratio); 
				// In the default preset when minimized the floor is 20 scaled, so at 100% a
				// 19-pixel header becomes 20; otherwise the floor is 0 and has no effect.
				if(tmpHeight < HeaderHeightMin)
					tmpHeight = HeaderHeightMin;
				return tmpHeight;
			}
			set
			{
				// Values below 15 are clamped, so the stored height is never less than 15 before
				// scaling.
				if(value < 15)value = 15;
				if(fHeaderHeight != value)
					fHeaderHeight = value;
			}
		}
		internal int HeaderHeightMin
		{
			get
			{
				int tmpValue = 0;
				if(Preset == ObdelixTaskPanePreset.tpsDefault)
				{
					if(IsMinimizedState())
					{
						tmpValue = (int)Math.Round(20 * DPIratio);
					}
				}
				return tmpValue;
			}
		}
		internal OBDELIXForm ObdelixControl
		{
			get{return fObdelixControl;}
		}

		internal ObdelixAppWindow AppWindow
		{
			get{return fAppWindow;}
		}

		internal IntPtr ObdelixHandle
		{
			get
			{
				// The window handle is read once and cached on first use.
				if(obdelixHandle == IntPtr.Zero)
					obdelixHandle = Handle;
				return obdelixHandle;
			}
		}
		internal IntPtr FloatingFormHandle
		{
			get{return fFloatingFormHandle;}
			set
			{
				if(fFloatingFormHandle != value)
				{
					// Closing the old floating form: it is told to hide, the app window is
					// repainted and re-enabled, and every part is reset to isUp in one update
					// batch.
					if((int)fFloatingFormHandle > 0)
					{
						SubclassMessages.msgHideFloating.SendMessage(fFloatingFormHandle, IntPtr.Zero, IntPtr.Zero);
						Utils.PaintAll(ObdelixControl.AppWindow.Handle);
						HostEnableWindow(true);
						BeginUpdate();
						fMainParts.ResetState(ObdelixTaskPaneButtonState.isUp, null, true);
						CanvasChanged();
						EndUpdate();
					}
					// The host is disabled before the new form is shown; if ShowFormFloating fails
					// the field is reset to zero and the setter returns without storing the new
					// handle.
					if((int)value > 0)
					{
						HostEnableWindow(false);
						if(!ShowFormFloating(value))
						{
							fFloatingFormHandle = IntPtr.Zero;
							return;
						}
					}
					fFloatingFormHandle = value;
				}
			}
		}
		internal ObdelixPanePart DragSelectedPart
		{
			get{return fDragSelectedPart;}
			set
			{
				if(fDragSelectedPart != value)
				{
					fDragSelectedPart = value; 
					if(fDragSelectedPart == null)
						tempFormHandle = IntPtr.Zero;
					else 
					{
						// Only gallery items have a drop target: the form at the item's index, or
						// the owning control when the index is outside the container.
						if(fDragSelectedPart is ObdelixPanePartGalleryItem)
						{
							int index = (fDragSelectedPart as ObdelixPanePartGalleryItem).IndexOf();
							ObdelixContainerForm tmpContainerForm = new ObdelixContainerForm();

							if(GetPaneItem(index, ref tmpContainerForm))
								tempFormHandle = tmpContainerForm.Param.FormHandle;
							else
								tempFormHandle = fObdelixControl.ObdelixHandle;
						}
						else
							tempFormHandle = IntPtr.Zero;
					}
				}
			}
		}
		internal ObdelixRegionDragContainer DragContainer
		{
			get{return dragContainer;}
		}
		internal ObdelixContainer ContainerForm
		{
			get{return fContainer;}
		}
		internal bool Visible
		{
			get{return fVisible;}
			// Show and Hide set fVisible themselves as well, so this setter only filters out
			// assignments that change nothing.
			set
			{
				if(fVisible != value)
				{
					fVisible = value; 
					if(value)
						Show();
					else Hide();
				}
			}
		}

		internal OBDELIXWindowLayout FormLayout
		{
			get
			{
				// With no owning control the layout falls back to Left.
				if(fObdelixControl != null)
					return ObdelixControl.ObdelixLayout;
				else return OBDELIXWindowLayout.Left;
			}
		}

		internal ObdelixItemType FormItemType
		{
			get
			{
				if(fObdelixControl != null)
					return (ObdelixItemType)fObdelixControl.ItemType;
				else return ObdelixItemType.OlUnknown;
			}
		}

		internal ObdelixPaneLayout PaneLayout
		{
			get
			{
				ObdelixPaneLayout tmpValue = ObdelixPaneLayout.plHorizontal;
				if(ObdelixControl != null)
				{
					// Only a minimized pane docked Left or Right is laid out vertically; every
					// other case is horizontal.
					if(IsMinimizedState())
					{
						switch (ObdelixControl.ObdelixLayout)
						{
							case OBDELIXWindowLayout.Left:
							case OBDELIXWindowLayout.Right:
								tmpValue = ObdelixPaneLayout.plVertical;
								break;
							case OBDELIXWindowLayout.Top:
							case OBDELIXWindowLayout.Bottom:
								tmpValue = ObdelixPaneLayout.plHorizontal;
								break;
						}
					}
				}
				return tmpValue;
			}
		}

		internal ArrayList PaneItems
		{
			// The container itself is the item list, so items are indexed the same way as in
			// fContainer.
			get {return fContainer;}
		}

		internal virtual int ScaledButtonHeight
		{
			get{return 17;}
		}
		internal virtual int TaskButtonHeight
		{
			get{return ((int)Math.Round(17*DPIratio));}
		}
		internal virtual int TaskButtonWidth
		{
			get{return ((int)Math.Round(17*DPIratio));}
		}
		internal virtual int TaskButtonOffset
		{
			get{return 4;}
		}
		internal int TaskIconHeight
		{
			get{return ((int)Math.Round(16*DPIratio));}
		}
		internal int TaskIconWidth
		{
			get{return ((int)Math.Round(16*DPIratio));}
		}
		internal virtual int TaskMenuItemHeight
		{
			get
			{
				int tmpIconSize = 22;
				int EffectiveHeight = 22;
				// At exactly 100% the height stays 22; otherwise it is scaled and reduced by 8%,
				// e.g. at 150% Math.Round(22 * 1.5 * 0.92) = Math.Round(30.36) = 30.
				if((int)Math.Round(DPIratio*100) == 100)
				{
					EffectiveHeight = tmpIconSize; 
				}
				else
				{
					EffectiveHeight = (int)Math.Round(tmpIconSize * DPIratio*0.92);
				}
				return EffectiveHeight;
			}
		}
		
		/// <summary>
		/// Base pane adds no frame offset; the layout code adds Left+Right or Top+Bottom of this
		/// rectangle to every computed size.
		/// </summary>
		internal virtual OBDELIXRect PaneOffset
		{
			get { return new OBDELIXRect(0, 0, 0, 0); }
		}

		internal string TaskCaption
		{
			get{return fTaskCaption;}
			set
			{
				if(value != fTaskCaption)
				{
					fTaskCaption = value;
					CanvasChanged();
					// Posts WM_PAINT so the new caption appears after the current message
					// finishes, rather than painting inside the setter.
					WindowsAPI.PostMessage(Handle, (int)WindowsAPI.Messages.WM_PAINT,IntPtr.Zero,IntPtr.Zero);
				}
			}
		}
		internal ObdelixTaskPaneOption Options
		{
			get{return fOptions;}
			set
			{
				if(fOptions != value)
					fOptions = value;
			}
		}
		/// <summary>
		/// Zero means no z-order placement; Show and RecalcScreenPosition then keep the current
		/// z-order.
		/// </summary>
		internal virtual IntPtr PositionInZOrder
		{
			get{return (IntPtr)0;}
		}

		internal virtual ObdelixSplitterDepth SplitterDepth
		{
			get{ return new ObdelixSplitterDepth(4, 6);}
		}

		internal Point SplitterMove
		{
			get{ return fSplitterMove;}
		}

		internal int RegionBorderSize
		{
			get
			{
				int result = 0;
				if(fObdelixControl != null)
				{
					switch(fObdelixControl.RegionBorderStyle)
					{
						// Unlisted border styles also give 0.
						case OBDELIXInternalRegionBorderStyle.None:{ result=0; break;}
						case OBDELIXInternalRegionBorderStyle.FixedSingle:{ result=1; break;}
					}
				}
				return result;
			}
		}
		
		internal int UserWidth
		{
			get
			{
				// Pane width includes the splitter, e.g. a control width of 200 gives 200 +
				// SplitterDepth.Normal.
				if(fObdelixControl != null) 
					return fObdelixControl.UserWidth + SplitterDepth.Normal;
				else return 0;
			}
			set
			{
				if(fObdelixControl != null)
				{
					int splitterOffset = 0;
					// The splitter depth is removed only for non-dock layouts, mirroring the
					// getter; dock layouts store the value as given.
					if(!fObdelixControl.IsDockLayout()) splitterOffset = SplitterDepth.Normal;
					// The control's size is only written when EnableSize is false, which is also
					// when the splitter drag is handled here.
					if (!fObdelixControl.EnableSize) fObdelixControl.UserWidth = value - splitterOffset;
				}
			}
		}
		internal int UserHeight
		{
			get
			{
				 if(fObdelixControl != null) 
					return fObdelixControl.UserHeight + SplitterDepth.Normal;
				else return 0;
			}
			set
			{
				if(fObdelixControl != null)
				{
					int splitterOffset = 0;
					if(!fObdelixControl.IsDockLayout()) splitterOffset = SplitterDepth.Normal;
					if (!fObdelixControl.EnableSize) fObdelixControl.UserHeight = value - splitterOffset;
				}
			}
		}

		public ObdelixContainerPane(ObdelixContainer AContainer)
		{
			fPreset = ObdelixTaskPanePreset.tpsDefault;
			fOptions = ObdelixTaskPaneOption.toNone;
			HeaderHeight = 19;
			Text = "ObdelixTaskPane";
			fTaskCaption = "";
			fUpdateCount = 0;
			fStartIndex = 0;
			fContainer = AContainer;
			fVisible = false;
			fCanvasChanged = true;
			fObdelixControl = AContainer.Owner;
			fAppWindow = fObdelixControl.AppWindow;
			// Drag-over and drop handling is wired only when the owning control enables it;
			// otherwise the pane does not accept drops.
			if(fObdelixControl != null) if(fObdelixControl.EnableOverDragMinimizeEvent())
									{
										AllowDrop = true;
										DragOver += new DragEventHandler(this.DoDragOver);
										DragDrop += new DragEventHandler(this.DoDragDrop);
									}
			fOptions = ObdelixTaskPaneOption.toNone;
			// The caption setter marks the canvas dirty and posts a repaint even for this initial
			// empty caption.
			TaskCaption = string.Empty;					
			ForeColor = System.Drawing.Color.Black;
			ListControl = new ObdelixContextMenu(this);
			ListControl.MenuItems.Clear();
			// The main part is the root of the part tree used for hit-testing and painting; every
			// mouse handler calls fMainParts without a null check, so it must exist from here on.
			fMainParts = CreatePainter();
		}

		protected override System.Windows.Forms.CreateParams CreateParams
		{
			get
			{
				CreateParams ACreateParams = base.CreateParams;
				// Replaces the base style outright instead of adding bits to it.
				ACreateParams.Style = 0x44000000;
				return ACreateParams;
			}
		}

		internal override void Initialize(int AppVersion, int ItemType, IntPtr AHostHandle)
		{
			base.Initialize(AppVersion, ItemType, AHostHandle);
			// Host versions not listed keep the defaults set in the constructor: no options and
			// the default preset.
			switch(AppVersion)
			{
				case (int)OBDELIXHostVersion.v2000:
				case (int)OBDELIXHostVersion.v2002:
					Options = ObdelixTaskPaneOption.toShowBorder;
					Preset = ObdelixTaskPanePreset.tpsDefault;
					break;
				case (int)OBDELIXHostVersion.v2003:
					Options = ObdelixTaskPaneOption.toShowBorder;
					Preset = ObdelixTaskPanePreset.tpsXP;
					break;
				case (int)OBDELIXHostVersion.v2007:
				case (int)OBDELIXHostVersion.v2010:
					Options = ObdelixTaskPaneOption.toNoPictureFrame;
					Preset = ObdelixTaskPanePreset.tpsXP;
					break;
			}
			// The pane font becomes bold, which also affects text measured by GetItemTextSize.
			Font = new Font(Font, Font.Style | FontStyle.Bold);
		}

		#region Component Designer generated code
		private void InitializeComponent()
		{ 
			this.SuspendLayout();
			// 
			// ObdelixTaskPane
			//
			this.ResumeLayout(false);

		}
		#endregion

		protected override void Dispose( bool disposing )
		{
			// Owned drawing resources are released before the base disposes the window handle; the
			// menu is released afterwards.
			if(fMainParts != null)
			{
				fMainParts.Dispose();
				fMainParts = null;
			}
			if(fPaneBitmap != null)
			{
				fPaneBitmap.Dispose();
				fPaneBitmap = null;
			}
			if(fGradientBitmap != null)
			{
				fGradientBitmap.Dispose();
				fGradientBitmap = null;
			}
			base.Dispose(disposing);
			if(ListControl != null)
			{
				ListControl.MenuItems.Clear();
				ListControl.Dispose();
				ListControl = null;
			}
		}


		private ObdelixPanePart CreatePainter()
		{
			// The root part has no parent and index 0.
			return new ObdelixPanePartMain(this, null, 0);
		}

		internal void CreateSplitterRuler(System.Drawing.Rectangle SplitBounds)
		{
			// At most one ruler exists at a time; WmLButtonUp disposes it and clears the field so
			// the next drag can create another.
			if(fSplitterRuler == null)
				fSplitterRuler = new ObdelixSplitterRuler(this, SplitBounds);
		}

		public void Show()
		{
			// The pane is reparented under the app window's parent so it lives beside that window;
			// Hide detaches it again.
			WindowsAPI.SetParent(ObdelixHandle, fObdelixControl.AppWindow.Parent);
			if(PositionInZOrder != (IntPtr)0)
				WindowsAPI.SetWindowPosAndRestoreStyle(ObdelixHandle, PositionInZOrder, 0, 0, 0, 0, 
								  (int)(WindowsAPI.SetWindowPosFlags.SWP_NOMOVE | 
									    WindowsAPI.SetWindowPosFlags.SWP_NOSIZE |
									    WindowsAPI.SetWindowPosFlags.SWP_NOACTIVATE));
			// Visibility and the repaint flag are only changed when the window is not already
			// visible.
			if(!WindowsAPI.IsWindowVisible(Handle))
			{
				base.Visible = true;
				fVisible = true;
				CanvasChanged();
			}
		}

		public void Hide()
		{
			base.Visible = false; 
			fVisible = false;
			WindowsAPI.SetParent(ObdelixHandle, IntPtr.Zero);
		}

		internal void PaintBitmap(int AWidth, int AHeight)
		{
			// The cached bitmap is reused as long as nothing marked the canvas dirty and it
			// exists.
			if(fCanvasChanged || fPaneBitmap == null)
			{
				if(fPaneBitmap != null)
				{
					fPaneBitmap.Dispose();
					fPaneBitmap = null;
				}

				// Background covers the window's full Width and Height; PaintTo passes the same
				// size, so bitmap and window match.
				Rectangle tmpRect = new Rectangle(0,0, Width, Height);
				fPaneBitmap = new Bitmap(AWidth, AHeight);
				Graphics tmpdc = Graphics.FromImage(fPaneBitmap);
				tmpdc.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality;
				try
				{
					switch(Preset)
					{
						case ObdelixTaskPanePreset.tpsXP:
							DrawBackGround(tmpdc, tmpRect, DrawMode.drwThemed);
							break;
						case ObdelixTaskPanePreset.tpsDefault:
							DrawBackGround(tmpdc, tmpRect, DrawMode.drwSimple);
							break;
					}
					if(fMainParts != null)
						fMainParts.Paint(tmpdc);
				}
				finally
				{
					tmpdc.Dispose();
				}
			}
		}
		internal void PaintTo(IntPtr destDC, int X, int Y)
		{
			if(destDC != IntPtr.Zero)
			{
				Rectangle tmpRect = new Rectangle(X, Y, Width, Height);
				// Zero-sized windows are skipped and fCanvasChanged stays set, so the next real
				// paint rebuilds the bitmap.
				if (tmpRect.Width > 0 && tmpRect.Height > 0)
				{
					System.Drawing.Region clipRegion = new System.Drawing.Region(tmpRect);
					Graphics g = Graphics.FromHdc(destDC);
					PaintBitmap(tmpRect.Width, tmpRect.Height);
					try
					{
						// Parts may change the clip region before the bitmap is drawn, and the
						// drawing runs in finally so the bitmap is copied even if that call fails.
						if(fMainParts != null) fMainParts.UpdateRegion(clipRegion, X, Y);
					}
					finally
					{
						g.SetClip(clipRegion, System.Drawing.Drawing2D.CombineMode.Replace);
						g.DrawImage(fPaneBitmap, X, Y);
						g.Dispose();
						clipRegion.Dispose();
					}

					// Cleared only after a successful copy, so a later paint with no change reuses
					// the bitmap.
					fCanvasChanged = false;
				}
			}
		}

		protected override void WndProc(ref Message m)
		{
			try
			{
				if(m.Msg == (int)WindowsAPI.Messages.WM_SETCURSOR)
					WmSetCursor(ref m);
				else if(m.Msg == (int)WindowsAPI.Messages.WM_LBUTTONDOWN)
					WmLButtonDown(ref m);
				else if(m.Msg == (int)WindowsAPI.Messages.WM_LBUTTONDBLCLK)
					WmLButtonDblClick(ref m);
				else if(m.Msg == (int)WindowsAPI.Messages.WM_ERASEBKGND)
				{
					// Returning without the base handler stops the default erase; with the empty
					// OnPaintBackground, all pixels come from the cached bitmap.
					WmEraseBkgnd(ref m);
					return;
				}
				else if(m.Msg == (int)WindowsAPI.Messages.WM_LBUTTONUP)
					WmLButtonUp(ref m);
				else if(m.Msg == (int)WindowsAPI.Messages.WM_MOUSELEAVE)
					WmMouseLeave(ref m);
				else if(m.Msg == (int)WindowsAPI.Messages.WM_MOUSEMOVE)
					WmMouseMove(ref m);
				else if(m.Msg == (int)WindowsAPI.Messages.WM_WINDOWPOSCHANGING)
					WmWindowPosChanging(ref m);
				else if(m.Msg == (int)SubclassMessages.msgRedesignSupport)
				{
					m.Result = IntPtr.Zero;
					// Answers true or zero through m.Result and skips the base handler.
					if(IsRedesignSupport((int)m.WParam))
						m.Result = (IntPtr)((int)SubclassMessages.RetBoolValue.ret_bool_true);
					return;
				}
				else if(m.Msg == (int)SubclassMessages.msgContainerHideFloating)
				{
					// Only a request for the form currently floating is handled, and it is ignored
					// while the host window is disabled.
					if(m.WParam == FloatingFormHandle)
					{
						int State = (int)WindowsAPI.GetWindowLongCheckUnicode(ObdelixControl.fHostHandle, (int)WindowsAPI.GetWindowLongFlags.GWL_STYLE);
						bool Disabled = ((State & (int)WindowsAPI.Constants.WS_DISABLED) != 0);
						if(ObdelixControl != null && ObdelixControl.fHostHandle != IntPtr.Zero && Disabled)
							return;
						FloatingFormHandle = IntPtr.Zero;
					}
				}
				else if(m.Msg == (int)WindowsAPI.Messages.WM_CAPTURECHANGED)
				{
					// Losing mouse capture ends any drag in progress by discarding the drag
					// container.
					if(dragContainer != null)
					{
						dragContainer.Dispose();
						dragContainer = null;
					}

				}
				base.WndProc(ref m);
			}
			catch(Exception ex)
			{
				// Logs the message id and parameters in hex and rethrows with that text appended
				// to the message.
				string asCall = string.Format("OBDELIXContainerPane.WndProc({0:x}; {1:x}; {2:x})",
					m.Msg, (int)m.WParam, (int)m.LParam);
				Log.AddException(ex.Message, asCall);
				m.Result = IntPtr.Zero;
				throw new Exception(ex.Message + " - " + asCall);
			}
		}

		internal virtual void HostEnableWindow(bool enabled)
		{
			WindowsAPI.EnableWindow(ObdelixControl.AppWindow.Handle, enabled);
		}

		internal virtual void OffsetPanePosition()
		{

		}

		internal void SyncObdelixRefresh()
		{
			if(fAppWindow != null)
			{
				// Window updates of the app window's parent are locked during the refresh and
				// always unlocked in finally; LockWindowUpdate allows only one locked window at a
				// time.
				ObdelixLockWindowUpdate(fAppWindow.Parent);
				try
				{
					fAppWindow.ObdelixRefresh();
				}
				finally
				{
					ObdelixLockWindowUpdate(IntPtr.Zero);
				}
			}
		}

		internal virtual bool ObdelixLockWindowUpdate(IntPtr HwndLock)
		{
			return WindowsAPI.APILockWindowUpdate(HwndLock);
		}

		internal bool ShowFormFloating(IntPtr formHandle)
		{
			WindowsAPI.WINDOWPOS WinPos = this.ScreenPos;
			// Forms that do not answer true to this query get their position moved past the
			// header, e.g. Left layout with x = 100 and a 26-pixel header gives x = 126.
			if(SubclassMessages.msgRedesignSupport.SendMessage(formHandle, (IntPtr)((int)SubclassMessages.WParamValue.query_description),
				IntPtr.Zero) != (IntPtr)((int)SubclassMessages.RetBoolValue.ret_bool_true))
			{
				int HeaderHeight = this.HeaderHeight;
				switch(FormLayout)
				{
					case OBDELIXWindowLayout.Left:
						WinPos.x = WinPos.x + HeaderHeight;
						break;
					case OBDELIXWindowLayout.Right:
						WinPos.x = WinPos.x - HeaderHeight;
						break;
					case OBDELIXWindowLayout.Top:
						WinPos.y = WinPos.y + HeaderHeight;
						break;
					case OBDELIXWindowLayout.Bottom:
						WinPos.y = WinPos.y - HeaderHeight;
						break;
				}
			}

			bool result = false;
			// The position is copied into unmanaged memory for the message; SendMessage is
			// synchronous, so freeing it right after is after the receiver has read it.
			IntPtr pWinPos = System.Runtime.InteropServices.Marshal.AllocHGlobal(
				System.Runtime.InteropServices.Marshal.SizeOf(typeof(WindowsAPI.WINDOWPOS)));
			System.Runtime.InteropServices.Marshal.StructureToPtr(WinPos, pWinPos, false);
			result = SubclassMessages.msgShowFloating.SendMessage(formHandle, ObdelixHandle, pWinPos) == (IntPtr)((int)SubclassMessages.RetBoolValue.ret_bool_true);
			System.Runtime.InteropServices.Marshal.FreeHGlobal(pWinPos);
			return result;
		}

		internal void UpdateFormPosition(Rectangle ABounds)
		{
			if(fObdelixControl != null)
			{
				// Flags and insert-after stay zero; only position and size come from the
				// rectangle.
				WindowsAPI.WINDOWPOS newPos = new WindowsAPI.WINDOWPOS();
				newPos.x = ABounds.Left;
				newPos.y = ABounds.Top;
				newPos.cx = ABounds.Width;
				newPos.cy = ABounds.Height;
				fObdelixControl.ScreenPos = newPos;
			}
		}

		internal virtual void UpdateAppScrollBar()
		{

		}

		internal void GetRequiredSize(ref Size ASize)
		{
			OBDELIXRect framePaneOffset = PaneOffset;
			int splitterMove =	this.SplitterDepth.Normal;
			// A hidden region uses the collapsed splitter depth, any other state the normal one.
			if(fObdelixControl.FormRegion.State == ObdelixInternalRegionState.ssHidden)
				splitterMove = this.SplitterDepth.Collapsed;
			int headerHeight = 0;
			if (IsHeaderVisible())
				headerHeight = HeaderHeight;
			ASize.Width = 0;
			ASize.Height = 0;
			switch(FormLayout)
			{
				case OBDELIXWindowLayout.Client:
					if(fObdelixControl.IsClientLayout)
					{
						if (IsHeaderVisible())
							ASize.Height = headerHeight + splitterMove + framePaneOffset.Top + framePaneOffset.Bottom + 1;
						else 
							ASize.Height = 0;
					}
					break;

				case OBDELIXWindowLayout.Left:
					// The pending splitter offset is applied here, e.g. UserWidth 204 with
					// SplitterMove.X 10 gives 214; with an injected control the new width is also
					// written back to the user size.
					ASize.Width = UserWidth + SplitterMove.X;
					if((SplitterMove.X != 0) && fObdelixControl.Injected)
						UserWidth = ASize.Width;
					// Hidden and minimized states override the user size with only the splitter,
					// or header plus splitter.
					switch(fObdelixControl.FormRegion.State)
					{
						case ObdelixInternalRegionState.ssHidden:
							ASize.Width = splitterMove;
							break;
						case ObdelixInternalRegionState.ssMinimized:
							ASize.Width = headerHeight + splitterMove;
							break;
					}
					ASize.Width += framePaneOffset.Left + framePaneOffset.Right;
					break;

				case OBDELIXWindowLayout.Right:
					// On the right side dragging the splitter to the right shrinks the pane, hence
					// the subtraction.
					ASize.Width = UserWidth - SplitterMove.X;
					if((SplitterMove.X != 0) && fObdelixControl.Injected)
						UserWidth = ASize.Width;
					switch(fObdelixControl.FormRegion.State)
					{
						case ObdelixInternalRegionState.ssHidden:
							ASize.Width = splitterMove;
							break;
						case ObdelixInternalRegionState.ssMinimized:
							ASize.Width = headerHeight + splitterMove;
							break;
					}
					ASize.Width += framePaneOffset.Left + framePaneOffset.Right;
					break;

				case OBDELIXWindowLayout.Top:
					ASize.Height = UserHeight + SplitterMove.Y;
					if((SplitterMove.Y != 0) && fObdelixControl.Injected)
						UserHeight = ASize.Height;
					// Top and bottom panes carry the header above their user height; a hidden or
					// minimized region then replaces the whole value.
					if (IsHeaderVisible())
						ASize.Height += headerHeight;
					switch(fObdelixControl.FormRegion.State)
					{
						case ObdelixInternalRegionState.ssHidden:
							ASize.Height = splitterMove;
							break;
						case ObdelixInternalRegionState.ssMinimized:
							ASize.Height = headerHeight + splitterMove;
							break;
					}
					ASize.Height += framePaneOffset.Top + framePaneOffset.Bottom;
					break;

				case OBDELIXWindowLayout.Bottom:
					ASize.Height = UserHeight - SplitterMove.Y;
					if((SplitterMove.Y != 0) && fObdelixControl.Injected)
						UserHeight = ASize.Height;
					if (IsHeaderVisible())
						ASize.Height += headerHeight;
					switch(fObdelixControl.FormRegion.State)
					{
						case ObdelixInternalRegionState.ssHidden:
							ASize.Height = splitterMove;
							break;
						case ObdelixInternalRegionState.ssMinimized:
							ASize.Height = headerHeight + splitterMove;
							break;
					}
					ASize.Height += framePaneOffset.Top + framePaneOffset.Bottom;
					break;
			}
			// The splitter offset is consumed once; the next call sees zero until DrawMoveSplitter
			// records a new one.
			fSplitterMove.X = 0;
			fSplitterMove.Y = 0;
		}

		internal void RecalcScreenPosition()
		{
			try
			{
				if (fAppWindow != null && fAppWindow.Handle != IntPtr.Zero)
				{
					// A frame change in the app window's pending position means the app window is
					// itself being resized; the pane then enlarges MainPos instead of shrinking
					// the app window.
					bool IsReSized = (fAppWindow.MainPos.flags & (int)WindowsAPI.SetWindowPosFlags.SWP_FRAMECHANGED) != 0;
					
					OBDELIXRect framePaneOffset = PaneOffset;

					int headerHeight = 0;
					int splitterSize = 0;
					if(fObdelixControl.FormRegion.State == ObdelixInternalRegionState.ssHidden)
						splitterSize = this.SplitterDepth.Collapsed;
					else splitterSize = this.SplitterDepth.Normal;
					// Minimum pane height for top and bottom layouts: 10 without a header,
					// otherwise header plus splitter plus 1.
					int retSize = 10;
					if (IsHeaderVisible())
					{
						headerHeight = HeaderHeight;
						retSize = headerHeight + splitterSize + 1;
					}
					// Both rectangles start as the app window's proposed position; each layout
					// below carves the pane out of the app window's share.
					ScreenPos = fAppWindow.MainPos;
					fAppWindow.ScreenPos = fAppWindow.MainPos;
					switch(fObdelixControl.ObdelixLayout)
					{
						case OBDELIXWindowLayout.Client:
							if(fObdelixControl.IsClientLayout)
							{
								// In client layout a visible header takes a strip at the top and
								// the app window starts below it.
								if (IsHeaderVisible())
								{
									ScreenPos.cy = headerHeight + splitterSize + framePaneOffset.Top + framePaneOffset.Bottom + 1;
									fAppWindow.ScreenPos.y += ScreenPos.cy;
									fAppWindow.ScreenPos.cy -= ScreenPos.cy;
								}
								else
								{
									ScreenPos.cx = 0;
									ScreenPos.cy = 0;
								}
							}
							else
							{
								// When the control is not in client layout, the app window's width
								// is set to zero.
								fObdelixControl.fSplitterStyle = 0;
								fAppWindow.ScreenPos.cx = 0;
							}
							break;

						case OBDELIXWindowLayout.Left:
							ScreenPos.cx = UserWidth + SplitterMove.X;
							if(IsReSized)
							{
								// On a resize the pane's left edge is kept where it is and MainPos
								// is extended left to include the pane.
								ScreenPos.x = Left; 
								fAppWindow.MainPos.x = ScreenPos.x;
								fAppWindow.MainPos.cx += ScreenPos.cx;
							}
							if((SplitterMove.X != 0) && fObdelixControl.Injected)
								UserWidth = ScreenPos.cx;
							// Width is clamped to leave at least 10 pixels for the app window and
							// to be at least 10 itself; e.g. MainPos.cx 800 and a requested 900
							// give 790, saved as user width only while a splitter drag is pending.
							if(ScreenPos.cx > (fAppWindow.MainPos.cx - 10))
							{
								ScreenPos.cx = fAppWindow.MainPos.cx - 10;
								if(SplitterMove.X != 0)
									UserWidth = ScreenPos.cx;
							}
							else if(ScreenPos.cx < 10)
							{
								ScreenPos.cx = 10;
								if(SplitterMove.X != 0)
									UserWidth = ScreenPos.cx;
							}
							switch(fObdelixControl.FormRegion.State)
							{
								case ObdelixInternalRegionState.ssHidden:
									ScreenPos.cx = splitterSize;
									break;
								case ObdelixInternalRegionState.ssMinimized:
									ScreenPos.cx = headerHeight + splitterSize;
									break;
							}
							ScreenPos.cx += (framePaneOffset.Left + framePaneOffset.Right);
							// Convert.ToByte(!IsReSized) is 1 or 0, so the app window is shifted
							// right and narrowed only when it is not being resized.
							fAppWindow.ScreenPos.x += ScreenPos.cx * System.Convert.ToByte(!IsReSized);
							fAppWindow.ScreenPos.cx -= ScreenPos.cx * System.Convert.ToByte(!IsReSized);
							break;

						case OBDELIXWindowLayout.Right:
							ScreenPos.cx = UserWidth - SplitterMove.X;
							if(IsReSized)
								fAppWindow.MainPos.cx += ScreenPos.cx;
							if((SplitterMove.X != 0) && fObdelixControl.Injected)
								UserWidth = ScreenPos.cx;
							if(ScreenPos.cx > (fAppWindow.MainPos.cx - 10))
							{
								ScreenPos.cx = fAppWindow.MainPos.cx - 10;
								if(SplitterMove.X != 0)
									UserWidth = ScreenPos.cx;
							}
							else if(ScreenPos.cx < 10)
							{
								ScreenPos.cx = 10;
								if(SplitterMove.X != 0)
									UserWidth = ScreenPos.cx;
							}
							switch(fObdelixControl.FormRegion.State)
							{
								case ObdelixInternalRegionState.ssHidden:
									ScreenPos.cx = splitterSize;
									break;
								case ObdelixInternalRegionState.ssMinimized:
									ScreenPos.cx = headerHeight + splitterSize;
									break;
							}
							ScreenPos.cx += (framePaneOffset.Left + framePaneOffset.Right);
							// A right pane is placed flush with the right edge of MainPos.
							ScreenPos.x = fAppWindow.MainPos.x + fAppWindow.MainPos.cx - ScreenPos.cx;
							fAppWindow.ScreenPos.cx -= ScreenPos.cx * System.Convert.ToByte(!IsReSized);
							break;

						case OBDELIXWindowLayout.Top:
							ScreenPos.cy = UserHeight + SplitterMove.Y;
							if(IsReSized)
							{
								ScreenPos.y = Top;
								fAppWindow.MainPos.y = ScreenPos.y; 
								fAppWindow.MainPos.cy += ScreenPos.cy;
							}
							if((SplitterMove.Y != 0)  && fObdelixControl.Injected)
								UserHeight = ScreenPos.cy;
							if (IsHeaderVisible())
							{
								ScreenPos.cy += headerHeight;
							}
							if(ScreenPos.cy > (fAppWindow.MainPos.cy - 10))
							{
								// Width limits as on the left side, but the user height saved back
								// excludes the header that was added above.
								ScreenPos.cy = fAppWindow.MainPos.cy - 10; 
								if(SplitterMove.Y != 0)
									UserHeight = ScreenPos.cy- headerHeight;
							}
							else if(ScreenPos.cy < retSize)
							{
								ScreenPos.cy = retSize;
								if (SplitterMove.Y != 0)
									UserHeight = ScreenPos.cy - HeaderHeight;
							}
							switch(fObdelixControl.FormRegion.State)
							{
								case ObdelixInternalRegionState.ssHidden:
									ScreenPos.cy = splitterSize;
									break;
								case ObdelixInternalRegionState.ssMinimized:
									ScreenPos.cy = headerHeight + splitterSize;
									break;
							}
							ScreenPos.cy += (framePaneOffset.Top + framePaneOffset.Bottom);
							fAppWindow.ScreenPos.y += ScreenPos.cy * System.Convert.ToByte(!IsReSized);
							fAppWindow.ScreenPos.cy -= ScreenPos.cy * System.Convert.ToByte(!IsReSized);
							break;

						case OBDELIXWindowLayout.Bottom:
							ScreenPos.cy = UserHeight - SplitterMove.Y;
							if(IsReSized)
								fAppWindow.MainPos.cy += ScreenPos.cy;
							if((SplitterMove.Y != 0) && fObdelixControl.Injected)
								UserHeight = ScreenPos.cy;
							if (IsHeaderVisible())
							{
								ScreenPos.cy += headerHeight;
							}
							if(ScreenPos.cy > (fAppWindow.MainPos.cy - 10))
							{
								ScreenPos.cy = fAppWindow.MainPos.cy - 10;
								if(SplitterMove.Y != 0)
									UserHeight = ScreenPos.cy - headerHeight;
							}
							else if(ScreenPos.cy < retSize)
							{
								ScreenPos.cy = retSize;
								if(SplitterMove.Y != 0)
									UserHeight = ScreenPos.cy - HeaderHeight;
							}
							switch(fObdelixControl.FormRegion.State)
							{
								case ObdelixInternalRegionState.ssHidden:
									ScreenPos.cy = splitterSize;
									break;
								case ObdelixInternalRegionState.ssMinimized:
									ScreenPos.cy = headerHeight + splitterSize;
									break;
							}
							ScreenPos.cy += (framePaneOffset.Top + framePaneOffset.Bottom);
							// A bottom pane is placed flush with the bottom edge of MainPos.
							ScreenPos.y = fAppWindow.MainPos.y + fAppWindow.MainPos.cy - ScreenPos.cy;
							fAppWindow.ScreenPos.cy -= ScreenPos.cy * System.Convert.ToByte(!IsReSized);
							break;

						case OBDELIXWindowLayout.DockLeft:
							// In dock layouts the app window gets zero size and the pane keeps the
							// whole MainPos; the user size is read back from it minus the frame
							// offset.
							fAppWindow.ScreenPos.x += fAppWindow.ScreenPos.cx;
							fAppWindow.ScreenPos.cx = 0;
							UserWidth = ScreenPos.cx - (framePaneOffset.Left + framePaneOffset.Right);
							break;

						case OBDELIXWindowLayout.DockRight:
							fAppWindow.ScreenPos.cx = 0;
							UserWidth = ScreenPos.cx - (framePaneOffset.Left + framePaneOffset.Right);
							break;

						case OBDELIXWindowLayout.DockTop:
							fAppWindow.ScreenPos.y += fAppWindow.ScreenPos.cy;
							fAppWindow.ScreenPos.cy = 0;
							UserHeight = ScreenPos.cy - headerHeight - (framePaneOffset.Top + framePaneOffset.Bottom);
							break;

						case OBDELIXWindowLayout.DockBottom:
							fAppWindow.ScreenPos.cy = 0;
							UserHeight = ScreenPos.cy - headerHeight - (framePaneOffset.Top + framePaneOffset.Bottom);
							break;
					}
					// SWP_NOSIZE is added when the size is unchanged, so DoResize only moves the
					// window.
					int sameSize = 0;
					if ((ScreenPos.cx == Width) && (ScreenPos.cy == Height))
						sameSize = (int)(WindowsAPI.SetWindowPosFlags.SWP_NOSIZE);
					// SWP_NOZORDER is used unless a z-order position is given.
					if(PositionInZOrder != (IntPtr)0)
						ScreenPos.flags = (int)(WindowsAPI.SetWindowPosFlags.SWP_NOACTIVATE) | sameSize;
					else ScreenPos.flags = (int)(WindowsAPI.SetWindowPosFlags.SWP_NOACTIVATE | 
												WindowsAPI.SetWindowPosFlags.SWP_NOZORDER) | sameSize ;
					// Subclass hook to adjust ScreenPos after all flags are set.
					OffsetPanePosition();
					if((int)FloatingFormHandle > 0)
					{
						fAppWindow.ScreenPos.hwndInsertAfter = FloatingFormHandle;
						// The app window is placed after the floating form, and XOR flips the
						// SWP_NOZORDER bit that was set so that hwndInsertAfter takes effect.
						fAppWindow.ScreenPos.flags = fAppWindow.ScreenPos.flags ^ (int)WindowsAPI.SetWindowPosFlags.SWP_NOZORDER;
					}
				}
			}
			catch(Exception ex)
			{
				// Logs with the runtime type name before rethrowing.
				Log.AddException(ex.Message, this.GetType().Name + ".RecalcScreenPosition ");
				throw ex;
			}
		}

		private void WmSetCursor(ref Message m)
		{
			// Default cursor handling runs first; the handler then only updates hover state.
			DefWndProc(ref m);
			BeginUpdate();
			Point cursorPos = GetMouseCursorPos();
			ObdelixPanePart findPart = fMainParts.FindPart(cursorPos);
			SelectedPart = findPart;
			if (findPart != null)
				findPart.DoMouseHover(findPart, (Int32)m.LParam >> 16, cursorPos);
			EndUpdate();
		}

		private void WmEraseBkgnd(ref Message m)
		{
			m.Result = (IntPtr)1;
		}

		private void WmMouseMove(ref Message m)
		{
			WindowsAPI.TRACKMOUSEEVENT tme = new WindowsAPI.TRACKMOUSEEVENT();
			DefWndProc(ref m);
			// TME_LEAVE asks for one WM_MOUSELEAVE; WmMouseLeave clears the flag so tracking is
			// re-armed on the next move.
			if(!fIsMouseTracking)
			{
				fIsMouseTracking = true;
				tme.cbSize = Marshal.SizeOf(tme);
				tme.dwFlags = (uint)WindowsAPI.TrackEventFlags.TME_LEAVE;
				tme.hwndTrack = Handle;
				tme.dwHoverTime = 0;
				WindowsAPI.TrackMouseEvent(ref tme);
			}
			// Exact comparison, so the left button must be the only button or key flag reported.
			if((int)m.WParam == (int)WindowsAPI.MemberFlags.MK_LBUTTON)
			{
				if(fSplitterRuler!=null)
				{
					Point cursorPos = GetMouseCursorPos();
					fSplitterRuler.DoMouseMove((int)m.WParam, cursorPos);
				}
				// Shifting left then right by 16 sign-extends the low word, e.g. LParam 0x0032FFF6
				// gives x = -10 and y = 50, before the press point is subtracted.
				Point MousePos = new Point((((int)m.LParam << 16) >> 16) - fDragMousePos.X, 
					((int)m.LParam >> 16) - fDragMousePos.Y);
				// The first six moves only count; from the seventh move on each move drives the
				// form drag.
				if (DelayBeforeDrag > MaxDelayBeforeDrag)
					DoActionDraggingForm(MousePos); 
				else DelayBeforeDrag++;
			}
		}

		private void WmMouseLeave(ref Message m)
		{
			fIsMouseTracking = false; 
			BeginUpdate();
			// Clearing the selection resets the last hovered part to isUp.
			SelectedPart = null;
			EndUpdate();
			DefWndProc(ref m);

		}

		private void WmLButtonDown(ref Message m)
		{
			DefWndProc(ref m);
			BeginUpdate();
			Point cursorPos = GetMouseCursorPos();
			ObdelixPanePart findPart = fMainParts.FindPart(cursorPos);
			SelectedPart = findPart;
			if (findPart != null)
				findPart.DoMouseDown(findPart, (Int32)m.WParam, cursorPos);
			EndUpdate();
			if(fSplitterRuler!=null)
				fSplitterRuler.DoMouseDown(0, cursorPos);
			// Press point in client coordinates, sign-extended like in WmMouseMove.
			fDragMousePos.X = (int)m.LParam << 16 >> 16;
			fDragMousePos.Y = (int)m.LParam >> 16;
		}

		private void WmLButtonDblClick(ref Message m)
		{
			DefWndProc(ref m);
			BeginUpdate();
			Point cursorPos = GetMouseCursorPos();
			ObdelixPanePart findPart = fMainParts.FindPart(cursorPos);
			SelectedPart = findPart;
			if(findPart != null)
			{
				// The part is shown pressed before its double-click action runs.
				findPart.State = ObdelixTaskPaneButtonState.isPressed; 
				findPart.DoMouseDblClick(findPart, 0, cursorPos);
			}
			EndUpdate();
		}

		private void WmLButtonUp(ref Message m)
		{
			DefWndProc(ref m);
			BeginUpdate();
			Point cursorPos = GetMouseCursorPos();
			ObdelixPanePart findPart = fMainParts.FindPart(cursorPos);
			SelectedPart = findPart;
			if (findPart != null)
				findPart.DoMouseUp(findPart, 0, cursorPos);
			EndUpdate();
			if(fSplitterRuler!=null)
			{
				// The ruler gets the final position, then is discarded so a new press can create
				// another.
				fSplitterRuler.DoMouseUp(0, cursorPos);
				fSplitterRuler.Dispose();
				fSplitterRuler = null;
			}
			// The move counter is reset and any running form drag ends with its drop.
			DelayBeforeDrag = 0;
			DoActionStopDragging();
			}

		internal void RecreateParts(int AWidth, int AHeight)
		{
			CanvasChanged();
			// The field is cleared directly, not through SelectedPart, so no state is reset on a
			// part that is about to be rebuilt.
			fSelectedPart = null;
			fMainParts.Initialize();
			fMainParts.Bounds = new Rectangle(0, 0, AWidth, AHeight);
			// Posted rather than painted so the rebuild completes before drawing.
			WindowsAPI.PostMessage(ObdelixHandle, (int)WindowsAPI.Messages.WM_PAINT, IntPtr.Zero, IntPtr.Zero);
		}


		private void WmWindowPosChanging(ref Message m)
		{
			WindowsAPI.WINDOWPOS NewPos = (WindowsAPI.WINDOWPOS)Marshal.PtrToStructure(m.LParam, typeof(WindowsAPI.WINDOWPOS));
			// Parts are rebuilt for the proposed size before the position change happens; a zero
			// or negative size skips the rebuild.
			if(NewPos.cx > 0 && NewPos.cy > 0)
				RecreateParts(NewPos.cx, NewPos.cy);
			DefWndProc(ref m);
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			if(DesignMode)
				return;
			// Uses the window DC, not the client DC, so drawing covers the whole window and
			// matches the window-relative coordinates of GetMouseCursorPos.
			IntPtr windowDC = WindowsAPI.GetWindowDC(ObdelixHandle);
			try
			{
				PaintTo(windowDC, 0, 0);
			}
			finally
			{
				if(windowDC != IntPtr.Zero)
					WindowsAPI.ReleaseDC(ObdelixHandle, windowDC);
			}
		}

		/// <summary>
		/// Left empty so the background is never erased before the cached bitmap is copied.
		/// </summary>
		protected override void OnPaintBackground(PaintEventArgs pevent)
		{

		}
		#region IDropTarget
		public int OleDragEnter([In, MarshalAs(UnmanagedType.Interface)]
								object pDataObj, [In, MarshalAs(UnmanagedType.U4)] 
								int grfKeyState, [In, MarshalAs(UnmanagedType.U8)] 
								long pt, [In,Out]ref int pdwEffect)
		{
			dropObject = pDataObj;
			return 0;
		} 
       
		public int OleDragOver([In, MarshalAs(UnmanagedType.U4)]
								int grfKeyState, [In, MarshalAs(UnmanagedType.U8)] 
								long pt, [In,Out]ref int pdwEffect)
		{
			// Reports no effect; the hovered part and its target form are resolved.
			pdwEffect = (int)DragDropEffects.None;
			DragSelectedPart = fMainParts.FindPart(GetMouseCursorPos());
			ObdelixDragOverMinimizedParams tmpParams = new ObdelixDragOverMinimizedParams();
			if(tempFormHandle != IntPtr.Zero)
			{
				tmpParams.KeyState = grfKeyState;
				tmpParams.pt = WindowsAPI.GetApiPoint((int)((pt & 0xFFFF0000L) >> 16), (int)(pt & 0xFFFFL));
				tmpParams.DataObject = Marshal.GetIUnknownForObject(dropObject);
			}
			return 0;
		}

		public int OleDragLeave()
		{
			dropObject = null;
			return 0;
		}
		
		public int OleDrop([In, MarshalAs(UnmanagedType.Interface)]
						   object pDataObj, [In, MarshalAs(UnmanagedType.U4)]
						   int grfKeyState, [In, MarshalAs(UnmanagedType.U8)]
						   long pt, [In,Out]ref int pdwEffect)
		{
			dropObject = null;
			return 0;
		}	
		#endregion

		internal void DoDragOver(object sender, DragEventArgs e)
		{
			// Starts with no effect; the Move effect is only offered while hovering a gallery item
			// with a target form.
			e.Effect = DragDropEffects.None;
			DragSelectedPart = fMainParts.FindPart(GetMouseCursorPos());
			ObdelixDragOverMinimizedParams tmpParams = new ObdelixDragOverMinimizedParams();
			if(tempFormHandle != IntPtr.Zero)
			{
				tmpParams.KeyState = e.KeyState;
				tmpParams.pt = WindowsAPI.GetApiPoint(e.X, e.Y);
				// Reads the nonpublic field innerData twice to get the data object underneath the
				// framework wrapper, which is then passed on as a COM pointer.
				object innerData = e.Data.GetType().InvokeMember("innerData",
					System.Reflection.BindingFlags.Instance | 
					System.Reflection.BindingFlags.NonPublic | 
					System.Reflection.BindingFlags.GetField,
					null, 
					e.Data, 
					null);
				object dataObject = innerData.GetType().InvokeMember("innerData",
					System.Reflection.BindingFlags.Instance | 
					System.Reflection.BindingFlags.NonPublic | 
					System.Reflection.BindingFlags.GetField,
					null, 
					innerData, 
					null);
				// GetIUnknownForObject adds a reference that is released at the end of this
				// method.
				IntPtr pDataObject = Marshal.GetIUnknownForObject(dataObject);
				tmpParams.DataObject = pDataObject;
				tmpParams.Effect = (int)DragDropEffects.Move;
				e.Effect = DragDropEffects.Move; 
				tmpParams.Expand = false; 
				// The target form is asked only when nothing is floating; it may change the effect
				// and ask for its form to be expanded.
				if(FloatingFormHandle == IntPtr.Zero)
				{
					IntPtr buffer = Marshal.AllocHGlobal(Marshal.SizeOf(tmpParams));
					try
					{
						
						// The parameters are marshalled into the buffer and read back after the
						// call, so the receiver's changes to Effect and Expand come back.
						Marshal.StructureToPtr(tmpParams, buffer, false);
						if(SubclassMessages.msgDragOverMinimized.SendMessage(tempFormHandle, IntPtr.Zero, buffer) ==
							   (IntPtr)((int)SubclassMessages.RetBoolValue.ret_bool_true))
						{
							tmpParams = (ObdelixDragOverMinimizedParams)
									Marshal.PtrToStructure(buffer, typeof(ObdelixDragOverMinimizedParams));
							e.Effect = (DragDropEffects)tmpParams.Effect;
							if(tmpParams.Expand)
							{
								// Expanding selects the hovered item and runs the same action as
								// clicking it, then forces the Move effect.
								SelectedPart = DragSelectedPart;
								DoActionShowForm(SelectedPart, null);
								e.Effect = DragDropEffects.Move;
							}
						}
					}
					finally
					{
						Marshal.FreeHGlobal(buffer);
					}
				}
				if(pDataObject != IntPtr.Zero)
					Marshal.Release(pDataObject);
			}
		}

		internal void DoDragDrop(object sender, DragEventArgs e)
		{
			// A drop closes any floating form.
			FloatingFormHandle = IntPtr.Zero;
		}

		internal void DoActionSelectBack (object sender, System.EventArgs e)
		{
			if(ObdelixControl != null)
			{
				int idxControl = fContainer.GetIndex(ObdelixControl.FormParam);
				// The first form has no previous one; the menu's default item marks the form being
				// switched to.
				if(idxControl > 0)
				{		
					ListControl.MenuItems[idxControl-1].DefaultItem =true;
					ObdelixControl.ObdelixExtract(idxControl-1);
				}
			}
		}

		internal void DoActionSelectNext (object sender, System.EventArgs e)
		{
			if(ObdelixControl != null)
			{
				int idxControl = fContainer.GetIndex(ObdelixControl.FormParam);
				// The last form has no next one.
				if(idxControl < fContainer.Count - 1)
				{		
					ListControl.MenuItems[idxControl+1].DefaultItem =true;
					ObdelixControl.ObdelixExtract(idxControl+1);
				}
			}
		}

		internal void DoActionMenuOpen(object sender, System.EventArgs e)
		{
			ObdelixPanePart paintPart = sender as ObdelixPanePart;
			if(paintPart!=null)
			{
				Rectangle ClientRect = paintPart.fBounds; 
				Point pt = new System.Drawing.Point(ClientRect.Bottom, ClientRect.Right); 
				WindowsAPI.ClientToScreen(Handle, ref  pt);
				// The list opens at the part's bottom-right corner, one pixel to the right,
				// aligned to the left.
				ListControl.ShowAlign(this, new System.Drawing.Point(ClientRect.Right + 1, ClientRect.Bottom),LeftRightAlignment.Left);
			}
		}
		internal void DoActionCloseForm(object sender, System.EventArgs e)
		{
			if(fObdelixControl != null)
			{
				AppWindowProperty appWindowProperty = fObdelixControl.fAppWindowProperty;
				// Posted, so the receiver handles the close after this call returns; the control's
				// handle is the WParam.
				WindowsAPI.PostMessage(appWindowProperty.ReceiverHandle,
					(int)SubclassMessages.msgObdelixCloseButtonClick, 
					fObdelixControl.Handle, IntPtr.Zero); 
			}
		}

		internal void DoActionMinimize(object sender, System.EventArgs e)
		{
			if(ObdelixControl != null)
			{
				switch (ObdelixControl.FormRegion.State)
				{
					// Normal goes to minimized; a minimized pane is restored through its floating
					// form or by activating the control.
					case ObdelixInternalRegionState.ssNormal:
						ObdelixControl.SetFormRegionState(ObdelixInternalRegionState.ssMinimized);
						break;
					case ObdelixInternalRegionState.ssMinimized:
						// The handle is saved first because the setter clears the field.
						IntPtr tmpHandle = fFloatingFormHandle;
						FloatingFormHandle = IntPtr.Zero;
						if(tmpHandle != IntPtr.Zero && tmpHandle != ObdelixControl.Handle)
						{
							// A different floating form is asked to restore itself; floating is
							// released only when it answers true.
							if(WindowsAPI.SendMessage(tmpHandle, (int)SubclassMessages.msgObdelixCommand,
								(IntPtr)(int)SubclassMessages.ObdelixCommandParam.ssRestoreFloating, IntPtr.Zero) == (IntPtr)(int)SubclassMessages.RetBoolValue.ret_bool_true)
								ObdelixControl.ReleaseFloating();
						}
						else ObdelixControl.Activate();
						break;
				}
			}
		}

		internal void DoActionShowForm(object sender, System.EventArgs e)
		{
			System.IntPtr formHandle = System.IntPtr.Zero; 
			int formIndex = -1;
			if(ObdelixControl != null)
			{
				// The sender must be a gallery item; its index chooses the form.
				formIndex = (sender as ObdelixPanePartGalleryItem).IndexOf();
				ObdelixContainerForm tmpContainerForm = new ObdelixContainerForm();
				if(GetPaneItem(formIndex, ref tmpContainerForm))
				{
					formHandle = tmpContainerForm.Param.FormHandle;
				}
				else {
					// An index outside the container falls back to the owning control, and -1 is
					// passed to ObdelixExtract in that case.
					formHandle = fObdelixControl.Handle;
					formIndex = -1;
				}
			}
			// Clicking the item of the form already floating closes it again.
			if(formHandle == FloatingFormHandle)
			{
				FloatingFormHandle = System.IntPtr.Zero;
			}
			else 
			{
				// Forms that support minimize are shown floating; others close any floating form,
				// hide the pane and are extracted.
				if (WindowsAPI.SendMessage(formHandle, (int)SubclassMessages.msgSupportMinimize, IntPtr.Zero, IntPtr.Zero)
					== (IntPtr)(int)SubclassMessages.RetBoolValue.ret_bool_true)
				{
					FloatingFormHandle = formHandle;
				}
				else
				{
					FloatingFormHandle = System.IntPtr.Zero;
					Hide();
					if(ObdelixControl != null)
					{
						ObdelixControl.ObdelixExtract(formIndex);
					}
				}
			}
			(sender as ObdelixPanePartGalleryItem).State = ObdelixTaskPaneButtonState.isUp;
		}
		/// <summary>
		/// The item's pressed look is reset after the action, whichever branch ran.
		/// </summary>
		internal void DoActionHide(object sender, System.EventArgs e)
		{
			if (fAppWindow != null)	
				ObdelixLockWindowUpdate(fAppWindow.Parent);
			try
			{
				// Toggles between hidden and normal; a minimized region is left unchanged.
				switch (fObdelixControl.FormRegion.State)
				{
					case ObdelixInternalRegionState.ssHidden:
						fObdelixControl.SetFormRegionState(ObdelixInternalRegionState.ssNormal);
						break;
					case ObdelixInternalRegionState.ssNormal:
						fObdelixControl.SetFormRegionState(ObdelixInternalRegionState.ssHidden);
						// Focus moves to the host only when it is visible.
						if(WindowsAPI.IsWindowVisible(HostHandle))
							WindowsAPI.SetFocus(HostHandle);
						break;
				}
			}
			finally
			{
				ObdelixLockWindowUpdate(IntPtr.Zero);
			}
		}
		internal void DoActionDraggingForm(Point MouseOffset)
		{
			try
			{
				bool result = false;
				// Dragging needs SetLayeredWindowAttributes in User32; without it a warning is
				// logged and nothing happens.
				IntPtr handle = WindowsAPI.LoadLibrary("User32");
				if(handle != IntPtr.Zero)
				{
					result = WindowsAPI.GetProcAddress(handle, "SetLayeredWindowAttributes") != IntPtr.Zero;
					WindowsAPI.FreeLibrary(handle);
				}
				if(!result)
				{
					Log.AddWarning("Extensions DragAndDrop not supported in this version Windows.");
					return;
				}
				if (dragContainer == null)
				{
					IntPtr dragHandle = IntPtr.Zero;
					if (SelectedPart != null)
					{
						// While minimized, a draggable gallery item drags its own form, or the
						// owning control when the index is outside the container.
						if (IsMinimizedState())
						{
							if(SelectedPart.EnableDrag && SelectedPart is ObdelixPanePartGalleryItem)
							{
								int index = (SelectedPart as ObdelixPanePartGalleryItem).IndexOf();
								ObdelixContainerForm tmpContainerForm = new ObdelixContainerForm();

								if(GetPaneItem(index, ref tmpContainerForm))
									dragHandle = tmpContainerForm.Param.FormHandle;
								else 
								{
									if(ObdelixControl != null) 
										dragHandle = ObdelixControl.ObdelixHandle; 
								}
							}
						}
						else
						{
							// When not minimized the owning control is dragged, unless it is in
							// client layout or the part does not allow dragging.
							if (ObdelixControl != null && SelectedPart.EnableDrag && !ObdelixControl.IsClientLayout)
								dragHandle = ObdelixControl.ObdelixHandle;
						}
					}
					if(dragHandle != IntPtr.Zero)
					{
						// Any floating form is released before the drag container is created.
						if(ObdelixControl != null)
							ObdelixControl.ReleaseFloating();
						if (dragContainer == null)
							dragContainer = new ObdelixRegionDragContainer(this, dragHandle);
						dragContainer.MousePassing(MouseOffset); 
					}
				}
				else
				{
					// Later moves are passed on only while the container is visible.
					if(dragContainer.Visible)
						dragContainer.MousePassing(MouseOffset); 
				}
			}
			catch(Exception ex)
			{
				Log.AddException("ObdelixContainerPane.DoActionDraggingForm: ", ex.Message);
				// On failure the container is disposed so the next drag starts fresh, then the
				// exception is rethrown.
				if (dragContainer != null)
				{
					dragContainer.Dispose();
					dragContainer = null;
				}
				throw ex;
			}
		}
		internal void DoActionStopDragging()
		{
			if (dragContainer != null)
			{
				try
				{
					// The selection at the drop is handed over first; the container is disposed
					// even if that fails.
					dragContainer.DoMouseSelect(null, null);
				}
				finally
				{
					dragContainer.Dispose();
					dragContainer = null;
				}
			}
		}
		internal override void DoThemeChanged()
		{
			base.DoThemeChanged();
			// Marks the bitmap dirty so the new theme colors are used on the next paint.
			CanvasChanged();
			if ((AppVersion == OBDELIXHostVersion.v2010) && fAppWindow != null)
				fAppWindow.ObdelixRefresh();
			if(Visible)
				Invalidate();
		}

		internal void DoResize()
		{
			WindowsAPI.WINDOWPOS Pos = new WindowsAPI.WINDOWPOS();
			// A resize happens when the window differs from ScreenPos or a caller asked for it
			// with NeedResize.
			if(Left != ScreenPos.x || Top != ScreenPos.y || Width != ScreenPos.cx || Height != ScreenPos.cy)
				fNeedResize = true;
			if (fNeedResize)
			{
				CanvasChanged();
				fNeedResize = false;
				// Pane first, then the owning control at its own ScreenPos.
				WindowsAPI.SetWindowPosAndRestoreStyle(ObdelixHandle, PositionInZOrder, ScreenPos.x, ScreenPos.y,
					ScreenPos.cx, ScreenPos.cy, ScreenPos.flags);
				if(fObdelixControl != null)
				{
					Pos = fObdelixControl.ScreenPos;
					WindowsAPI.SetWindowPosAndRestoreStyle(fObdelixControl.ObdelixHandle, IntPtr.Zero, Pos.x, Pos.y,
						Pos.cx, Pos.cy, Pos.flags);
					if (AppVersion == OBDELIXHostVersion.v2010)
						fObdelixControl.Refresh();
					// A minimized pane with a floating form sends the control's position to that
					// form, marshalled and freed after the synchronous send.
					if(IsMinimizedState() && (int)FloatingFormHandle > 0)
					{
						IntPtr pPos = Marshal.AllocHGlobal(Marshal.SizeOf(Pos));
						Marshal.StructureToPtr(Pos, pPos, false);
						WindowsAPI.SendMessage(FloatingFormHandle, (int)SubclassMessages.msgSetFloatingPos, 
							IntPtr.Zero, pPos);
						Marshal.FreeHGlobal(pPos);
					}
				}
			}
		}


		internal virtual void DrawBackGround(System.Drawing.Graphics dc, Rectangle rect, DrawMode mode)
		{
			SolidBrush tmpBrush = null;
			if(mode == DrawMode.drwThemed)
				tmpBrush = new SolidBrush(fWndColor.Background);
			else
				tmpBrush = new SolidBrush(SystemColors.Control);
			System.Drawing.Drawing2D.SmoothingMode oldMode = dc.SmoothingMode;
			// Fills without anti-aliasing so the rectangle edges stay crisp, then restores the
			// caller's smoothing mode.
			dc.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.None;
			dc.FillRectangle(tmpBrush, rect);
			dc.SmoothingMode = oldMode;
			tmpBrush.Dispose();
		}
		internal void DrawBackGround(System.Drawing.Graphics dc, Rectangle rect, Color color)
		{
			SolidBrush tmpBrush = new SolidBrush(color);
			System.Drawing.Drawing2D.SmoothingMode oldMode = dc.SmoothingMode;
			dc.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.None;
			dc.FillRectangle(tmpBrush, rect);
			dc.SmoothingMode = oldMode;
			tmpBrush.Dispose();
		}
		internal void DrawPane(System.Drawing.Graphics dc, Rectangle rect, DrawMode mode, 
			                   int BorderSize)
		{
			try
			{
				if(ThemeResourceBitmap != null && mode == DrawMode.drwThemed)
				{
					Point tmpPoint; 
					// Theme indexes from 23 up stretch a 64x24 tile from the resource bitmap,
					// taken at a per-theme origin, into the rectangle less its last column.
					if((int)ThemeIndex >= 23)
					{
						Rectangle tmpRect = new Rectangle(rect.Left, rect.Top, rect.Width - 1, rect.Height);
						System.Drawing.Drawing2D.SmoothingMode oldMode = dc.SmoothingMode;
						dc.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.None;
						switch(ThemeIndex)
						{
							case(ThemeColorIndex.Office2010_Blue):
								tmpPoint = new Point(60,90);
								break;
							case(ThemeColorIndex.Office2010_Silver):
								tmpPoint = new Point(130,90);
								break;
							case(ThemeColorIndex.Office2010_Black):
								tmpPoint = new Point(60,117);
								break;
							default:
								tmpPoint = new Point(60,90);
								break;
						}
						dc.DrawImage(ThemeResourceBitmap, tmpRect, tmpPoint.X, tmpPoint.Y, 64, 24, GraphicsUnit.Pixel);
						dc.SmoothingMode = oldMode;
					}
					else
					{
						// Lower indexes use a 1x26 column at x = ThemeIndex, tiled across the
						// width from the rectangle's top and scaled vertically by DPIratio.
						tmpPoint = new Point((int)ThemeIndex, 0);
						if(tmpPoint.X < 0)tmpPoint.X = 0;
						ImageAttributes attr = new ImageAttributes();
						TextureBrush tmpBrush = new TextureBrush(ThemeResourceBitmap, 
							new Rectangle(tmpPoint.X, 0, 1, 26) );
						tmpBrush.TranslateTransform(0,rect.Top);
						tmpBrush.ScaleTransform(1, (float)DPIratio);
						dc.FillRectangle(tmpBrush, rect.X, rect.Y, rect.Width - 1, rect.Height);
						tmpBrush.Dispose();
					}
				}
				else //default
					DrawBackGround(dc, rect, mode);
				// The frame is drawn on top in every branch.
				DrawPaneFrame(dc, rect, BorderSize, mode);
			}
			catch(Exception ex)
			{
				Log.AddException(ex.Message, "ObdelixTaskPane.DrawPane");
				throw ex;
			}
		}

		internal void DrawPane(System.Drawing.Graphics dc, System.Drawing.Rectangle rect)
		{
			switch(fPreset)
			{
				case ObdelixTaskPanePreset.tpsXP:
					if(IsMinimizedState())
						DrawPaneMinimize(dc, rect, DrawMode.drwThemed, 1);
					else DrawPane(dc, rect, DrawMode.drwThemed, 1);
					break;
				case ObdelixTaskPanePreset.tpsDefault:
					if(IsMinimizedState())
						DrawPaneMinimize(dc, rect, DrawMode.drwSimple, 1);
					else DrawPane(dc, rect, DrawMode.drwSimple, 1);
					break;
			}
		}

		internal virtual void DrawPaneMinimize(System.Drawing.Graphics dc, System.Drawing.Rectangle rect, DrawMode mode, 
												int BorderSize)
		{	
			DrawBackGround(dc, rect, mode);
			SolidBrush ItemBkBrush = new SolidBrush(fItemColor.Background);
			Pen tmpPen = new Pen(fItemColor.Border);
			try
			{
				// Themed: item fill and border, then an inner line one pixel in, using the button
				// border color for the Black theme and white otherwise.
				if(mode == DrawMode.drwThemed)
				{
					dc.FillRectangle(ItemBkBrush, rect.X, rect.Y, rect.Width - 1, rect.Height - 1);
					dc.DrawRectangle(tmpPen, new Rectangle(rect.Left, rect.Top, 
						rect.Width - 1, rect.Height - 1));
					if(ThemeIndex == ThemeColorIndex.Office2010_Black)
						tmpPen.Color = fBtnColor.Border;
					else tmpPen.Color = Color.White;
					dc.DrawRectangle(tmpPen, new Rectangle(rect.Left + 1, rect.Top + 1, 
						rect.Width - 3, rect.Height - 3));
				}
				else
				{
					// Simple mode uses system colors: control fill, button-shadow outer line and
					// white inner line.
					ItemBkBrush.Color = System.Drawing.SystemColors.Control;
					dc.FillRectangle(ItemBkBrush, rect);
					tmpPen.Color = Utils.GetSystemColor((int)WindowsAPI.SystemColors.COLOR_BTNSHADOW);
					dc.DrawRectangle(tmpPen, new Rectangle(rect.Left, rect.Top, 
						rect.Width - 1, rect.Height - 1));
					tmpPen.Color = Color.White;
					dc.DrawRectangle(tmpPen, new Rectangle(rect.Left + 1, rect.Top + 1, 
						rect.Width - 3, rect.Height - 3));
				}
			}
			finally
			{
				ItemBkBrush.Dispose();
				tmpPen.Dispose();
			}
		}
		internal virtual void DrawPaneFrame(System.Drawing.Graphics dc, System.Drawing.Rectangle rect, int width, 
			DrawMode mode)
		{
			// A width of zero draws no frame.
			if(width > 0)
			{
				switch(mode)
				{
					case DrawMode.drwSimple:
						// The 3D frame omits the bottom side.
						DrawFrame3D(dc, rect, width, Border3DStyle.RaisedInner, Border3DSide.Left | Border3DSide.Top | Border3DSide.Right);
						break;
					case DrawMode.drwThemed:
						Rectangle tmpRect = rect;
						// Extended one pixel down so the themed frame's bottom line falls outside
						// the rectangle.
						tmpRect.Height += 1;
						DrawFrame(dc, tmpRect, width, fWndColor.Border);
						break;
				}
			}
		}

		internal virtual void DrawPaneButtonFrame(Graphics dc, System.Drawing.Rectangle rect, ObdelixTaskPaneButtonState state)
		{
			// Minimized panes draw buttons without a frame.
			if(!IsMinimizedState())
			{
				DrawFrame(dc, rect, 1, fBtnColor.Border);
			}
		}

		internal void DrawPaneButton(Graphics dc, Rectangle btnRect, ObdelixTaskPanePreset preset, int btnImage, 
			ObdelixTaskPaneButtonState state, DockStyle style)
		{
			if(btnRect.IsEmpty) return;
			if(ThemeResourceBitmapT == null) return;
			// Background column is 2*ThemeIndex, or 2*ThemeIndex+1 when pressed, at row 90, or row
			// 120 for the default preset.
			Point tmpP = new Point((int)ThemeIndex*2, 90);
			if(preset == ObdelixTaskPanePreset.tpsDefault) tmpP.Y = 120;
			// Glyph rows start at 30, or 160 for the Black theme; disabled adds 34 and pressed
			// adds 17.
			int btnIndex = 30;
			if(ThemeIndex == ThemeColorIndex.Office2010_Black) btnIndex = 160;
			// Glyphs are 17 pixels wide, so glyph n starts at 17*n; e.g. glyph 2 pressed in a
			// non-Black theme comes from (34, 47, 17, 17).
			int offset = 17*btnImage;
			bool hasFrame = false;
			bool hasBkColor = false;
			Color bkColor = SystemColors.Control;
			switch(state)
			{
				case ObdelixTaskPaneButtonState.isDisabled:
					btnIndex+=34;
					break;
				case ObdelixTaskPaneButtonState.isFocused:
					hasFrame = true;
					hasBkColor = true;
					bkColor = fBtnColor.FocusedBegin;
					break;
				case ObdelixTaskPaneButtonState.isPressed:
					hasFrame = true;
					hasBkColor = true;
					bkColor = fBtnColor.SelectedBegin;
					btnIndex += 17;
					tmpP.X = (int)ThemeIndex*2+1;
					break;
			}
			try
			{
				if(hasBkColor)
				{
					if(ThemeIndex == ThemeColorIndex.Unknown)
					{
						SolidBrush tmpBrush = new SolidBrush(bkColor);
						dc.FillRectangle(tmpBrush, btnRect);
						tmpBrush.Dispose();
					}
					else
					{
						TextureBrush tmpBrush = new TextureBrush(ThemeResourceBitmapT, 
							new Rectangle(tmpP.X, tmpP.Y, 1, 17) );
						tmpBrush.TranslateTransform(0,btnRect.Top);
						// The 17-pixel column is stretched to the button height, e.g. a 34-pixel
						// button scales it by 2.
						tmpBrush.ScaleTransform(1, (btnRect.Height/ 17f));
						dc.FillRectangle(tmpBrush, btnRect);
						tmpBrush.Dispose();
					}
				}
				// A negative image index draws only the background and frame.
				if(btnImage >= 0)
				{
					// The glyph is centered by default; a dock style pins it to one edge, keeping
					// the margin given by the button width or height.
					int x = (int)Math.Round((btnRect.Width - 17)/2d);
					int y = (int)Math.Round((btnRect.Height - 17)/2d);
					Rectangle tmpRect;
					switch(style)
					{
						case DockStyle.Left:
							x = (int)Math.Round((TaskButtonWidth - 17)/2d);
							tmpRect = new Rectangle(btnRect.Left + x, btnRect.Top + y, 17, 17);
							break;
						case DockStyle.Right:
							x = (int)Math.Round((TaskButtonWidth - 17)/2d);
							tmpRect = new Rectangle(btnRect.Right - 17 - x, btnRect.Top + y, 17, 17);
							break;
						case DockStyle.Top:
							y = (int)Math.Round((TaskButtonHeight - 17)/2d);
							tmpRect = new Rectangle(btnRect.Left + x, btnRect.Top + y, 17, 17);
							break;
						case DockStyle.Bottom:
							y = (int)Math.Round((TaskButtonHeight - 17)/2d);
							tmpRect = new Rectangle(btnRect.Left + x, btnRect.Bottom - 17 - y, 17, 17);
							break;
						default:
							tmpRect = new Rectangle(btnRect.Left + x, btnRect.Top + y, 17, 17);
							break;
					}
					// Glyphs past the right edge of the resource bitmap are skipped.
					if(offset < ThemeResourceBitmapT.Width)
						dc.DrawImage(this.ThemeResourceBitmapT, tmpRect, new Rectangle(offset, btnIndex, 17, 17), GraphicsUnit.Pixel);
				}
				if(hasFrame) DrawPaneButtonFrame(dc, btnRect, state);
			}
			catch(Exception ex)
			{
				Log.AddException(ex.Message, "ObdelixTaskPane.DrawPaneButton");
				throw ex;
			}
		}

		internal void DrawPaneText(Graphics dc, Rectangle rect, string text, 
								   ObdelixTaskPaneButtonState state)
		{
			string tmpValue = text;
			string tmpShortValue = string.Empty;
			int medialLen;
			Size tmpSize;
			Font tmpFont = new Font(Font, Font.Style);
			Color fontColor = Color.Black;
			// Text is white only for the Black theme in the up state; otherwise black.
			if(ThemeIndex == ThemeColorIndex.Office2010_Black)
				if(state == ObdelixTaskPaneButtonState.isUp)
					fontColor = Color.White;

			SolidBrush tmpBrush = new SolidBrush(fontColor);
			// Vertical panes fit the text to the rectangle height, horizontal ones to the width.
			if(PaneLayout == ObdelixPaneLayout.plVertical) medialLen = rect.Height;
			else medialLen = rect.Width;
            // Characters are dropped from the end and an ellipsis appended until the text is
            // narrower than the space; if nothing fits, the text becomes empty and nothing is
            // drawn.
            while(WindowsAPI.TextExtent((tmpValue + tmpShortValue), dc, tmpFont, out tmpSize).Width >= medialLen)
			{
				tmpShortValue = "…"; 
				if(tmpValue.Length > 0)
					tmpValue = tmpValue.Substring(0, tmpValue.Length -1);
				else break;
			}
			if(tmpValue.Length > 0)
			{
				// Adds 1 when the leftover height is odd, e.g. height 26 and text 15 give 5 + 1,
				// so the text starts 6 pixels down.
				int SizeDif = (rect.Height - tmpSize.Height) & 1;  
				PointF tmpPoint = new PointF();
				tmpPoint.X = rect.Left;
				tmpPoint.Y = rect.Top + (rect.Height - tmpSize.Height) / 2 + SizeDif;
				if(PaneLayout == ObdelixPaneLayout.plVertical) 
				{
					// Vertical text is drawn into a bitmap and rotated, 270 degrees for Left and
					// 90 for Right; other layouts draw nothing here.
					Bitmap tmpSrc = new Bitmap(tmpSize.Width, tmpSize.Height);
					Graphics tmpGraphics = Graphics.FromImage(tmpSrc);
					int wDiff = (rect.Width - tmpSize.Height) & 1;
					try
					{
						tmpPoint.X = 0;
						tmpPoint.Y = 0; 
						tmpGraphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAliasGridFit;
						tmpGraphics.DrawString(tmpValue + tmpShortValue, tmpFont, tmpBrush, tmpPoint);
						switch(FormLayout)
						{
							case OBDELIXWindowLayout.Left:
								tmpSrc.RotateFlip(RotateFlipType.Rotate270FlipNone);
								dc.DrawImage(tmpSrc,rect.Left + (rect.Width - tmpSrc.Width)/2 + wDiff, rect.Top);
								break;
							case OBDELIXWindowLayout.Right:
								tmpSrc.RotateFlip(RotateFlipType.Rotate90FlipNone);
								dc.DrawImage(tmpSrc, rect.Left + (rect.Width - tmpSrc.Width)/2 , rect.Top);
								break;
						}
					}
					finally
					{
						tmpGraphics.Dispose();
						tmpSrc.Dispose();
					}
				}
				else dc.DrawString(tmpValue + tmpShortValue, tmpFont, tmpBrush, tmpPoint);
			}
			tmpFont.Dispose();
			tmpBrush.Dispose();
		}

		internal void DrawPaneTextIndex(Graphics dc, Rectangle rect, int index, ObdelixTaskPaneButtonState state)
		{
			ObdelixContainerForm tmpContainerForm = new ObdelixContainerForm();
			if(GetPaneItem(index, ref tmpContainerForm))
			{
				// Items outside the container fall back to TaskCaption.
				string caption =  tmpContainerForm.Param.Caption;
				DrawPaneText(dc, rect, caption, state);
			}
			else DrawPaneText(dc, rect, TaskCaption, state);
		}

		internal void DrawIconIndex(Graphics dc, Rectangle rect, int index)
		{
			Bitmap tmpIcon;
			ObdelixContainerForm tmpContainerForm = new ObdelixContainerForm();
			// Items outside the container fall back to the owning control's icon; a glyph that is
			// not a Bitmap draws nothing.
			if(GetPaneItem(index, ref tmpContainerForm))
			{
				tmpIcon = tmpContainerForm.Glyph as System.Drawing.Bitmap;
				if (tmpIcon != null)
					dc.DrawImage(tmpIcon, rect);
			}
			else DrawIcon(dc, rect);
		}

		internal void DrawIcon(Graphics dc, Rectangle rect)
		{
			if(ObdelixControl != null)
			{
				Bitmap tmpIcon = fObdelixControl.IconImage;
				if (tmpIcon != null)
					dc.DrawImage(tmpIcon, rect);
			}
		}

		internal void DrawMenuItem(System.Drawing.Graphics dc, System.Windows.Forms.MenuItem menuItem,
								   Rectangle rect, System.Windows.Forms.DrawItemState state)
		{
			int FIconWidth = TaskIconWidth;
			int FIconHeight = TaskIconHeight;
			// The icon strip is 1.2 times the item height, e.g. 22 at 100% gives Math.Round(26.4)
			// = 26.
			int FMenuItemHeight = (int)Math.Round(TaskMenuItemHeight*1.2);
			Graphics g = dc;
			SolidBrush tmpBrush = new SolidBrush(Color.Black);
			try
			{
				if((DrawItemState.Selected & state) == DrawItemState.Selected)
				{
					Pen tmpPen = new Pen(fMenuColor.ItemBorder);
					try
					{
						tmpBrush.Color = fMenuColor.ItemSelected;
						// The default preset uses fixed highlight colors instead of the theme's
						// menu colors.
						if(Preset == ObdelixTaskPanePreset.tpsDefault)
						{
							tmpBrush.Color = Color.FromArgb(193, 210, 238);
							tmpPen.Color = Color.FromArgb(49, 106, 197);
						}
						g.FillRectangle(tmpBrush, 
							new Rectangle(rect.Left, rect.Top, rect.Width - 1, rect.Height - 1));
						g.DrawRectangle(tmpPen, new Rectangle(rect.Left, rect.Top, 
							rect.Width - 1, rect.Height - 1));
					}
					finally
					{
						tmpPen.Dispose();
					}
				}
				else
				{
					tmpBrush.Color = fMenuColor.ItemBackground;
					g.FillRectangle(tmpBrush, 
						new Rectangle(rect.X, rect.Y, rect.Width, rect.Height));
					tmpBrush.Color = fMenuColor.ItemIconArea;
					// Unselected items get the background plus an icon strip on the left, in
					// control color for the default preset.
					if(Preset == ObdelixTaskPanePreset.tpsDefault)
					{
						tmpBrush.Color = System.Drawing.SystemColors.Control;
					}
					g.FillRectangle(tmpBrush,new Rectangle(rect.Left, rect.Top, 
						FMenuItemHeight, rect.Height));
				}
				int index = menuItem.Index; 
				if(index >= 0)
				{
					// The menu item's index is used directly as the container index.
					ObdelixContainerForm tmpContainerForm = (ObdelixContainerForm)fContainer[index];
					// Entries with no app handle draw only the background.
					if(tmpContainerForm.Param.AppHandle != IntPtr.Zero)
					{
						if(tmpContainerForm.Glyph is System.Drawing.Image)
						{
							// The icon is centered in the strip horizontally and within the
							// unscaled item height vertically.
							Rectangle iconRect = new Rectangle(
													rect.Left + (FMenuItemHeight - FIconWidth)/2, 
													rect.Top + (TaskMenuItemHeight - FIconHeight)/2,
													FIconWidth, FIconHeight);
							g.DrawImage(tmpContainerForm.Glyph as System.Drawing.Image, iconRect);
						}
						string tmpValue = tmpContainerForm.Param.Caption;
						WindowsAPI.LogFontStyles fontstyle = WindowsAPI.LogFontStyles.FW_NORMAL;
						// The default menu item, set by DoActionSelectBack and DoActionSelectNext,
						// is drawn bold.
						if(menuItem.DefaultItem)fontstyle = WindowsAPI.LogFontStyles.FW_BOLD;
						Font tmpFont = System.Drawing.Font.FromLogFont(
							WindowsAPI.GetSystemFont(WindowsAPI.NCFont.ncMenuFont, fontstyle));
						try
						{
							SizeF tmpStrSize = g.MeasureString(tmpValue, tmpFont);
							PointF tmpPoint = new PointF();
							// Text starts after the icon strip plus the button offset and is
							// centered vertically.
							tmpPoint.X = TaskButtonOffset + rect.Left + FMenuItemHeight;
							tmpPoint.Y = rect.Top + (rect.Height - tmpStrSize.ToSize().Height)/2;
							tmpBrush.Color = System.Drawing.Color.Black;
							g.DrawString(tmpValue, tmpFont, tmpBrush, tmpPoint);
						}
						finally
						{
							tmpFont.Dispose();
						}
					}
				}
			}
			finally
			{
				tmpBrush.Dispose();
			}
		}
		internal void DrawSeparator(System.Drawing.Graphics dc, System.Drawing.Rectangle rect)
		{
			int offset = 2;
			Pen tmpPen = new Pen(fItemColor.Border);
			Color color = Color.White;
			try
			{
				if(ThemeIndex == ThemeColorIndex.Office2010_Black)
					color = fBtnColor.Border;
				// The default preset always uses a dark line followed by a white line.
				if(Preset == ObdelixTaskPanePreset.tpsDefault)
				{
					tmpPen.Color = System.Drawing.SystemColors.ControlDarkDark;
					color = Color.White;
				}
				// Horizontal panes get a vertical separator and vertical panes a horizontal one;
				// the second line runs one pixel over in the second color.
				switch(PaneLayout)
				{
					case ObdelixPaneLayout.plHorizontal:
						dc.DrawLine(tmpPen, rect.Left + 1, rect.Top + offset - 1, rect.Left + 1, rect.Bottom - offset);
						tmpPen.Color = color;
						dc.DrawLine(tmpPen, rect.Left + 2, rect.Top + offset - 1, rect.Left + 2, rect.Bottom - offset);
						break;
					case ObdelixPaneLayout.plVertical:
						dc.DrawLine(tmpPen, rect.Left + offset - 1, rect.Top + 1, rect.Right - offset, rect.Top + 1);
						tmpPen.Color = color;
						dc.DrawLine(tmpPen, rect.Left + offset - 1, rect.Top + 2, rect.Right - offset, rect.Top + 2);
						break;
				}
			}
			finally
			{
				tmpPen.Dispose();
			}
		}

		internal virtual void DrawBorder(System.Drawing.Graphics dc, System.Drawing.Rectangle rect, int depth)
		{
			switch(fPreset)
			{
				case ObdelixTaskPanePreset.tpsXP:
					DrawFrame(dc, rect, depth, fWndColor.Border);
					break;
				case ObdelixTaskPanePreset.tpsDefault:
					DrawFrame3D(dc, rect, depth, Border3DStyle.SunkenOuter, 
								 Border3DSide.All);
					break;
			}
		}
		private Color GDColor(Color BeginColor, Color EndColor, int index, int SplitSize)
		{
			// Integer steps from EndColor toward BeginColor, e.g. R from 160 to 240 with SplitSize
			// 4 and index 1 gives 160 + 80/4*1 = 180.
			int R = EndColor.R + (BeginColor.R - EndColor.R)/SplitSize*index;
			int G = EndColor.G + (BeginColor.G - EndColor.G)/SplitSize*index;
			int B = EndColor.B + (BeginColor.B - EndColor.B)/SplitSize*index;
			return Color.FromArgb(R,G,B);
		}

		internal virtual void DrawSplitter(System.Drawing.Graphics dc, Rectangle rect)
		{
			// Host versions not listed, and v2007 when not an inspector, draw no splitter
			// background.
			switch(AppVersion)
			{
				case OBDELIXHostVersion.v2000:
				case OBDELIXHostVersion.v2002:
				case OBDELIXHostVersion.vOE6:
				case OBDELIXHostVersion.vOEVista:
					DrawBackGround(dc, rect, DrawMode.drwSimple);
					break;
				case OBDELIXHostVersion.v2003:
					if(fObdelixControl != null && fObdelixControl.IsInspector())
						DrawBackGround(dc, rect, DrawMode.drwSimple);
					else DrawBackGround(dc, rect, DrawMode.drwThemed);
					break;
				case OBDELIXHostVersion.v2007:
					if(fObdelixControl != null && fObdelixControl.IsInspector())
						DrawBackGround(dc, rect, DrawMode.drwThemed);
					break;
			}
		}

		internal bool DrawCTPBackground(System.Drawing.Graphics dc, System.Drawing.Rectangle rect)
		{
			bool retVal = false;
			try
			{
				// Column in the gradient bitmap derived from ThemeIndex, offset by 20 instead of
				// 10 for v2010.
				int x = 2*((int)ThemeIndex - 10);
				if(AppVersion == OBDELIXHostVersion.v2010)
					x = 2*((int)ThemeIndex - 20);
				// Looks up a docking child window of the host by class names; without it the
				// method returns false and draws nothing.
				IntPtr tmpParent = Utils.FindAnyChildWindow(HostHandle, "MsoDockLeft", "MsoCommandBarDock", false);
				if(tmpParent != IntPtr.Zero)
				{
					retVal = true;
					WindowsAPI.RECT CTPRect;
					WindowsAPI.GetWindowRect(tmpParent, out  CTPRect);
					// A dock with zero height returns false before anything is drawn.
					if((CTPRect.Bottom - CTPRect.Top) <= 0)
					{
						return false;
					}
					UpdateGradientBitmap(CTPRect);
					// draw background rect
					System.Drawing.Drawing2D.SmoothingMode OldMode = dc.SmoothingMode;
					dc.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.None;

					Color tmpColor = Color.Empty;
					SolidBrush tmpBrush = null;
					switch(FormLayout)
					{
						// Side docks stretch one gradient column over the rectangle; top docks
						// fill with the color of row 1, bottom docks with the color of the last
						// row.
						case OBDELIXWindowLayout.DockLeft:
						case OBDELIXWindowLayout.DockRight:
							dc.DrawImage(fGradientBitmap, rect,
								x,0,1,CTPRect.Bottom - CTPRect.Top, GraphicsUnit.Pixel);
							break;
						case OBDELIXWindowLayout.DockTop:
							tmpColor = fGradientBitmap.GetPixel(x,1);
							tmpBrush = new SolidBrush(tmpColor);
							dc.FillRectangle(tmpBrush, rect.Left, rect.Top, rect.Width, rect.Height);
							break;
						case OBDELIXWindowLayout.DockBottom:
							tmpColor = fGradientBitmap.GetPixel(x,CTPRect.Bottom - CTPRect.Top - 1);
							tmpBrush = new SolidBrush(tmpColor);
							dc.FillRectangle(tmpBrush, rect.Left, rect.Top, rect.Width, rect.Height);
							break;
					}
					dc.SmoothingMode = OldMode;
					if(tmpBrush != null)
						tmpBrush.Dispose();
				}
			}
			catch(Exception ex)
			{
				// Exceptions are logged and handed to ExceptionManager instead of being rethrown,
				// and the method returns what retVal held by then.
				Log.AddException(ex.Message, string.Format(
					"OBDELIXContainerPaneOL.DrawCTPBackground( rect = {0})", rect.ToString()));
				ExceptionManager.ProcessError(ex, 
					this, this.GetType().Name + "." + System.Reflection.MethodBase.GetCurrentMethod().Name);
			}
			return retVal ;
		}

		private void UpdateGradientBitmap(WindowsAPI.RECT ARect)
		{
			// Width is the dock height when it exceeds 10, otherwise 200; height is always 12.
			Size GradientSize = new Size(200, 12);
			if((ARect.Bottom - ARect.Top) > 10)
				GradientSize.Width = ARect.Bottom - ARect.Top;
			if(fGradientBitmap != null)
			{
				// The bitmap is rotated after drawing, so its width is compared with the gradient
				// height and its height with the gradient width, e.g. a 600-pixel dock is cached
				// as 12x600 and reused while the dock height stays 600.
				if(fGradientBitmap.Width != GradientSize.Height ||
					fGradientBitmap.Height != GradientSize.Width)
				{
					fGradientBitmap.Dispose();
					fGradientBitmap = null;
				}
				else return;
			}
			if(fGradientBitmap == null)
			{
				fGradientBitmap = new Bitmap(GradientSize.Width, GradientSize.Height); 
				Graphics tmpGraphics = Graphics.FromImage(fGradientBitmap);
				try
				{
					tmpGraphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.None;
					// A 199x12 strip of the resource bitmap is stretched into the gradient, then
					// rotated 90 degrees so it runs vertically.
					tmpGraphics.DrawImage(ThemeResourceBitmap, new Rectangle(0,0,
						GradientSize.Width,GradientSize.Height), 0,145,199,12,
						GraphicsUnit.Pixel);
					fGradientBitmap.RotateFlip(RotateFlipType.Rotate90FlipNone);
				}
				finally
				{
					tmpGraphics.Dispose();
				}
			}
		}

		internal bool DrawGradient(System.Drawing.Graphics dc, System.Drawing.Rectangle rect)
		{
			int x = 2*((int)ThemeIndex - 10);
			if(AppVersion == OBDELIXHostVersion.v2010)
				x = 2*((int)ThemeIndex - 20);
			bool retVal = false;
			IntPtr tmpParent = Utils.FindAnyChildWindow(HostHandle, "MsoDockLeft", "MsoCommandBarDock", false);
			if(tmpParent != IntPtr.Zero)
			{
				retVal = true;
				WindowsAPI.RECT CTPRect;
				WindowsAPI.GetWindowRect(tmpParent, out  CTPRect);
				UpdateGradientBitmap(CTPRect);

				// draw background rect
				System.Drawing.Drawing2D.SmoothingMode OldMode = dc.SmoothingMode;
				dc.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.None;
				WindowsAPI.RECT WindowRect;
				WindowsAPI.GetWindowRect(ObdelixHandle, out  WindowRect);
				// The pane's window rectangle is moved into the dock's vertical coordinates, e.g.
				// dock top 100 and pane rows 150 to 350 sample gradient rows 50 to 250, so the
				// pane continues the dock's gradient.
				WindowsAPI.OffsetRect(ref WindowRect, 0, -CTPRect.Top);
				dc.DrawImage(fGradientBitmap, rect, 
					x,WindowRect.Top,1,WindowRect.Bottom - WindowRect.Top, GraphicsUnit.Pixel);
				dc.SmoothingMode = OldMode;
			}
			return retVal;
		}
		internal void DrawSplitterButton(Graphics dc, System.Drawing.Rectangle rect, ObdelixTaskPaneButtonState state)
		{
			if(rect.IsEmpty) return;
			int ndeep = 0;
			// Hidden panes use the collapsed depth and draw no inset edges.
			if(IsHiddenState())ndeep = SplitterDepth.Collapsed;
			else ndeep = SplitterDepth.Normal;
			System.Drawing.Color BeginColor = System.Drawing.Color.White;
			System.Drawing.Color EndColor = System.Drawing.Color.White;
			Pen tmpPen = new Pen(SystemColors.Control);
			for(int i = 0; i < ndeep; i++)
			{
				switch(state)
				{
					case ObdelixTaskPaneButtonState.isUp:
						BeginColor = GDColor(SystemColors.Control, SystemColors.AppWorkspace,1,ndeep);
						EndColor = SystemColors.Control;
						break;
					case ObdelixTaskPaneButtonState.isFocused:
						BeginColor = OfficeColor.cl2007StyleBtnSelectedBegin;
						EndColor = OfficeColor.cl2007StyleBtnFocusedBegin;
						break;
					case ObdelixTaskPaneButtonState.isPressed:
						EndColor = OfficeColor.cl2007StyleBtnSelectedBegin;
						BeginColor = OfficeColor.cl2007StyleBtnFocusedBegin;
						break;
				}
				int IsEdge = 0;
				// First and last lines are inset one pixel at both ends unless the pane is hidden.
				if((i == 0 || i == ndeep - 1) && !IsHiddenState()) IsEdge = 1;
				switch(FormLayout)
				{
					case OBDELIXWindowLayout.Top:
					case OBDELIXWindowLayout.Bottom:
						tmpPen.Color = GDColor(BeginColor, EndColor, i, ndeep);
						// The up state draws no lines, only the dots.
						if(state != ObdelixTaskPaneButtonState.isUp)
							dc.DrawLine(tmpPen, rect.Left + IsEdge, rect.Top + i, rect.Right-IsEdge - 1, rect.Top + i);
						DrawDots(dc, rect, false, state == ObdelixTaskPaneButtonState.isPressed);
						break;
					case OBDELIXWindowLayout.Left:
					case OBDELIXWindowLayout.Right:
						tmpPen.Color = GDColor(BeginColor, EndColor, i, ndeep);
						if(state != ObdelixTaskPaneButtonState.isUp)
							dc.DrawLine(tmpPen, rect.Left + i, rect.Top + IsEdge, rect.Left + i, rect.Bottom - IsEdge -1);
						DrawDots(dc, rect, true, state == ObdelixTaskPaneButtonState.isPressed);
						break;
				}
			}
			tmpPen.Dispose();
		}

		internal virtual void DrawMoveSplitter(Point aPos, Rectangle ARect, bool MoveSplitter)
		{
			// Only when EnableSplitterResize is false does the pane draw its own splitter preview.
			if(fAppWindow != null && !EnableSplitterResize())
			{
				IntPtr MainDC = WindowsAPI.GetWindowDC(fAppWindow.Parent);
				Size SplitterSize= new Size(ARect.Width, ARect.Height); 
				switch(FormLayout)
				{
					case OBDELIXWindowLayout.Left:
					case OBDELIXWindowLayout.Right:
						// DSTINVERT inverts the pixels, so drawing the same rectangle twice
						// restores the screen.
						WindowsAPI.PatBlt(MainDC, ARect.Left + aPos.X, ARect.Top, SplitterSize.Width + 1, SplitterSize.Height, 
							(int)WindowsAPI.TernaryRasterOperations.DSTINVERT);
						// When MoveSplitter is true the offset is stored for GetRequiredSize or
						// RecalcScreenPosition to apply.
						if(MoveSplitter)
							SetSplitterMove(aPos.X,0);
						break;

					case OBDELIXWindowLayout.Top:
					case OBDELIXWindowLayout.Bottom:
						WindowsAPI.PatBlt(MainDC, ARect.Left, ARect.Top + aPos.Y, SplitterSize.Width, SplitterSize.Height + 1, 
							(int)WindowsAPI.TernaryRasterOperations.DSTINVERT);
						if(MoveSplitter)
							SetSplitterMove(0,aPos.Y);

						break;
				}
				// The window DC is released after drawing in both layouts.
				WindowsAPI.ReleaseDC(fAppWindow.Parent, MainDC);
			}
		}

		internal bool EnableClose()
		{
			if(ObdelixControl != null)
				return ObdelixControl.CloseButtonOnHeader; 
			else return false;
		}

		internal bool EnableIcon(int index)
		{
			bool result = false;
			// Items in range show an icon when they have a glyph; otherwise the control's icon is
			// used, and never in client layout.
			if(PaneItems != null && PaneItems.Count > 0 && index >= 0 && index < PaneItems.Count)
			{
				result = (((ObdelixContainerForm)PaneItems[index]).Glyph != null);
			}
			else if(ObdelixControl != null && ObdelixControl.IconImage != null)
				result = !ObdelixControl.Icon.Size.IsEmpty && !ObdelixControl.IsClientLayout;
			return result;
		}

		internal bool EnableMinimize()
		{
			 if(ObdelixControl != null)
				return ObdelixControl.ObdelixLayout < OBDELIXWindowLayout.Client; 
			else return false;
		}
		internal bool EnableMinimizeRegion()
		{
			if(fObdelixControl != null)
				return fObdelixControl.EnableMinimizeRegion();
			else return true;
		}
		internal bool EnableNavigation()
		{
			// Navigation needs at least two forms.
			if(fContainer != null)
				return fContainer.Count > 1;
			else return false;
		}

		internal bool EnableScroll(bool next)
		{
			bool result = false;
			if(ObdelixControl != null && fContainer != null)
			{
				// Next is possible below the last index and back is possible above 0.
				if(next)
					result = fContainer.GetIndex(ObdelixControl.FormParam) < (fContainer.Count - 1);
				else result = fContainer.GetIndex(ObdelixControl.FormParam) > 0;
			}
			return result;
		}

		internal bool EnableSplitterResize()
		{
			if(fObdelixControl != null) 
				return fObdelixControl.EnableSize;
			else return true;
		}

		internal bool IsActiveIndex(int index)
		{
			int tmpValue = -1;
			// Only a floating form that belongs to the container can be active; with nothing
			// floating every index is inactive.
			if(FloatingFormHandle != IntPtr.Zero) tmpValue = fContainer.GetIndex(FloatingFormHandle);
			return ((tmpValue >= 0) && (tmpValue == index));
		}

		internal bool IsMinimizedState()
		{
			if(ObdelixControl != null)
				return ObdelixControl.FormRegion.State == ObdelixInternalRegionState.ssMinimized;
			else return false;
		}
		internal bool IsHiddenState()
		{
			if(ObdelixControl != null)
				return ObdelixControl.FormRegion.State == ObdelixInternalRegionState.ssHidden;
			else return false;
		}
		internal bool IsClientLayout()
		{
			if(fObdelixControl != null)
				return fObdelixControl.IsClientLayout;
			else return false;
		}

		internal bool IsInspectorForm()
		{
			if(fObdelixControl != null)
				return fObdelixControl.IsInspector();
			else return false;
		}

		internal bool IsHeaderVisible()
		{
			if(fObdelixControl != null)
				return fContainer.Count >= fObdelixControl.MinFormOnContainerWhenShowHeader;
			else return false;
		}
		internal bool IsSplitterVisible()
		{
			if(fObdelixControl != null)
				return fObdelixControl.IsSplitterVisible();
			else return true;
		}
		internal bool IsSplitButtonVisible()
		{
			if(fObdelixControl != null)
				return fObdelixControl.FSplitButtonVisible;
			else return false;
		}
		internal bool IsRedesignSupport(int version)
		{
			if(fObdelixControl != null)
				return fObdelixControl.IsRedesignSupport(version);
			else return true;
		}

		internal void SetItemsList()
		{
			if(fContainer != null && fObdelixControl != null)
				ListControl.UpdateItems(fContainer, ObdelixControl);
			NeedResize();
			RecreateParts(ScreenPos.cx, ScreenPos.cy);
		}

		internal void SetItemCaption(ObdelixFormParam param, string NewCaption)
		{
			if(fContainer != null)
			{
				int index = fContainer.GetIndex(param);
				if(index >= 0)
				{
					ObdelixContainerForm tmpContainerForm = (ObdelixContainerForm)fContainer[index];
					tmpContainerForm.Param.Caption = NewCaption;
					// The menu item at the same index is renamed so it stays in step with the
					// container.
					ListControl.MenuItems[index].Text = NewCaption;
					fContainer[index] = tmpContainerForm;
				}
			}
			// TaskCaption always gets the new caption with a leading space, even when the form is
			// not in the container.
			TaskCaption = " " + NewCaption;
		}
		internal void SetMouseCursor(Cursor ACursor)
		{
			// The cursor is only changed when not minimized and when the pane handles splitter
			// resizing itself.
			if(!IsMinimizedState() && !EnableSplitterResize())
				Cursor = ACursor;
		}
		internal void SetSplitterMove(int X, int Y)
		{
			fSplitterMove.X = X;
			fSplitterMove.Y = Y;
		}

		internal void GetUserSize(ref int ASize)
		{
			OBDELIXWindowLayout layout = FormLayout;
			// Side layouts report width, top and bottom layouts height, and Client reports 0;
			// unlisted layouts leave ASize unchanged.
			switch(layout) 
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
		internal bool GetPaneItem(int index, ref ObdelixContainerForm containerForm)
		{
			bool retVal = false;
			if(fContainer != null)
			{
				// Returns false and leaves containerForm unchanged for an empty container or an
				// index out of range.
				if(fContainer.Count > 0 && index >= 0 && index < fContainer.Count)
				{
					containerForm = (ObdelixContainerForm)fContainer[index];
					retVal = true;
				}
			}
			return retVal;
		}

		internal Size GetItemTextSize(int index)
		{
			Size tmpValue;
			ObdelixContainerForm tmpContainerForm = new ObdelixContainerForm();
			Graphics tmpdc = CreateGraphics();
			try
			{
				if(GetPaneItem(index, ref tmpContainerForm))
				{
					string caption =  tmpContainerForm.Param.Caption;
					// Measured with the pane font, which Initialize made bold.
					WindowsAPI.TextExtent(caption, tmpdc, Font, out tmpValue);
				}
				else WindowsAPI.TextExtent(TaskCaption, tmpdc, Font, out tmpValue);
			}
			finally
			{
				tmpdc.Dispose();
			}
			return tmpValue;
		}

		internal Point GetMouseCursorPos()
		{
			WindowsAPI.POINT xy; 
			WindowsAPI.GetCursorPos(out xy); 
			WindowsAPI.RECT tmpRect;
			WindowsAPI.GetWindowRect(Handle, out tmpRect); 
			// Window-relative, including the border, e.g. cursor (500, 300) over a window at (480,
			// 250) gives (20, 50).
			xy.X -= tmpRect.Left; 
			xy.Y -= tmpRect.Top; 
			return new Point(xy.X, xy.Y); 
		}

		internal virtual ObdelixSplitMotion GetSplitMotion()
		{
			return ObdelixSplitMotion.traverse;
		}
		
		internal Rectangle GetClipRect()
		{
			Rectangle retValue = new Rectangle(0,0,0,0);
			if(fAppWindow != null)
			{
				IntPtr pScreenPos = Marshal.AllocHGlobal(
					Marshal.SizeOf(typeof(WindowsAPI.WINDOWPOS)));
				// The app window writes its position into the buffer; on any answer other than
				// true the result stays an empty rectangle.
				int res = (int)WindowsAPI.SendMessage(fAppWindow.Handle, 
					(int)SubclassMessages.msgGetAppWindowPos, IntPtr.Zero, pScreenPos);
				if(res == (int)SubclassMessages.RetBoolValue.ret_bool_true)
				{
					WindowsAPI.WINDOWPOS ScreenPos = (WindowsAPI.WINDOWPOS)Marshal.PtrToStructure(
						pScreenPos, typeof(WindowsAPI.WINDOWPOS));
					retValue.X = ScreenPos.x; retValue.Y = ScreenPos.y;
					retValue.Width = ScreenPos.cx; retValue.Height = ScreenPos.cy;
				}
				Marshal.FreeHGlobal(pScreenPos);
			}
			return retValue;
		}
		internal int GetRectHeight(WindowsAPI.RECT R)
		{
			return R.Bottom - R.Top;
		}
		internal int GetRectWidth(WindowsAPI.RECT R)
		{
			return R.Right - R.Left;
		}
		internal void BeginUpdate()
		{
			fUpdateCount++;
		}
		internal void EndUpdate()
		{
			fUpdateCount--;
			// Only the outermost EndUpdate acts; an extra call is clamped at zero, and a repaint
			// is posted only when the canvas is dirty.
			if(fUpdateCount <= 0)
			{
				fUpdateCount = 0; 
				if(fCanvasChanged)
				{
					WindowsAPI.PostMessage(Handle, (int)WindowsAPI.Messages.WM_PAINT, 
						IntPtr.Zero, IntPtr.Zero);
				}
			}
		}
		internal void CanvasChanged()
		{
			fCanvasChanged = true;
		}
		internal void NeedResize()
		{
			fNeedResize = true;
		}

		#region ObdelixDockOfficeController
		internal bool ConnectController()
		{
			// Always reports no controller connected.
			return false;
		}
		internal void DisconnectController()
		{

		}
		internal void SwapController(IntPtr swapHandle, IntPtr oper, IntPtr param)
		{
		}
		#endregion
	}
}
