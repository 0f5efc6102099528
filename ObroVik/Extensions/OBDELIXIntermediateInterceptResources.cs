/*
 * Provides an empty COM-registered control and a double-buffering helper. ResetDC creates or
 * reuses a memory device context with a compatible bitmap, releases the caller's source context
 * and returns the memory one. UpdateDC copies once from a given context into that buffer with the
 * stored raster operation, and Dispose frees both handles.
 */
using System;
using System.Security.Policy;
using System.Runtime.Remoting.Lifetime;
using System.ComponentModel;
using System.Runtime.InteropServices.ComTypes;
using Microsoft.Win32;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace ObroVik.Extensions
{
	/// <summary>
	/// Котрол для работы сервиса CTP
	/// </summary>
	[System.ComponentModel.ToolboxItem(false)]
	[Guid("21CA4241-B50A-47df-88AF-A20D07B404BE")]
	[ProgId("ADXXServicePane.ProgID")]
	public class ADXCTPControl : Control	
	{
		public ADXCTPControl() : base()
		{
		}
			
	}

	/// <summary>
	/// Помощник для реализации перерисовки.
	/// Реализация двойной буферизации
	/// </summary>
	internal class OBDELIXIntGraphics
	{
		#region Поля
		int					width	=	0;
		int					height	=	0;

		IntPtr				dc		=	IntPtr.Zero;
		IntPtr				bitmap	=	IntPtr.Zero;
		int					rop		=	0;
		bool				enableUpdate	=	false;
		#endregion

		#region Конструктор
		internal OBDELIXIntGraphics()
		{}

		#endregion

		#region Support fucntions

		private void ReleaseGraphics()
		{
			// The bitmap is freed only together with the memory context.
			if (dc != IntPtr.Zero)		
			{
				WindowsAPI.DeleteDC(dc);
				dc		=	IntPtr.Zero;
				if (bitmap != IntPtr.Zero) WindowsAPI.DeleteObject(bitmap);
				bitmap	=	IntPtr.Zero;
			}
		}

		#endregion

		#region Методы

		internal void Dispose()
		{
			ReleaseGraphics();
		}

		internal IntPtr ResetDC(IntPtr Handle, IntPtr SourceDC, int AWidth, int AHeight, int ARop)
		{
			rop	=	ARop;
			enableUpdate	=	true;
			bool needCreate = true;
			
			// The buffer is rebuilt only when either requested side exceeds the current one; e.g.
			// 100x50 then 80x60 rebuilds at 80x60, shrinking the width.
			if (dc != IntPtr.Zero)	needCreate = ((width < AWidth) || (height < AHeight));

			if (needCreate)
			{
				width		=	AWidth;
				height		=	AHeight;
				ReleaseGraphics();
				
				dc				=	WindowsAPI.CreateCompatibleDC(SourceDC);
			
				bitmap			=	WindowsAPI.CreateCompatibleBitmap(SourceDC, width, height);
			
				WindowsAPI.SelectObject(dc, bitmap);
			}
			// The source context is released on every call, so callers must not use it afterwards.
			WindowsAPI.ReleaseDC(Handle, SourceDC);
			
			return dc;
		}

		internal void UpdateDC(IntPtr SourceDC)
		{
			if (enableUpdate)			WindowsAPI.BitBlt(dc,0,0, width, height, SourceDC, 0,0, rop);
			// Cleared so repeated calls copy only once per ResetDC.
			enableUpdate	=	false;
		}

		#endregion

		#region Свойства

		internal IntPtr DC
		{
			get
			{
				return dc;
			}
		}

		#endregion

	}
}
