/*
 * Tracks a splitter drag on a docked pane and either draws a moving splitter preview or resizes
 * the pane live, depending on the pane's split motion. DoMouseDown records the press point and the
 * splitter rectangle shifted into the app window's parent coordinates. DoMouseMove turns the
 * cursor into an offset from that press point, checks it with VerifyConstraints, then draws or
 * applies it. DoMouseUp ends the move. The handlers share fMouseDown, fSplitMove, fDownPos,
 * fMoveRect and oldPos, so DoMouseDown must run first for later moves to act.
 */
#region usings

using System;
using System.Drawing;
using System.Windows.Forms;
using System.Runtime.InteropServices;

#endregion

namespace ObroVik.Extensions
{
	#region ObdelixSplitterRuler

	/// <summary>
	/// ObdelixSplitterRuler handles mouse events to resize the docking window with the splitter
	/// </summary>
	internal class ObdelixSplitterRuler
	{
		private ObdelixContainerPane fOwner = null;

		private Rectangle fBounds = new Rectangle(0, 0, 0, 0);

		/// <summary>
		/// Read from the owner in the constructor; dragging resizes live through SetSplitterMove,
		/// any other value draws a preview through DrawMoveSplitter.
		/// </summary>
		private ObdelixSplitMotion fSplitMotion = ObdelixSplitMotion.traverse;
		/// <summary>
		/// Last offset drawn, passed to DrawMoveSplitter again before the new offset is drawn.
		/// </summary>
		private Point oldPos;
		private Rectangle fClipRect;
		private Rectangle fMoveRect;
		private bool fMouseDown;
		private bool fSplitMove;
		private bool fSplitterDragging;
		private Point fDownPos;
		

		#region Constructor

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="AOwner">ContainerPane object</param>
		/// <param name="ASplitBounds">Splitter bounds</param>
		public ObdelixSplitterRuler(ObdelixContainerPane AOwner, Rectangle ASplitBounds)
		{
			this.fOwner = AOwner;
			this.fBounds = ASplitBounds;
			this.fSplitMotion = this.fOwner.GetSplitMotion();
		}
		#endregion Constructor

		#region Internal Method

		/// <summary>
		/// Dispose
		/// </summary>
		public void Dispose()
		{
		}

		/// <summary>
		/// Check if movement can be applied
		/// </summary>
		/// <param name="ASplitPos">Splitter position</param>
		/// <returns>boolean</returns>
		internal bool VerifyConstraints(Point ASplitPos)
		{
			// The owner's control is checked first; the window bounds check runs only if it
			// passed.
			bool result = true;
			if (this.fOwner.ObdelixControl != null)
				result = this.fOwner.ObdelixControl.VerifyConstraints(ASplitPos);

			if (result && this.fOwner.AppWindow != null)
		    {	
				IntPtr parent = this.fOwner.AppWindow.Handle;
				// Buffer for a handle returned by the message; parent changes to that handle only
				// when the reply equals msgResult, otherwise the app window handle is kept.
				IntPtr parPtr = Marshal.AllocHGlobal(IntPtr.Size);
				try 
				{											
					if ((int)SubclassMessages.msgExistsLayout.SendMessage(parent, (IntPtr)(int)OBDELIXWindowLayout.Client, parPtr) == OBDELIXWindowMessage.msgResult)
						parent = Marshal.ReadIntPtr(parPtr); 
				}
				finally 
				{
					Marshal.FreeHGlobal(parPtr); 
				}
				WindowsAPI.RECT Panerect;
				WindowsAPI.GetWindowRect(parent, out Panerect);
				WindowsAPI.RECT Newrect;
				WindowsAPI.GetWindowRect(this.fOwner.Handle, out Newrect);
                WindowsAPI.RECT Parentrect;
                WindowsAPI.GetWindowRect(this.fOwner.AppWindow.Parent, out Parentrect);
                // Both rectangles become relative to the app window's parent so they match the
                // offset point built below.
                WindowsAPI.OffsetRect(ref Panerect, -Parentrect.Left, -Parentrect.Top);
                WindowsAPI.OffsetRect(ref Newrect, -Parentrect.Left, -Parentrect.Top);
				WindowsAPI.WINDOWPOS wPos = this.fOwner.ScreenPos;
				switch (this.fOwner.FormLayout) 
				{
					// Left layout: widen the left edge by the pane width, keep the vertical span
					// of the pane itself, then shrink 10 on each side. Example: left 100, right
					// 500, cx 200 gives -100..500, then -90..490.
					case OBDELIXWindowLayout.Left:
						Panerect.Left = Panerect.Left - wPos.cx;
						Panerect.Top = Newrect.Top;
						Panerect.Bottom = Newrect.Bottom;
						WindowsAPI.InflateRect(ref Panerect, -10, 0);
						break;
					case OBDELIXWindowLayout.Right:	
						Panerect.Right = Panerect.Right + wPos.cx;
						Panerect.Top = Newrect.Top;
						Panerect.Bottom = Newrect.Bottom;
						WindowsAPI.InflateRect(ref Panerect, -10, 0);
						break;
					case OBDELIXWindowLayout.Top:
						Panerect.Top = Panerect.Top - wPos.cy;
						// With a header shown, the top edge moves down by HeaderHeight minus 10.
						if (this.fOwner.IsHeaderVisible())
							Panerect.Top = Panerect.Top + (this.fOwner.HeaderHeight - 10);
						WindowsAPI.InflateRect(ref Panerect, 0, -10);
						break;
					case OBDELIXWindowLayout.Bottom:
						Panerect.Bottom = Panerect.Bottom + wPos.cy;
						if (this.fOwner.IsHeaderVisible())
							Panerect.Bottom = Panerect.Bottom - (this.fOwner.HeaderHeight - 10);
						WindowsAPI.InflateRect(ref Panerect, 0, -10);
						break;
				}
				// The tested point is the split offset plus the press point plus the pane's
				// top-left corner, all in parent-relative coordinates.
				result = WindowsAPI.PtInRect(ref Panerect, 
					WindowsAPI.GetApiPoint(ASplitPos.X + this.fDownPos.X + Newrect.Left, 
					ASplitPos.Y + this.fDownPos.Y + Newrect.Top)
					);
			}
				

			return result;
		}

		/// <summary>
		/// DoMouseDown
		/// </summary>
		/// <param name="Param">Message parameter</param>
		/// <param name="mousePt">cursor position</param>
		internal void DoMouseDown(int Param, Point mousePt)
		{
            oldPos = new Point(0, 0);
			// A press is ignored while the pane is minimized or while EnableSplitterResize returns
			// true.
			if (!this.fOwner.IsMinimizedState() && !this.fOwner.EnableSplitterResize()) 
			{
				this.fMouseDown = true;
				this.fDownPos = mousePt;
				this.fClipRect = this.fOwner.GetClipRect();
				this.fMoveRect = this.fBounds;
				WindowsAPI.RECT rect, rect2;				

                WindowsAPI.GetWindowRect(this.fOwner.AppWindow.Parent, out rect2);
                WindowsAPI.GetWindowRect(this.fOwner.ObdelixHandle, out rect);
				
				// Shifts the splitter bounds by the pane's position relative to the app window's
				// parent.
				fMoveRect.X += rect.Left - rect2.Left;
				fMoveRect.Y += rect.Top - rect2.Top;
				this.fSplitMove = true;				
				// With oldPos reset to 0,0 above, this draws the preview at the start position.
				if (!(this.fSplitMotion == ObdelixSplitMotion.dragging))
					this.fOwner.DrawMoveSplitter(this.oldPos, this.fMoveRect, false);

			}
		}

		/// <summary>
		/// DoMouseMove
		/// </summary>
		/// <param name="Param">Message parameter, 1 while the button is held</param>
		/// <param name="mousePt">cursor position</param>
		internal void DoMouseMove(int Param, Point mousePt)
		{
			if (Param == 1 && this.fMouseDown && this.fSplitMove) 
			{
				// Example: press at (40,5) and cursor at (70,5) give offset (30,0).
				Point ASplitPos = new Point(mousePt.X - this.fDownPos.X, mousePt.Y - this.fDownPos.Y);
				if (this.VerifyConstraints(ASplitPos)) 
				{
					if (!(this.fSplitMotion == ObdelixSplitMotion.dragging)) 
					{
						this.fOwner.DrawMoveSplitter(this.oldPos, this.fMoveRect, false);
						this.fOwner.DrawMoveSplitter(ASplitPos, this.fMoveRect, false);
						this.oldPos = ASplitPos;	
					}
					else 
					{
						// Flag stops a nested move from applying again while the refresh runs; the
						// offset is applied, refreshed, then reset to 0,0.
						if (!this.fSplitterDragging) 
						{
							this.fSplitterDragging = true;							
							this.fOwner.SetSplitterMove(ASplitPos.X, ASplitPos.Y);
							this.fOwner.SyncObdelixRefresh();
							this.fOwner.SetSplitterMove(0, 0);
							this.fSplitterDragging = false;						
						}
					}

				}
			}
		}

		/// <summary>
		/// DoMouseUp
		/// </summary>
		/// <param name="Param">Message parameter</param>
		/// <param name="mousePt">cursor position</param>
		internal void DoMouseUp(int Param, Point mousePt)
		{
			if (this.fSplitMove && !this.fOwner.EnableSplitterResize())
          {
				this.fMouseDown = false;
				if (!(this.fSplitMotion == ObdelixSplitMotion.dragging)) 
				{
					// Final draw at the last accepted offset with the last argument true, followed
					// by a refresh.
					this.fOwner.DrawMoveSplitter(this.oldPos, this.fMoveRect, true);
					fOwner.SyncObdelixRefresh();
				}
				this.fOwner.SetSplitterMove(0, 0);
			}
		}
		#endregion Internal Method
	}
	#endregion
}
