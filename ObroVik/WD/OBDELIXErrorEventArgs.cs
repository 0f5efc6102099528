using System;

namespace ObroVik.WD
{
  /// <summary>
  /// Encapsulates event data for an error event.
  /// </summary>
  public class OBDELIXErrorEventArgs : System.EventArgs, IDisposable
  {
    #region private and internal fields

    private bool _handled = false;
    private Exception _exception = null;

    #endregion

    #region internal constructor

    internal OBDELIXErrorEventArgs(Exception exception)
    {
      _exception = exception;
    }

    #endregion

    #region IDisposable Members

    void IDisposable.Dispose()
    {
      _exception = null;
    }

    #endregion

    #region public fields

    /// <summary>
    /// Gets the .NET exception that has occurred.
    /// </summary>
    public Exception Exception
    {
      get { return _exception; }
    }

    /// <summary>
    /// Indicates whether the error has been handled.
    /// </summary>
    public bool Handled
    {
      get { return _handled; }
      set { _handled = value; }
    }

    #endregion
  }
}
