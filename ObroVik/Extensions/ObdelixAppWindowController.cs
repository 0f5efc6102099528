/*
 * Lets a container pane and other panes share the client area of an application window by trading
 * custom negotiate messages. Panes form a chain. Connect offers this pane to sibling windows,
 * stores the window that accepts it as the next link and copies that window's full client area. A
 * window that registers with this one becomes the previous link. The head of the chain, which has
 * no previous link, handles size changes and recalculations. It collects reserved margins down the
 * chain with GetReservedRect, shrinks the application window to what remains, and then has each
 * pane place itself around that area. SwapController and Disconnect relink the neighbours when a
 * pane moves away or leaves.
 */
using System;
using System.Runtime.InteropServices;
using System.Drawing;
using System.Windows.Forms;

namespace ObroVik.Extensions
{
	#region ObdelixAppWindowController

	internal class ObdelixAppWindowController
	{
		/// <summary>
		/// Win32 SetWindowPos flag bits, also tested against WINDOWPOS.flags in
		/// DoWindowPosChanging.
		/// </summary>
		private const int SWP_NOSIZE = 0x0001;
		private const int SWP_NOMOVE = 0x0002;
		private const int SWP_NOZORDER = 0x0004;
		private const int SWP_NOACTIVATE = 0x0010;

		private ObdelixContainerPane fContainerPane;
		private ObdelixAppWindow fAppWindow = null;
		private IntPtr fAppHandle = IntPtr.Zero;
		private IntPtr fPaneHandle = IntPtr.Zero;
		/// <summary>
		/// Chain links. fPrevHandle is the pane that registered on top of this one through
		/// AddCustomWindowToTop. fNextHandle is the window that accepted this pane. A zero
		/// fPrevHandle makes this controller the chain head.
		/// </summary>
		private IntPtr fPrevHandle = IntPtr.Zero;
		private IntPtr fNextHandle = IntPtr.Zero;
		/// <summary>
		/// Application window area before any pane reserved space. It is copied from a neighbour,
		/// or, while empty, measured in RecalcPreviewPaneLayout relative to the parent window's
		/// rectangle.
		/// </summary>
		private WindowsAPI.RECT fFullClientAreaRect;
		/// <summary>
		/// Area left to the application window once the reserved margins are taken off; the panes
		/// are placed around it.
		/// </summary>
		private WindowsAPI.RECT fPreviewAreaRect;
		private bool fConnected = false;
		/// <summary>
		/// Pane size decided by the last DoGetReservedRect and reused by
		/// DoPlaceWindowAdjacentToRect, so a placement must follow a reservation.
		/// </summary>
		private Size fRequiredSize = Size.Empty;
		/// <summary>
		/// Set while this controller itself drives a resize, so that position-change handling and
		/// nested recalculations are skipped in the meantime.
		/// </summary>
		private bool fSizing = false;

		internal ObdelixAppWindowController(ObdelixAppWindow AppWindow, ObdelixContainerPane ContainerPane)
		{
			fAppWindow = AppWindow;
			fContainerPane = ContainerPane;
			//
			WindowsAPI.SetRectEmpty(out fFullClientAreaRect);
			WindowsAPI.SetRectEmpty(out fPreviewAreaRect);
			//
			if (fAppWindow != null)
			{
				// The controller only receives messages while subscribed; Dispose removes the same
				// handler.
				fAppWindow.OnNegotiateWindowMessage += new AppWindowMessageHandler(HandleMessage);
			}
		}

		internal void Dispose()
		{
			if (fAppWindow != null)
			{
				// A new delegate for the same instance and method compares equal, so this removes
				// the handler added in the constructor.
				fAppWindow.OnNegotiateWindowMessage -= new AppWindowMessageHandler(HandleMessage);
			}
		}

		/// <summary>
		/// Routes the negotiate message by the function code in wParam. Depending on the code,
		/// lParam is a window handle or a pointer to a RECT. Also answers WM_WINDOWPOSCHANGING.
		/// Unknown codes and all other messages return 0.
		/// </summary>
		internal int HandleMessage(int uMsg, IntPtr wParam, IntPtr lParam)
		{
			if (uMsg == (int)SubclassMessages.msgNegotiateWindowPane)
			{
				switch ((AppNegotiateFunctionCode)(int)wParam)
				{
					case AppNegotiateFunctionCode.AddCustomWindowToTop:
						return DoAddCustomWindowToTop(lParam);
					case AppNegotiateFunctionCode.ReplacePrevWindow:
						return DoReplacePrevWindow(lParam);
					case AppNegotiateFunctionCode.ReplaceNextWindow:
						return DoReplaceNextWindow(lParam);
					case AppNegotiateFunctionCode.GetReservedRect:
						return DoGetReservedRect(lParam);
					case AppNegotiateFunctionCode.PlaceWindowAdjacentToRect:
						return DoPlaceWindowAdjacentToRect(lParam);
					case AppNegotiateFunctionCode.RecalcPaneLayout:
						return DoRecalcPaneLayout();
					case AppNegotiateFunctionCode.GetFullClientArea:
						return DoGetFullClientArea(lParam);
				}
			}
			else if (uMsg == (int)WindowsAPI.MessageID.WM_WINDOWPOSCHANGING)
			{
				return DoWindowPosChanging(lParam);
			}
			return 0;
		}

		/// <summary>
		/// Accepts a pane asking to sit on top only when this one has no previous link yet. The
		/// reply is this pane's handle, which the caller stores as its next link. A reply of 0
		/// means refused, and Connect then tries the next sibling.
		/// </summary>
		internal int DoAddCustomWindowToTop(IntPtr AHandle)
		{
			int Result = 0;
			if (fPrevHandle == IntPtr.Zero)
			{
				fPrevHandle = AHandle;
				Result = (int)fContainerPane.ObdelixHandle;
				fConnected = true;
			}
			return Result;
		}

		internal int DoReplacePrevWindow(IntPtr AHandle)
		{
			// A new previous neighbour is asked for its full client area through a temporary
			// unmanaged buffer. The buffer is copied into fFullClientAreaRect and the app window's
			// MainPos and then freed. A zero handle only clears the link, which makes this pane
			// the head.
			if (AHandle != IntPtr.Zero)
			{
				IntPtr lPvoid = Marshal.AllocHGlobal(Marshal.SizeOf(fFullClientAreaRect));
				SubclassMessages.msgNegotiateWindowPane.SendMessage(AHandle, (IntPtr)(int)AppNegotiateFunctionCode.GetFullClientArea, lPvoid);
				fFullClientAreaRect = (WindowsAPI.RECT)Marshal.PtrToStructure(lPvoid, typeof(WindowsAPI.RECT));
				Marshal.FreeHGlobal(lPvoid);

				if (fAppWindow != null)
				{
					WindowsAPI.RectToWindowPos(fFullClientAreaRect, ref fAppWindow.MainPos);
				}
			}
			fPrevHandle = AHandle;
			return 0;
		}

		internal int DoReplaceNextWindow(IntPtr AHandle)
		{
			fNextHandle = AHandle;
			return 0;
		}

		/// <summary>
		/// Adds this pane's margin to the RECT at lParam, which holds the margins already reserved
		/// on each side. The next pane is asked first, so its margins are already in the RECT. If
		/// the next pane does not answer 1, this returns 0 and leaves the RECT alone. It returns 1
		/// even when there is no container pane.
		/// </summary>
		internal int DoGetReservedRect(IntPtr lParam)
		{
			if (fNextHandle != IntPtr.Zero)
			{
				if (SubclassMessages.msgNegotiateWindowPane.SendMessage(fNextHandle, (IntPtr)(int)AppNegotiateFunctionCode.GetReservedRect, lParam) != (IntPtr) 1) return 0;
			}

			WindowsAPI.RECT lrParam = (WindowsAPI.RECT)Marshal.PtrToStructure(lParam, typeof(WindowsAPI.RECT));
			if (fContainerPane != null)
			{
				Size PaneSize = new Size(0, 0);
				fContainerPane.GetRequiredSize(ref PaneSize);
				fRequiredSize = PaneSize;
				WindowsAPI.WINDOWPOS RefreshPos = new WindowsAPI.WINDOWPOS();
				Utils.GetRefreshPos(fAppWindow.Handle, ref RefreshPos);

				// Clamps the pane to the space still free in the refresh position. For Left, the
				// free width is cx minus the Right margin: with cx 800, a Right margin of 100 and
				// a required width of 750, the width becomes 700.
				switch (fContainerPane.FormLayout)
				{
					case OBDELIXWindowLayout.Left:
						if (PaneSize.Width > (RefreshPos.cx - lrParam.Right)) PaneSize.Width = (RefreshPos.cx - lrParam.Right);
						break;
					case OBDELIXWindowLayout.Right:
						if (PaneSize.Width > (RefreshPos.cx - lrParam.Left)) PaneSize.Width = (RefreshPos.cx - lrParam.Left);
						break;
					case OBDELIXWindowLayout.Top:
						if (PaneSize.Height > (RefreshPos.cy - (lrParam.Top + lrParam.Bottom))) PaneSize.Height = (RefreshPos.cy - (lrParam.Top + lrParam.Bottom));
						break;
					case OBDELIXWindowLayout.Bottom:
						if (PaneSize.Height > (RefreshPos.cy - (lrParam.Top + lrParam.Bottom))) PaneSize.Height = (RefreshPos.cy - (lrParam.Top + lrParam.Bottom));
						break;
				}

				// When the pane is not in its hidden state, a size under 30 on either axis
				// reserves nothing on that axis; a width of 20 becomes 0.
				if (!fContainerPane.IsHiddenState())
				{
					if (PaneSize.Width < 30) PaneSize.Width = 0;
					if (PaneSize.Height < 30) PaneSize.Height = 0;
				}
				fRequiredSize = PaneSize;
				// The chosen size grows the margin on the pane's own side. Client adds both width
				// and height, to Left and Top.
				switch (fContainerPane.FormLayout)
				{
					case OBDELIXWindowLayout.Left:
						lrParam.Left += PaneSize.Width;
						break;
					case OBDELIXWindowLayout.Top:
						lrParam.Top += PaneSize.Height;
						break;
					case OBDELIXWindowLayout.Right:
						lrParam.Right += PaneSize.Width;
						break;
					case OBDELIXWindowLayout.Bottom:
						lrParam.Bottom += PaneSize.Height;
						break;
					case OBDELIXWindowLayout.Client:
						lrParam.Left += PaneSize.Width;
						lrParam.Top += PaneSize.Height;
						break;
				}
				// Writes the enlarged margins back so the previous pane, or the head, reads them
				// after SendMessage returns.
				Marshal.StructureToPtr(lrParam, lParam, false);
			}
			return 1;
		}
		/// <summary>
		/// Takes the RECT of the area already placed and puts this pane just outside it on its
		/// layout side, using fRequiredSize. It then widens the RECT by that size and passes it to
		/// the next pane, so each pane sits outside the one before. For Left, with a RECT Left of
		/// 200 and a width of 150, the pane goes to x 50 with cx 150, and the RECT Left becomes 50.
		/// </summary>
		internal int DoPlaceWindowAdjacentToRect(IntPtr lParam)
		{
			WindowsAPI.RECT lrParam = (WindowsAPI.RECT)Marshal.PtrToStructure(lParam, typeof(WindowsAPI.RECT));
			if (fContainerPane != null)
			{
				Size PaneSize = fRequiredSize;
				WindowsAPI.WINDOWPOS ScreenPos = fContainerPane.ScreenPos;
				// Starts from the pane's current position and replaces only the fields the layout
				// sets. The flags keep the Z order and activation unchanged.
				ScreenPos.flags = SWP_NOZORDER | SWP_NOACTIVATE;
				switch (fContainerPane.FormLayout)
				{
					case OBDELIXWindowLayout.Left:
						ScreenPos.x = lrParam.Left - PaneSize.Width;
						ScreenPos.y = lrParam.Top;
						ScreenPos.cx = PaneSize.Width;
						ScreenPos.cy = lrParam.Bottom - lrParam.Top;
						lrParam.Left -= PaneSize.Width;
						break;
					case OBDELIXWindowLayout.Top:
						ScreenPos.x = lrParam.Left;
						ScreenPos.y = lrParam.Top - PaneSize.Height;
						ScreenPos.cx = lrParam.Right - lrParam.Left;
						ScreenPos.cy = PaneSize.Height;
						lrParam.Top -= PaneSize.Height;
						break;
					case OBDELIXWindowLayout.Right:
						// Left plus width is the RECT's Right edge, so the pane starts where the
						// area ends.
						ScreenPos.x = lrParam.Left + (lrParam.Right - lrParam.Left);
						ScreenPos.y = lrParam.Top;
						ScreenPos.cx = PaneSize.Width;
						ScreenPos.cy = lrParam.Bottom - lrParam.Top;
						lrParam.Right += PaneSize.Width;
						break;
					case OBDELIXWindowLayout.Bottom:
						ScreenPos.x = lrParam.Left;
						ScreenPos.y = lrParam.Bottom;
						ScreenPos.cx = lrParam.Right - lrParam.Left;
						ScreenPos.cy = PaneSize.Height;
						lrParam.Bottom += PaneSize.Height;
						break;
					// Client only moves the RECT and leaves the pane's position as it was.
					case OBDELIXWindowLayout.Client:
						lrParam.Left -= PaneSize.Width;
						lrParam.Top -= PaneSize.Height;
						break;
				}
				fContainerPane.ScreenPos = ScreenPos;
				fContainerPane.DoResize();
				Marshal.StructureToPtr(lrParam, lParam, false);
			}
			// The next pane is told to place itself even when there is no container pane, in which
			// case the RECT is passed on unchanged.
			if (fNextHandle != IntPtr.Zero)
				SubclassMessages.msgNegotiateWindowPane.SendMessage(fNextHandle, (IntPtr)(int)AppNegotiateFunctionCode.PlaceWindowAdjacentToRect, lParam);
			//
			return 0;
		}
		/// <summary>
		/// Copies the stored full client area into the caller's RECT; a zero pointer is ignored.
		/// </summary>
		internal int DoGetFullClientArea(IntPtr lParam)
		{
			if (lParam != IntPtr.Zero) Marshal.StructureToPtr(fFullClientAreaRect, lParam, false);
			return 0;
		}
		/// <summary>
		/// Acts only at the chain head. When the application window is being resized, it takes the
		/// reserved margins off the proposed position so the app window shrinks into the space the
		/// panes leave, then places the panes around it. Always returns 1.
		/// </summary>
		internal int DoWindowPosChanging(IntPtr lParam)
		{
			if (fPrevHandle == IntPtr.Zero)
			{
				WindowsAPI.WINDOWPOS lrParam = (WindowsAPI.WINDOWPOS)Marshal.PtrToStructure(lParam, typeof(WindowsAPI.WINDOWPOS));
				WindowsAPI.RECT ScreenRect;
				if ((lrParam.flags & SWP_NOSIZE) == 0)
				{
					// When only the size changes, the proposed x and y are filled from the
					// window's current rectangle relative to its parent's window rectangle.
					if ((lrParam.flags & SWP_NOMOVE) != 0)
					{
						WindowsAPI.GetWindowRect(lrParam.hwnd, out ScreenRect);
						WindowsAPI.RECT ParentScreenRect;
						WindowsAPI.GetWindowRect(WindowsAPI.GetParent(lrParam.hwnd), out ParentScreenRect);
						WindowsAPI.OffsetRect(ref ScreenRect, -ParentScreenRect.Left, -ParentScreenRect.Top);
						lrParam.x = ScreenRect.Left;
						lrParam.y = ScreenRect.Top;
					}
					// Skipped while fSizing is set, so no re-entry happens while the chain is
					// queried and the panes are placed.
					if (fSizing == false)
					{
						if (fAppWindow != null) fAppWindow.MainPos = lrParam;
						fSizing = true;
						WindowsAPI.RECT ReservedRect;
						WindowsAPI.SetRectEmpty(out ReservedRect);
						IntPtr ReservedRectPtr = Marshal.AllocHGlobal(Marshal.SizeOf(ReservedRect));
						Marshal.StructureToPtr(ReservedRect, ReservedRectPtr, false);
						// The reservation starts from an empty RECT and goes through this pane's
						// handle, so every pane down the chain adds its margin.
						if (SubclassMessages.msgNegotiateWindowPane.SendMessage(fPaneHandle, (IntPtr)(int)AppNegotiateFunctionCode.GetReservedRect, ReservedRectPtr) == (IntPtr)1)
						{
							ReservedRect = (WindowsAPI.RECT)Marshal.PtrToStructure(ReservedRectPtr, typeof(WindowsAPI.RECT));
							WindowsAPI.RECT OldAppClientRect;
							WindowsAPI.SetRectEmpty(out OldAppClientRect);
							WindowsAPI.WindowPosToRect(lrParam, ref OldAppClientRect);
							// A proposed area equal to the last preview area is not shrunk again.
							// Otherwise the margins come off each side: an 800x600 area at 0,0
							// with a Left margin of 200 becomes x 200, cx 600, and the unshrunk
							// area is kept as the full client area.
							if (! WindowsAPI.EqualRect(ref fPreviewAreaRect, ref OldAppClientRect))
							{
								lrParam.x = lrParam.x + ReservedRect.Left;
								lrParam.y = lrParam.y + ReservedRect.Top;
								lrParam.cx = lrParam.cx - (ReservedRect.Left + ReservedRect.Right);
								lrParam.cy = lrParam.cy - (ReservedRect.Top + ReservedRect.Bottom);
								WindowsAPI.WindowPosToRect(lrParam, ref fPreviewAreaRect);
								fFullClientAreaRect = OldAppClientRect;
							}
							ScreenRect = fPreviewAreaRect;
							IntPtr PreviewRectPtr = Marshal.AllocHGlobal(Marshal.SizeOf(ScreenRect));
							Marshal.StructureToPtr(ScreenRect, PreviewRectPtr, false);
							SubclassMessages.msgNegotiateWindowPane.SendMessage(fPaneHandle, (IntPtr)(int)AppNegotiateFunctionCode.PlaceWindowAdjacentToRect, PreviewRectPtr);
							Marshal.FreeHGlobal(PreviewRectPtr);
						}
						Marshal.FreeHGlobal(ReservedRectPtr);
						// The adjusted position is written back into the message data, which is
						// what the window then uses.
						Marshal.StructureToPtr(lrParam, lParam, false);
						fSizing = false;
					}
				}
			}
			return 1;
		}

		internal int DoRecalcPaneLayout()
		{
			RecalcPreviewPaneLayout();
			return 0;
		}

		/// <summary>
		/// A non-head controller forwards the request to its previous pane until it reaches the
		/// head, which does the work. A connected head measures the margins, shrinks the app window
		/// and places the panes. A head that is not connected gives the app window its full client
		/// area back.
		/// </summary>
		internal void RecalcPreviewPaneLayout()
		{
			if (fPrevHandle != IntPtr.Zero)
				SubclassMessages.msgNegotiateWindowPane.SendMessage(fPrevHandle, (IntPtr)(int)AppNegotiateFunctionCode.RecalcPaneLayout, IntPtr.Zero);
			else
			{
				if (fSizing) return;

				if (fConnected)
				{
					WindowsAPI.RECT NullRect;
					WindowsAPI.SetRectEmpty(out NullRect);
					IntPtr lPvoid = Marshal.AllocHGlobal(Marshal.SizeOf(NullRect));
					Marshal.StructureToPtr(NullRect, lPvoid, false);
					if (SubclassMessages.msgNegotiateWindowPane.SendMessage(this.fPaneHandle, (IntPtr)(int)AppNegotiateFunctionCode.GetReservedRect, lPvoid) == (IntPtr) 1)
					{
						NullRect = (WindowsAPI.RECT)Marshal.PtrToStructure(lPvoid, typeof(WindowsAPI.RECT));
						WindowsAPI.RECT ScreenRect;
						// With no stored full area yet, it is measured from the app window's
						// rectangle, offset by its parent's rectangle.
						if (WindowsAPI.IsRectEmpty(ref this.fFullClientAreaRect))
						{
							WindowsAPI.GetWindowRect(WindowsAPI.GetParent(fAppHandle), out ScreenRect);
							WindowsAPI.GetWindowRect(fAppHandle, out this.fFullClientAreaRect);
							WindowsAPI.OffsetRect(ref this.fFullClientAreaRect, -ScreenRect.Left, -ScreenRect.Top);
						}
						// For example, a full area of 0,0,800,600 and a Top margin of 50 gives
						// 0,50,800,600, so the app window is set to 800x550.
						ScreenRect = this.fFullClientAreaRect;
						ScreenRect.Left = ScreenRect.Left + NullRect.Left;
						ScreenRect.Top = ScreenRect.Top + NullRect.Top;
						ScreenRect.Right = ScreenRect.Right - NullRect.Right;
						ScreenRect.Bottom = ScreenRect.Bottom - NullRect.Bottom;
						// Set before the move so that DoWindowPosChanging, if reached during the
						// move, does not adjust the position a second time.
						fSizing = true;
						WindowsAPI.SetWindowPosAndRestoreStyle(fAppHandle, IntPtr.Zero, ScreenRect.Left, ScreenRect.Top, ScreenRect.Right - ScreenRect.Left, ScreenRect.Bottom - ScreenRect.Top, SWP_NOZORDER | SWP_NOACTIVATE);
						IntPtr hWndParent = WindowsAPI.GetParent(fAppHandle);
						// Repaints the parent's parent, but only when the parent is visible.
						if (WindowsAPI.IsWindowVisible(hWndParent)) WindowsAPI.Invalidate(WindowsAPI.GetParent(hWndParent));
						this.fPreviewAreaRect = ScreenRect;
						IntPtr lPvoid_2 = Marshal.AllocHGlobal(Marshal.SizeOf(ScreenRect));
						Marshal.StructureToPtr(ScreenRect, lPvoid_2, false);
						SubclassMessages.msgNegotiateWindowPane.SendMessage(this.fPaneHandle, (IntPtr)(int)AppNegotiateFunctionCode.PlaceWindowAdjacentToRect, lPvoid_2);
						Marshal.FreeHGlobal(lPvoid_2);
						fSizing = false;
					}
					Marshal.FreeHGlobal(lPvoid);
				}
				else
				{
					WindowsAPI.RECT ScreenRect = fFullClientAreaRect;
					WindowsAPI.SetWindowPosAndRestoreStyle(fAppHandle, IntPtr.Zero, ScreenRect.Left, ScreenRect.Top, ScreenRect.Right - ScreenRect.Left, ScreenRect.Bottom - ScreenRect.Top, SWP_NOZORDER | SWP_NOACTIVATE);
					this.fPreviewAreaRect = ScreenRect;
				}
			}
		}

		/// <summary>
		/// True for a connected chain head, the controller that drives layout.
		/// </summary>
		internal bool Active
		{
			get { return(fPrevHandle == IntPtr.Zero && fConnected); }
		}

		/// <summary>
		/// Hands this controller's chain state to another window, or takes such state over. With a
		/// swap handle, the rectangles and links are packed into an AppWindowControllerParam, sent
		/// with msgSwapController, and cleared here. With a zero swap handle, state is read from
		/// lParam when one is given (otherwise TmpRec stays zeroed), and wParam picks how the
		/// neighbours are relinked.
		/// </summary>
		internal void SwapController(IntPtr swapHandle, IntPtr wParam, IntPtr lParam)
		{
			AppWindowControllerParam TmpRec = new AppWindowControllerParam();
			if (swapHandle != IntPtr.Zero)
			{//this mean that this pane will hidden or deleted
				TmpRec.FullClientAreaRect = fFullClientAreaRect;
				TmpRec.PreviewAreaRect = fPreviewAreaRect;
				TmpRec.PrevHandle = fPrevHandle;
				TmpRec.NextHandle = fNextHandle;
				fPrevHandle = IntPtr.Zero;
				fNextHandle = IntPtr.Zero;
				fConnected = false;
				// The buffer is freed right after SendMessage returns, so the receiver must copy
				// it during the call.
				IntPtr lPvoid = Marshal.AllocHGlobal(Marshal.SizeOf(TmpRec));
				Marshal.StructureToPtr(TmpRec, lPvoid, false);
				SubclassMessages.msgSwapController.SendMessage(swapHandle, wParam, lPvoid);
				Marshal.FreeHGlobal(lPvoid);
			}
			else
			{
				if (lParam != IntPtr.Zero)
				{
					TmpRec = (AppWindowControllerParam)Marshal.PtrToStructure(lParam, typeof(AppWindowControllerParam));
					fFullClientAreaRect = TmpRec.FullClientAreaRect;
					fPreviewAreaRect = TmpRec.PreviewAreaRect;
					fPrevHandle = TmpRec.PrevHandle;
					fNextHandle = TmpRec.NextHandle;
					fConnected = true;
					if (fAppWindow != null)
					{
						fAppHandle = fAppWindow.Handle;
					}
					if (fContainerPane != null)
					{
						fPaneHandle = fContainerPane.ObdelixHandle;
					}
				}
				if (wParam == IntPtr.Zero)
				{//this mean that this pane will showed
					if (fPrevHandle != IntPtr.Zero) SubclassMessages.msgNegotiateWindowPane.SendMessage(fPrevHandle, (IntPtr)(int)AppNegotiateFunctionCode.ReplaceNextWindow, fPaneHandle);
					if (fNextHandle != IntPtr.Zero) SubclassMessages.msgNegotiateWindowPane.SendMessage(fNextHandle, (IntPtr)(int)AppNegotiateFunctionCode.ReplacePrevWindow, fPaneHandle);
				}
				else if (wParam == (IntPtr)1)
				{//this mean that next pane will hidden or deleted and better Connect again
					// The passed previous pane gets the passed next as its next link, and the
					// passed next gets this pane as its previous link; this pane then becomes the
					// head.
					if (TmpRec.PrevHandle != IntPtr.Zero)
						SubclassMessages.msgNegotiateWindowPane.SendMessage(TmpRec.PrevHandle, (IntPtr)(int)AppNegotiateFunctionCode.ReplaceNextWindow, TmpRec.NextHandle);
					if (TmpRec.NextHandle != IntPtr.Zero) SubclassMessages.msgNegotiateWindowPane.SendMessage(TmpRec.NextHandle, (IntPtr)(int)AppNegotiateFunctionCode.ReplacePrevWindow, fPaneHandle);
					fPrevHandle = IntPtr.Zero;
					// With no next link, this pane registers on top of the passed previous pane
					// and, if accepted, copies that pane's full client area.
					if (fNextHandle == IntPtr.Zero)
					{
						fNextHandle = SubclassMessages.msgNegotiateWindowPane.SendMessage(TmpRec.PrevHandle, (IntPtr)(int)AppNegotiateFunctionCode.AddCustomWindowToTop, fPaneHandle);
						if (fNextHandle != IntPtr.Zero)
						{
							IntPtr lPvoid = Marshal.AllocHGlobal(Marshal.SizeOf(fFullClientAreaRect));
							SubclassMessages.msgNegotiateWindowPane.SendMessage(fNextHandle, (IntPtr)(int)AppNegotiateFunctionCode.GetFullClientArea, lPvoid);
							fFullClientAreaRect = (WindowsAPI.RECT)Marshal.PtrToStructure(lPvoid, typeof(WindowsAPI.RECT));
							Marshal.FreeHGlobal(lPvoid);
							if (fAppWindow != null)
							{
								WindowsAPI.RectToWindowPos(fFullClientAreaRect, ref fAppWindow.MainPos);
							}
							fConnected = true;
						}
					}
				}
			}
		}

		/// <summary>
		/// Clears both links, then offers this pane to each sibling of the app window in Z order,
		/// skipping its own pane, until one accepts with a non-zero handle. Returns true only when
		/// a next link was found, though fConnected is set even when none accepts.
		/// </summary>
		internal bool Connect()
		{
			bool Result = false;
			fNextHandle = IntPtr.Zero;
			fPrevHandle = IntPtr.Zero;
			if (fContainerPane != null && fAppWindow != null)
			{
				fAppHandle = fAppWindow.Handle;
				fPaneHandle = fContainerPane.ObdelixHandle;
				fConnected = true;

				if (fAppHandle != IntPtr.Zero)
				{
					IntPtr hWndParent = WindowsAPI.GetParent(fAppHandle);
					// GW_CHILD followed by GW_HWNDNEXT walks the parent's children; a zero handle
					// ends the walk.
					for (IntPtr hWnd = WindowsAPI.GetWindow(hWndParent, WindowsAPI.GW_CHILD); (int)hWnd > 0; hWnd = WindowsAPI.GetWindow(hWnd, WindowsAPI.GW_HWNDNEXT))
					{
						if (hWnd != fPaneHandle)
						{
							fNextHandle = SubclassMessages.msgNegotiateWindowPane.SendMessage(hWnd, (IntPtr)(int)AppNegotiateFunctionCode.AddCustomWindowToTop, fPaneHandle);
							if (fNextHandle != IntPtr.Zero)
							{
								break;
							}
						}
					}
				}
				if (fNextHandle != IntPtr.Zero)
				{
					IntPtr lPvoid = Marshal.AllocHGlobal(Marshal.SizeOf(fFullClientAreaRect));
					SubclassMessages.msgNegotiateWindowPane.SendMessage(fNextHandle, (IntPtr)(int)AppNegotiateFunctionCode.GetFullClientArea, lPvoid); 
					fFullClientAreaRect = (WindowsAPI.RECT)Marshal.PtrToStructure(lPvoid, typeof(WindowsAPI.RECT));
					Marshal.FreeHGlobal(lPvoid);
					if (fAppWindow != null)
					{
						WindowsAPI.RectToWindowPos(fFullClientAreaRect, ref fAppWindow.MainPos);
					}
					Result = true;
				}
			}
			return Result;
		}

		/// <summary>
		/// Joins the previous and next panes to each other, then recalculates while the old links
		/// still exist. A non-head therefore forwards the request, and a head restores the full
		/// client area. The links and the full area are cleared afterwards, and it always returns
		/// true.
		/// </summary>
		internal bool Disconnect()
		{
			fConnected = false;
			if (fPrevHandle != IntPtr.Zero)
			{
				SubclassMessages.msgNegotiateWindowPane.SendMessage(fPrevHandle, (IntPtr)(int)AppNegotiateFunctionCode.ReplaceNextWindow, fNextHandle);
			}
			if (fNextHandle != IntPtr.Zero)
			{
				SubclassMessages.msgNegotiateWindowPane.SendMessage(fNextHandle, (IntPtr)(int)AppNegotiateFunctionCode.ReplacePrevWindow, fPrevHandle);
			}
			RecalcPreviewPaneLayout();
			fAppHandle = IntPtr.Zero;
			fPrevHandle = IntPtr.Zero;
			fNextHandle = IntPtr.Zero;
			WindowsAPI.SetRectEmpty(out this.fFullClientAreaRect);
			return true;
		}
	}
	#endregion

}
