using System;
using System.Drawing;

namespace ObroVik.Extensions
{
	/// <summary>
	/// Подсистема перехвата перерисовки региона Outlook-а
	/// </summary>
	internal class OBDELIXIntOlRegion
	{
		private OBDELIXIntOlExplorer		parent		=	null;
		private IntPtr					handle		=	IntPtr.Zero;

		/// <summary>
		/// Position and size given to UpdateParam; HandleBitBlt uses its x and y as the source
		/// origin of the copy.
		/// </summary>
		internal	WindowsAPI.WINDOWPOS	originalPos	=	new WindowsAPI.WINDOWPOS();
		
		internal OBDELIXIntOlRegion(OBDELIXIntOlExplorer AParent)
		{
			parent	=	AParent;
		}

		internal void Dispose()
		{
			Handle	=	IntPtr.Zero;
		}

		#region Проверка на совпадение региона для обработки

		internal bool IsUpdating(Rectangle URect)
		{
			Rectangle	lRect	=	new Rectangle(originalPos.x, originalPos.y, originalPos.cx, originalPos.cy);

			// The update rectangle must cover the stored one on the right, top and bottom, but its
			// left edge may lie up to 8 pixels inside. For example, a stored x of 100 accepts
			// URect.Left up to 108.
			return (
					URect.Left <= lRect.Left + 8 &&
					URect.Right >= lRect.Right &&
					URect.Top <= lRect.Top &&
					URect.Bottom >= lRect.Bottom
				);
		}

		#endregion

		#region обновление сторки параметров

		internal virtual void UpdateParam(WindowsAPI.WINDOWPOS ARegionPos, IntPtr AHandle)
		{
			originalPos	=	ARegionPos;
			Handle		=	AHandle;
		}

		#endregion

		#region Обработка BitBlt

		internal virtual bool HandleBitBlt(OBDELIXIntGraphics graphics, IntPtr SourceDC, ref IntPtr UpdateRgn)
		{
				bool						result				=	false;
				WindowsAPI.RECT				lRect				=	new WindowsAPI.RECT();
				WindowsAPI.RECT				lParentRect			=	new WindowsAPI.RECT();
				WindowsAPI.WINDOWINFO		pInfo				=	new WindowsAPI.WINDOWINFO();

			WindowsAPI.GetWindowRect(handle, out lRect);
			WindowsAPI.GetWindowInfo(parent.Handle, out pInfo);
			lParentRect	=	pInfo.rcWindow;
			WindowsAPI.RECT	lClientRect			=	pInfo.rcClient;
			// Makes the region's rectangle relative to the parent's window origin.
			WindowsAPI.OffsetRect(ref lRect,-lParentRect.Left, -lParentRect.Top);
			// iOffset is the width of the parent's left non-client border. For example, a window
			// left of 50 and a client left of 58 give 8, which is subtracted so the copy lands in
			// client coordinates.
			int				iOffset				=	lClientRect.Left - lParentRect.Left;

			// The current window procedure is called directly, with the buffer DC and the update
			// region as wParam and lParam. Drawing happens only on a SUCCESSCODE reply.
			IntPtr			lOldWindowProc		=	WindowsAPI.GetWindowLongCheckUnicode(handle, (int)OBDELIXWindowLongFlags.GWL_WNDPROC);

			if(WindowsAPI.CallWindowProc(lOldWindowProc, handle, (int)SubclassMessages.msgUpdateClipRegion, graphics.DC, UpdateRgn) == (IntPtr)WindowsAPI.SUCCESSCODE)
			{				
				result	=	true;
				// The buffer is first filled from SourceDC, at most once per ResetDC. The region's
				// original area is then copied over it at the window's current place.
				graphics.UpdateDC(SourceDC);
				WindowsAPI.BitBlt(graphics.DC, 
				                  lRect.Left-iOffset, 
				                  lRect.Top, 
				                  lRect.Right - lRect.Left, 
				                  lRect.Bottom - lRect.Top,
				                  SourceDC, 
				                  originalPos.x, 
				                  originalPos.y, 
				                  (int)TernaryRasterOperations.SRCCOPY); 
			}

			return result;
		}

		#endregion
		
		#region Свойства
		internal IntPtr Handle
		{
			get
			{
				return handle;
			}
			set
			{
				if (handle != value)
					handle	=	value;
			}
		}

		internal OBDELIXIntOlExplorer Parent
		{
			get
			{
				return parent;
			}
		}

		#endregion


	}

	/// <summary>
	/// Отработка окна для чтения почты Outlook
	/// </summary>
	internal class OBDELIXIntOLReadingPane : OBDELIXIntOlRegion
	{
		internal OBDELIXIntOLReadingPane( OBDELIXIntOlExplorer AParent): base(AParent)
		{
		}

		/// <summary>
		/// Makes the same clip-region request as the base class, but after refreshing the buffer it
		/// copies nothing more.
		/// </summary>
		internal override bool HandleBitBlt(OBDELIXIntGraphics graphics, IntPtr SourceDC, ref IntPtr UpdateRgn)
		{
			bool			result				=	false;
			IntPtr			lOldWindowProc		=	WindowsAPI.GetWindowLongCheckUnicode(Handle, (int)OBDELIXWindowLongFlags.GWL_WNDPROC);

			if(WindowsAPI.CallWindowProc(lOldWindowProc, Handle, (int)SubclassMessages.msgUpdateClipRegion, graphics.DC, UpdateRgn) == (IntPtr)WindowsAPI.SUCCESSCODE)
			{				
				result	=	true;
				graphics.UpdateDC(SourceDC);
			}

			return result;
		}
	}

	/// <summary>
	/// Отработка TodoBar-а
	/// </summary>
	internal class OBDELIXIntOlTodoBar : OBDELIXIntOlRegion
	{
		internal OBDELIXIntOlTodoBar( OBDELIXIntOlExplorer AParent): base(AParent)
		{
		}

		/// <summary>
		/// The new position and handle are kept only if the window's procedure answers msgExists
		/// with SUCCESSCODE. Otherwise the earlier values stay.
		/// </summary>
		internal override void UpdateParam(WindowsAPI.WINDOWPOS ARegionPos, IntPtr AHandle)
		{
			IntPtr lOldWindowProc = WindowsAPI.GetWindowLongCheckUnicode(AHandle, (int)OBDELIXWindowLongFlags.GWL_WNDPROC);
			if(WindowsAPI.CallWindowProc(lOldWindowProc, AHandle, (int)SubclassMessages.msgExists, IntPtr.Zero, IntPtr.Zero) == (IntPtr)WindowsAPI.SUCCESSCODE)
			{
				originalPos	=	ARegionPos;
				Handle		=	AHandle;
			}
		}
	}
}
