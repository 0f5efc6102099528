namespace ObroVik.WD
{
  /// <summary>
  /// Helper logging operations
  /// </summary>
  public class Log
  {
    /// <summary>
    /// Add an exception text to the log
    /// </summary>
    public static void AddException(string mes, string detailedInfo)
    {
      ObroVik.Extensions.Log.AddException(mes, detailedInfo);
    }

    /// <summary>
    /// Add a system information text to the log
    /// </summary>
    public static void AddSystemInfo(string info)
    {
      ObroVik.Extensions.Log.AddSystemInfo(info);
    }

    /// <summary>
    /// Add a arbitrary text to the log
    /// </summary>
    public static void AddMessage(string mes)
    {
      ObroVik.Extensions.Log.AddMessage(mes);
    }

    /// <summary>
    /// Add a warning text to the log
    /// </summary>
    public static void AddWarning(string mes)
    {
      ObroVik.Extensions.Log.AddWarning(mes);
    }

    /// <summary>
    /// Indent a nested text in the log
    /// </summary>
    public static void AddIndent()
    {
      ObroVik.Extensions.Log.AddIndent();
    }

    /// <summary>
    /// Remove a nested text indentation in the log
    /// </summary>
    public static void RemoveIndent()
    {
      ObroVik.Extensions.Log.RemoveIndent();
    }

    /// <summary>
    /// Limit the max count of messages in the log
    /// </summary>
    public static void SetCountLastMessages(int count)
    {
      ObroVik.Extensions.Log.SetCountLastMessages(count);
    }

    /// <summary>
    /// Get all messages from the log
    /// </summary>
    public static string GetMessages()
    {
      return ObroVik.Extensions.Log.GetMessages();
    }

    /// <summary>
    /// Show all messages from the log in the message box
    /// </summary>
    public static void ShowMessages(string caption)
    {
      ObroVik.Extensions.Log.ShowMessages(caption);
    }

    /// <summary>
    /// Clear all messages from the log
    /// </summary>
    public static void ClearMessages()
    {
      ObroVik.Extensions.Log.ClearMessages();
    }

    /// <summary>
    /// Save all messages to text file
    /// </summary>
    public static void Save(string fileName)
    {
      ObroVik.Extensions.Log.Save(fileName);
    }

    /// <summary>
    /// Save all messages to text file after adding each message
    /// </summary>
    public static bool SaveLogToFilebyDefaultAfterAddingEachMessage
    {
      get { return ObroVik.Extensions.Log.SaveLogToFilebyDefaultAfterAddingEachMessage; }
      set { ObroVik.Extensions.Log.SaveLogToFilebyDefaultAfterAddingEachMessage = value; }
    }

    /// <summary>
    /// Default log file name
    /// </summary>
    public static string LogFileByDefault
    {
      get { return ObroVik.Extensions.Log.LogFileByDefault; }
      set { ObroVik.Extensions.Log.LogFileByDefault = value; }
    }
  }
}
