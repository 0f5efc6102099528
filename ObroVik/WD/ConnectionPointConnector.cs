using System;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;

namespace ObroVik.WD
{
  internal class ConnectionPointConnector : System.IDisposable
  {
    #region
    private IConnectionPoint m_oConnectionPoint;
    private int m_Cookie = 0;
    #endregion

    private object _sinkObject;
    private object _connectionPointContainer;
    private Guid _requestedInterface;

    private void Connect()
    {
      IConnectionPointContainer icpc = (IConnectionPointContainer)_connectionPointContainer;

      icpc.FindConnectionPoint(ref _requestedInterface, out m_oConnectionPoint);

      // The connection point can be null if the requested interface is not supported
      if (m_oConnectionPoint != null)
      {
        m_oConnectionPoint.Advise(_sinkObject, out m_Cookie);
      }
    }

    public ConnectionPointConnector(
      object sinkObject, object connectionPointContainer, Guid requestedInterface)
    {
      this._sinkObject = sinkObject;
      this._connectionPointContainer = connectionPointContainer;
      this._requestedInterface = requestedInterface;

      this.Connect();
    }

    private void Disconnect()
    {
      if (m_Cookie != 0)
      {
        // Unadvise() can fail if the document is shutting down
        m_oConnectionPoint.Unadvise(m_Cookie);
        m_Cookie = 0;
      }
    }

    public void Dispose()
    {
      this.Disconnect();

      // Release the context references to avoid circular references.
      this._sinkObject = null;
      this._connectionPointContainer = null;
      this._requestedInterface = Guid.Empty;
    }
  }
}
