/*
 * Event data raised before a task pane instance is created. It carries the collection item that is
 * about to get a pane and a Cancel flag, false by default, which handlers can set for the raiser
 * to read back; disposing drops the item reference.
 */
using System;

namespace ObroVik.WD
{
  public class OBDELIXBeforeTaskPaneInstanceCreateEventArgs : System.EventArgs, IDisposable
  {
    #region private and internal fields

    private bool cancel = false;
    private OBDELIXWordTaskPanesCollectionItem item = null;

    #endregion

    #region internal constructor

    internal OBDELIXBeforeTaskPaneInstanceCreateEventArgs(OBDELIXWordTaskPanesCollectionItem item)
    {
      this.item = item;
    }

    #endregion

    #region IDisposable Members

    void IDisposable.Dispose()
    {
      item = null;
    }

    #endregion

    #region public fields

    public bool Cancel
    {
      get { return this.cancel; }
      set { this.cancel = value; }
    }

    public OBDELIXWordTaskPanesCollectionItem Item
    {
      get { return item; }
    }

    #endregion
  }
}
