using System.Collections;

namespace ObroVik.Extensions
{
	/// <summary>Read-only view of the child parts of an <see cref="ObdelixPanePart"/>.</summary>
	internal class OBDELIXPanePartsCollection
	{
		private ArrayList parts;

		internal OBDELIXPanePartsCollection(ArrayList parts)
		{
			this.parts = parts;
		}

		public int Count
		{
			get { return parts.Count; }
		}

		public ObdelixPanePart this[int index]
		{
			get { return (ObdelixPanePart)parts[index]; }
		}

		public void Dispose()
		{
			parts = null;
		}
	}
}
