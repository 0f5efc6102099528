using System;
using System.Collections;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace ObroVik.Extensions
{
	/// <summary>
	/// Drag-and-drop of a region: a shadow of the pane follows the mouse, the drop place under the mouse
	/// (one of the drag items the dragged form gives) is marked by an ObdelixRegionDragPanel, and the drop
	/// moves the form there (msgSetDragForm).
	/// </summary>
	internal class ObdelixRegionDragContainer : ObdelixRegionShadowForm
	{
		private ObdelixContainerPane pane;
		private IntPtr dragHandle;
		private ArrayList dragItems = new ArrayList();
		private bool allowed = false;
		private ObdelixRegionDragPanel dragPanel;
		private ObdelixDragItemParams target;
		private bool hasTarget = false;

		internal ObdelixRegionDragContainer(ObdelixContainerPane pane, IntPtr dragHandle)
		{
			this.pane = pane;
			this.dragHandle = dragHandle;
			BackColor = SystemColors.ControlDark;
			Opacity = 0.5;
			TopMost = true;
			dragPanel = new ObdelixRegionDragPanel(this);
			// the dragged form answers with msgSetDragItems carrying its drag items
			WindowsAPI.SendMessage(dragHandle, (int)SubclassMessages.msgSetDragItems, ObdelixHandle, IntPtr.Zero);
		}

		protected override bool ShowWithoutActivation
		{
			get { return true; }
		}

		protected override void WndProc(ref Message m)
		{
			if (m.Msg == (int)SubclassMessages.msgSetDragItems)
			{
				ObdelixDragItemListHeader header = (ObdelixDragItemListHeader)Marshal.PtrToStructure(m.LParam, typeof(ObdelixDragItemListHeader));
				allowed = header.Allowed;
				int size = Marshal.SizeOf(typeof(ObdelixDragItemParams));
				for (int i = 0; i < header.Count; i++)
					dragItems.Add(Marshal.PtrToStructure((IntPtr)((long)header.ListItems + i * size), typeof(ObdelixDragItemParams)));
				m.Result = (IntPtr)WindowsAPI.SUCCESSCODE;
				return;
			}
			base.WndProc(ref m);
		}

		internal void MousePassing(Point offset)
		{
			if (!allowed)
				return;
			Rectangle shadow = pane.RectangleToScreen(pane.ClientRectangle);
			shadow.Offset(offset);
			Bounds = shadow;
			Visible = true;

			Point pt = Cursor.Position;
			hasTarget = false;
			foreach (ObdelixDragItemParams item in dragItems)
			{
				Rectangle place = GetDropPlace(item);
				if (place.Contains(pt))
				{
					target = item;
					hasTarget = true;
					dragPanel.SetPosition(place.X, place.Y, place.Width, place.Height);
					return;
				}
			}
			WindowsAPI.SetWindowPosAndRestoreStyle(dragPanel.ObdelixHandle, ObdelixHandle, 0, 0, 0, 0,
				(int)(ObdelixUnsafeNativeMethods.SWP.HIDEWINDOW | ObdelixUnsafeNativeMethods.SWP.NOACTIVATE | ObdelixUnsafeNativeMethods.SWP.NOMOVE));
		}

		internal void DoMouseSelect(object sender, EventArgs e)
		{
			if (hasTarget)
				WindowsAPI.SendMessage(dragHandle, (int)SubclassMessages.msgSetDragForm, (IntPtr)(int)target.ItemType, (IntPtr)(int)target.DragLayout);
		}

		/// <summary>The screen rectangle the region would take at the item's layout (empty if the form disables it).</summary>
		private Rectangle GetDropPlace(ObdelixDragItemParams item)
		{
			ObdelixDragLayoutParams lp = new ObdelixDragLayoutParams();
			lp.ItemType = item.ItemType;
			lp.Layout = (OBDELIXWindowLayout)(int)item.DragLayout;
			lp.AppHandle = item.ItemHandle;
			IntPtr ptr = Marshal.AllocHGlobal(Marshal.SizeOf(lp));
			try
			{
				Marshal.StructureToPtr(lp, ptr, false);
				WindowsAPI.SendMessage(dragHandle, (int)SubclassMessages.msgGetDragLaoyoutParams, IntPtr.Zero, ptr);
				lp = (ObdelixDragLayoutParams)Marshal.PtrToStructure(ptr, typeof(ObdelixDragLayoutParams));
			}
			finally
			{
				Marshal.FreeHGlobal(ptr);
			}
			if (lp.Disabled || item.Disabled)
				return Rectangle.Empty;

			WindowsAPI.RECT rect;
			WindowsAPI.GetWindowRect(item.ItemHandle, out rect);
			Rectangle place = WindowsAPI.GetNetRect(rect);
			switch (lp.Layout)
			{
				case OBDELIXWindowLayout.Left:
					place.Width = lp.LayoutSize;
					break;
				case OBDELIXWindowLayout.Right:
					place.X = place.Right - lp.LayoutSize;
					place.Width = lp.LayoutSize;
					break;
				case OBDELIXWindowLayout.Top:
					place.Height = lp.LayoutSize;
					break;
				case OBDELIXWindowLayout.Bottom:
					place.Y = place.Bottom - lp.LayoutSize;
					place.Height = lp.LayoutSize;
					break;
			}
			return place;
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
				dragPanel.Dispose();
			base.Dispose(disposing);
		}
	}
}
