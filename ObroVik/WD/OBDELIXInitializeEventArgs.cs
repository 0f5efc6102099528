using System;

namespace ObroVik.WD
{
  /// <summary>
  /// Encapsulates event data for an initialize event.
  /// </summary>
  public class OBDELIXInitializeEventArgs : System.EventArgs, IDisposable
  {
    #region internal constructor

    internal OBDELIXInitializeEventArgs()
    {
    }
    #endregion

    #region IDisposable Members

    void IDisposable.Dispose()
    {
    }

    #endregion
  }
}
