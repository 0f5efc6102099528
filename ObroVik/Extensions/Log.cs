using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;

namespace ObroVik.Extensions
{
	internal class InfoLog : IInfoLog
	{
		private readonly List<string> messages = new List<string>();
		private int indent = 0;
		private int countLastMessages = int.MaxValue;

		private void Add(string text)
		{
			string line = DateTime.Now.ToString("HH:mm:ss.fff ") + new string(' ', 2 * indent) + text;
			messages.Add(line);
			while (messages.Count > countLastMessages) messages.RemoveAt(0);
			if (SaveLogToFileByDefaultAfterAddingEachMessage)
				File.AppendAllText(LogFileByDefault, line + Environment.NewLine);
		}

		public void AddException(string mes, string detailedInfo) { Add("Exception: " + mes + Environment.NewLine + detailedInfo); }

		public void AddSystemInfo(string info) { Add("Info: " + info); }

		public void AddMessage(string mes) { Add(mes); }

		public void AddWarning(string mes) { Add("Warning: " + mes); }

		public void AddIndent() { indent++; }

		public void RemoveIndent() { if (indent > 0) indent--; }

		public void SetCountLastMessages(int count)
		{
			countLastMessages = count;
			while (messages.Count > countLastMessages) messages.RemoveAt(0);
		}

		public string GetMessages() { return string.Join(Environment.NewLine, messages.ToArray()); }

		public void ShowMessages(string caption) { MessageBox.Show(GetMessages(), caption); }

		public void ClearMessages() { messages.Clear(); }

		public void Save(string fileName) { File.WriteAllText(fileName, GetMessages()); }

		public bool SaveLogToFileByDefaultAfterAddingEachMessage { get; set; }

		public string LogFileByDefault { get; set; } = Path.Combine(Path.GetTempPath(), "ObroVik.log");

		public bool SaveLogToFileByDefaultWhenManagerIsDisposed { get; set; }
	}

	/// <summary>The process-wide log; its members are those of <see cref="IInfoLog"/>.</summary>
	internal static class Log
	{
		internal static readonly IInfoLog Instance = new InfoLog();

		public static void AddException(string mes, string detailedInfo) { Instance.AddException(mes, detailedInfo); }
		public static void AddSystemInfo(string info) { Instance.AddSystemInfo(info); }
		public static void AddMessage(string mes) { Instance.AddMessage(mes); }
		public static void AddWarning(string mes) { Instance.AddWarning(mes); }
		public static void AddIndent() { Instance.AddIndent(); }
		public static void RemoveIndent() { Instance.RemoveIndent(); }
		public static void SetCountLastMessages(int count) { Instance.SetCountLastMessages(count); }
		public static string GetMessages() { return Instance.GetMessages(); }
		public static void ShowMessages(string caption) { Instance.ShowMessages(caption); }
		public static void ClearMessages() { Instance.ClearMessages(); }
		public static void Save(string fileName) { Instance.Save(fileName); }

		public static bool SaveLogToFilebyDefaultAfterAddingEachMessage
		{
			get { return Instance.SaveLogToFileByDefaultAfterAddingEachMessage; }
			set { Instance.SaveLogToFileByDefaultAfterAddingEachMessage = value; }
		}

		public static string LogFileByDefault
		{
			get { return Instance.LogFileByDefault; }
			set { Instance.LogFileByDefault = value; }
		}
	}

	/// <summary>Logs a message and indents the messages logged until it is disposed.</summary>
	internal class LogIndent : IDisposable
	{
		private string mes;
		private bool logLeave;

		internal LogIndent(string mes) : this(mes, false) { }

		/// <param name="logLeave">also log the leaving of the block</param>
		internal LogIndent(string mes, bool logLeave)
		{
			this.mes = mes;
			this.logLeave = logLeave;
			Log.AddMessage(mes);
			Log.AddIndent();
		}

		public void Dispose()
		{
			Log.RemoveIndent();
			if (logLeave) Log.AddMessage("~" + mes);
		}
	}

	/// <summary>A <see cref="LogIndent"/> that also logs when the event's block is left.</summary>
	internal class LogEvent : LogIndent
	{
		internal LogEvent(string mes) : base(mes, true) { }
	}
}
