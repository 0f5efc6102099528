/*
 * Logs each reported exception with its location and stack trace, then passes it to the task-pane
 * manager given at construction, which does the further error processing. Dispose clears the
 * shared ExceptionManager.Instance only if it still points to this object, so a manager that has
 * since replaced it is left in place.
 */
using System;

using ObroVik.Extensions;

namespace ObroVik.WD
{
  internal class ADXXWdExceptionManager : ExceptionManager
  {
    #region private field
    private OBDELIXWordTaskPanesManager _formsManager = null;
    #endregion

    #region internal constructor

    internal ADXXWdExceptionManager(OBDELIXWordTaskPanesManager formsManager)
    {
      Log.AddMessage("ADXXWdExceptionManager");
      _formsManager = formsManager;
    }

    /// <summary>
    /// If no manager is present, for example after Dispose has set it to null, the error is still
    /// logged and a warning follows.
    /// </summary>
    internal override void InternalProcessError(Exception e, Object sender, string whereHappened)
    {
      using (new LogIndent("ADXXWdExceptionManager.InternalProcessError"))
      {
        Log.AddException(whereHappened + ": " + e.Message, e.StackTrace);
        if (_formsManager != null)
        {
          _formsManager.DoProcessError(e, sender, whereHappened);
        }
        else
        {
          Log.AddWarning("ADXXWdExceptionManager: _formsManager == null");
        }
      }
    }

    public override void Dispose()
    {
      if ((object)ExceptionManager.Instance == (object)this)
        ExceptionManager.Instance = null;
      else
        Log.AddWarning("ExceptionManager.Instance != this");

      _formsManager = null;
    }
    #endregion

  }

}
