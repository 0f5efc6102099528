using System;
using System.Windows.Forms;

namespace ObroVik.Extensions
{
	/// <summary>
	/// The last resort for an error that no OBDELIXError handler has handled: logs it and shows it to the user.
	/// </summary>
	internal static class OBDELIXExceptionManager
	{
		internal static void DoError(Exception e, object sender, string whereHappened)
		{
			Log.AddException(whereHappened + ": " + e.Message, e.StackTrace);
			MessageBox.Show(e.Message, whereHappened, MessageBoxButtons.OK, MessageBoxIcon.Error);
		}
	}
}
