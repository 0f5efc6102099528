using System;

namespace ObroVik.Extensions
{
	/// <summary>Holds a COM object; releases it on Dispose when it is self-releasing.</summary>
	internal class COMObjectWrapper : IDisposable
	{
		protected object comObject;
		private bool selfReleasing;

		public COMObjectWrapper(object comObject, bool newRef, bool selfReleasing)
		{
			this.comObject = newRef ? ObroVik.WD.WordUtils.NewRefObj(comObject) : comObject;
			this.selfReleasing = selfReleasing;
		}

		public virtual void Dispose()
		{
			if (selfReleasing)
				ObroVik.WD.Globals.ReleaseComObject(comObject);
			comObject = null;
		}
	}
}
