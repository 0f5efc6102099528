/*
 * Declares the contract for a message log that collects entries of several kinds with indentation,
 * can read them back, show, clear or save them, and can save itself to a default file
 * automatically.
 */
namespace ObroVik.Extensions
{
	internal interface IInfoLog
	{
		void AddException(string mes, string detailedInfo);

		void AddSystemInfo(string info);

		void AddMessage(string mes);

		void AddWarning(string mes);

		void AddIndent();

		void RemoveIndent();

		void SetCountLastMessages(int count);

		string GetMessages();

		void ShowMessages(string caption);

		void ClearMessages();

		void Save(string fileName);

		bool SaveLogToFileByDefaultAfterAddingEachMessage { get; set;}

		string LogFileByDefault { get; set; }

		bool SaveLogToFileByDefaultWhenManagerIsDisposed { get; set; }
	}
}
