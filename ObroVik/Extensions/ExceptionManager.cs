using System;

namespace ObroVik.Extensions
{
  /// <summary>
  /// This class provides an abstract interface to handle exceptions thrown during
  /// application execution. An exception handler simply handles the exceptions. It may
  /// report, retry, and/or delegate the exception.
  /// </summary>
	internal abstract class ExceptionManager : IDisposable
	{
		internal static ExceptionManager Instance = null;

		internal abstract void InternalProcessError(System.Exception e, object sender, string whereHappened);

		internal static void ProcessError(System.Exception e, object sender, string whereHappened)
		{
			if (Instance != null)
			{
				Instance.InternalProcessError(e, sender, whereHappened);
			}
			else
			{
				throw e;
			}
		}

		public virtual void Dispose()
		{
		}
	}
}
