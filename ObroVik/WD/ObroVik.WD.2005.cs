using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;

namespace ObroVik.WD {
	/// <summary>
	/// Represents the Word 2005 task panes collection.
	/// </summary>
	public sealed class OBDELIXWordTaskPaneInstancesCollection : ICollection {
		private IList sourceList = null;

		public OBDELIXWordTaskPaneInstancesCollection(IList sourceList) {
			this.sourceList = sourceList;
		}

		/// <summary>
		/// Gets a task pane with the specified index.
		/// </summary>
		public OBDELIXWordTaskPane this[int index] {
			get {
				return (OBDELIXWordTaskPane)sourceList[index];
			}
		}

		/// <summary>
		/// Returns the index within the collection of the specified task pane, if it is found; otherwise, -1.
		/// </summary>
		/// <param name="taskPane">The task pane to find within the collection.</param>
		/// <returns>The index of the task pane, if found; otherwise, -1.</returns>
		public int IndexOf(OBDELIXWordTaskPane taskPane) {
			return sourceList.IndexOf(taskPane);
		}

		/// <summary>
		/// Determines whether the collection contains a specified item.
		/// </summary>
		/// <param name="taskPane">The item to check for.</param>
		/// <returns>true if the collection contains the item; otherwise, false.</returns>
		public bool Contains(OBDELIXWordTaskPane taskPane) {
			return sourceList.Contains(taskPane);
		}	
		
		#region IEnumerable members

		/// <summary>
		/// Returns an enumerator that can iterate through a collection.
		/// </summary>
		public IEnumerator GetEnumerator() {
			return sourceList.GetEnumerator();
		}	

		#endregion

		#region Disposable pattern
		internal void Dispose() {
			sourceList = null;
		}
		#endregion

		#region ICollection Members

		/// <summary>
		/// Copies the collection elements to an array.
		/// </summary>
		/// <param name="array">An array.</param>
		/// <param name="index">The index of an array to copy elements to.</param>
		public void CopyTo(Array array, int index) {
			sourceList.CopyTo(array, index);
		}

		/// <summary>
		/// Gets the number of items in the collection.
		/// </summary>
		public int Count {
			get { 
				return sourceList.Count; 
			}
		}

		/// <summary>
		/// Gets a value indicating whether access to the collection is synchronized (thread-safe).
		/// </summary>
		public bool IsSynchronized {
			get { return sourceList.IsSynchronized; }
		}

		/// <summary>
		/// Gets an object that can be used to synchronize access to the collection.
		/// </summary>
		public object SyncRoot {
			get { return sourceList.SyncRoot; }
		}
		#endregion
	}
	internal sealed class OBDELIXWordCachedTaskPanesCollection : System.Collections.CollectionBase {
		private bool disposed = false;

		public OBDELIXWordCachedTaskPanesCollection() {
		}
		#region Disposable pattern
		public void Dispose() {
			if (!disposed) {
				Clear();
				disposed = true;
				GC.SuppressFinalize(this);
			}
		}
		#endregion


		public void Remove(OBDELIXWordTaskPane control) {
			int index = IndexOf(control);
			if (index != -1) {
				this.RemoveAt(index);
			}
		}

		public OBDELIXWordTaskPane Add(OBDELIXWordTaskPane control) {
			if (List.Contains(control)){
				return control;
			}
			else if (List.Add(control) >= 0) {
				return control;
			}
			else{
				return null;
			}
		}

		public new void Clear() {
			while (List.Count > 0) {
				this.RemoveAt(0);
			}
		}

		public new void RemoveAt(int index) {
			if (this[index].Visible) {
				this[index].HideByManager();
			}			

			this[index].Dispose();
			List.RemoveAt(index);
		}

		public bool Contains(Object control) {
			return List.Contains(control);
		}
		public OBDELIXWordTaskPane this[int index] {
			get {
				return (OBDELIXWordTaskPane)(List[index]);
			}
		}
		internal int IndexOf(OBDELIXWordTaskPane control) {
			return List.IndexOf(control);
		}

		protected override void OnInsertComplete(int index,object value) {
			base.OnInsertComplete(index, value);
			if (value as OBDELIXWordTaskPane != null)
			{
				(value as OBDELIXWordTaskPane).SetCollection(this);
			}
		}
		internal System.Collections.IList Instances {
			get {
				return List;
			}
		}
	}
}
