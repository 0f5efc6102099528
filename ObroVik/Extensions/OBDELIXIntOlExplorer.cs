using System;
using System.Collections;

namespace ObroVik.Extensions
{
	/// <summary>An Outlook explorer window and the regions of it whose repainting is intercepted.</summary>
	internal class OBDELIXIntOlExplorer
	{
		private IntPtr handle;
		private Hashtable regions = new Hashtable();

		internal OBDELIXIntOlExplorer(IntPtr handle)
		{
			this.handle = handle;
		}

		internal IntPtr Handle
		{
			get { return handle; }
		}

		internal void UpdateParam(OBDELIXIntRegionType regionType, WindowsAPI.WINDOWPOS regionPos, IntPtr regionHandle)
		{
			OBDELIXIntOlRegion region = (OBDELIXIntOlRegion)regions[regionType];
			if (region == null)
			{
				if (regionType == OBDELIXIntRegionType.ReadingPane)
					region = new OBDELIXIntOLReadingPane(this);
				else if (regionType == OBDELIXIntRegionType.TodoBar)
					region = new OBDELIXIntOlTodoBar(this);
				else
					region = new OBDELIXIntOlRegion(this);
				regions[regionType] = region;
			}
			region.UpdateParam(regionPos, regionHandle);
		}

		internal void Dispose()
		{
			foreach (OBDELIXIntOlRegion region in regions.Values)
				region.Dispose();
			regions.Clear();
		}
	}

	/// <summary>The Outlook explorers whose regions are intercepted, by explorer window.</summary>
	internal class OBDELIXIntOlIntercept
	{
		private Hashtable explorers = new Hashtable();

		internal void UpdateParam(IntPtr explorerHandle, OBDELIXIntRegionType regionType, WindowsAPI.WINDOWPOS regionPos, IntPtr regionHandle)
		{
			OBDELIXIntOlExplorer explorer = (OBDELIXIntOlExplorer)explorers[explorerHandle];
			if (explorer == null)
			{
				explorer = new OBDELIXIntOlExplorer(explorerHandle);
				explorers[explorerHandle] = explorer;
			}
			explorer.UpdateParam(regionType, regionPos, regionHandle);
		}

		internal void Dispose()
		{
			foreach (OBDELIXIntOlExplorer explorer in explorers.Values)
				explorer.Dispose();
			explorers.Clear();
		}
	}
}
