/*
 * Event arguments carrying a CloseForm flag that starts true; a handler can set it to false, and
 * disposing does nothing.
 */
using System;

namespace ObroVik.Extensions {

  internal class OBDELIXCloseButtonClickEventArgsInternal : EventArgs, IDisposable {
    private bool fCloseForm = true;
    public bool CloseForm {
      get { return fCloseForm; }
      set {
        if (value != fCloseForm)
          fCloseForm = value; 
      }
    }

    internal OBDELIXCloseButtonClickEventArgsInternal() {
      this.fCloseForm = true;
    }

    void IDisposable.Dispose() {
    }
  }

}
