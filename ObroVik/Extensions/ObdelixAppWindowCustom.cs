using System;

namespace ObroVik.Extensions
{
	internal delegate int ObdelixWindowProc(IntPtr hwnd, int uMsg, IntPtr wParam, IntPtr lParam);

	/// <summary>A host window subclassed by a managed window procedure (NewWindowProcDelegate, bound to WndProc).</summary>
	internal class ObdelixAppWindowCustom
	{
		internal IntPtr fHandle = IntPtr.Zero;
		internal IntPtr Parent = IntPtr.Zero;
		internal IntPtr OldWindowProc = IntPtr.Zero;
		internal IntPtr NewWindowProc = IntPtr.Zero;
		internal ObdelixWindowProc NewWindowProcDelegate;

		internal ObdelixAppWindowCustom()
		{
			NewWindowProcDelegate = new ObdelixWindowProc(WndProc);
		}

		public virtual void Dispose()
		{
			fHandle = IntPtr.Zero;
			Parent = IntPtr.Zero;
		}

		internal virtual IntPtr Handle
		{
			get { return fHandle; }
			set { fHandle = value; }
		}

		internal virtual int WndProc(IntPtr hwnd, int uMsg, IntPtr wParam, IntPtr lParam)
		{
			return (int)WindowsAPI.CallWindowProc(OldWindowProc, hwnd, uMsg, wParam, lParam);
		}
	}

	/// <summary>
	/// Subclasses a scroll bar of the host's view (Outlook 2010) and keeps it inside its parent's
	/// client area, which the task pane has narrowed.
	/// </summary>
	internal class ObdelixAppScrollWindow : ObdelixAppWindowCustom
	{
		public override void Dispose()
		{
			Handle = IntPtr.Zero;
			base.Dispose();
		}

		internal override IntPtr Handle
		{
			get { return fHandle; }
			set
			{
				if (fHandle != IntPtr.Zero)
					WindowsAPI.SetWindowLongCheckUnicode(fHandle, WindowsAPI.GWL_WNDPROC, OldWindowProc);
				fHandle = value;
				if (fHandle != IntPtr.Zero)
				{
					Parent = WindowsAPI.GetParent(fHandle);
					OldWindowProc = WindowsAPI.GetWindowLongCheckUnicode(fHandle, WindowsAPI.GWL_WNDPROC);
					WindowsAPI.SetWindowProcCheckUnicode(fHandle, WindowsAPI.GWL_WNDPROC, NewWindowProcDelegate);
				}
			}
		}

		internal override int WndProc(IntPtr hwnd, int uMsg, IntPtr wParam, IntPtr lParam)
		{
			if (uMsg == WindowsAPI.WM_WINDOWPOSCHANGING)
			{
				WindowsAPI.WINDOWPOS pos = ObdelixMarshal.PtrToWINDOWPOS(lParam);
				WindowsAPI.WINDOWINFO info;
				WindowsAPI.GetWindowInfo(Parent, out info);
				int width = info.rcClient.Right - info.rcClient.Left;
				int height = info.rcClient.Bottom - info.rcClient.Top;
				if (pos.x + pos.cx > width) pos.x = width - pos.cx;
				if (pos.y + pos.cy > height) pos.y = height - pos.cy;
				ObdelixMarshal.SaveToExistsPtr(pos, lParam);
			}
			return base.WndProc(hwnd, uMsg, wParam, lParam);
		}
	}
}
