using System;

namespace ObroVik.Extensions
{
	/// <summary>Finds a host window; subclasses give the search for each host version.</summary>
	internal abstract class FindWindowObject : IDisposable
	{
		private OBDELIXHostVersion hostVersion;

		protected FindWindowObject(OBDELIXHostVersion hostVersion)
		{
			this.hostVersion = hostVersion;
		}

		public IntPtr Find(IntPtr HostHandle, FindWindowCondition condition)
		{
			switch (hostVersion)
			{
				case OBDELIXHostVersion.v2000: return FindIn2000(HostHandle, condition);
				case OBDELIXHostVersion.v2002: return FindIn2002(HostHandle, condition);
				case OBDELIXHostVersion.v2003: return FindIn2003(HostHandle, condition);
				case OBDELIXHostVersion.v2007: return FindIn2007(HostHandle, condition);
				case OBDELIXHostVersion.v2010: return FindIn2010(HostHandle, condition);
				default: return IntPtr.Zero;
			}
		}

		protected abstract IntPtr FindIn2000(IntPtr HostHandle, FindWindowCondition condition);
		protected abstract IntPtr FindIn2002(IntPtr HostHandle, FindWindowCondition condition);
		protected abstract IntPtr FindIn2003(IntPtr HostHandle, FindWindowCondition condition);
		protected abstract IntPtr FindIn2007(IntPtr HostHandle, FindWindowCondition condition);
		protected abstract IntPtr FindIn2010(IntPtr HostHandle, FindWindowCondition condition);

		protected bool MustVisible(FindWindowCondition condition)
		{
			return (condition & (FindWindowCondition.WindowMustVisible | FindWindowCondition.WindowMustVisibleAndMorePixel)) != 0;
		}

		protected IntPtr FindChildWindowV(IntPtr HWNDParent, string WindowName, string WindowClass, string ExcludeChildWindowClass, bool detail, bool findVisibleWindow)
		{
			return Utils.FindChildWindowV(HWNDParent, WindowName, WindowClass, ExcludeChildWindowClass, detail, findVisibleWindow);
		}

		public virtual void Dispose()
		{
		}
	}
}
