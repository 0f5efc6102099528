using System;
using System.Runtime.InteropServices;
using ObroVik.MSO;
using ObroVik.WD;

namespace TaskPane
{
  /// <summary>
  /// An add-in module for Word whose task-pane manager shows a NotesPane on the right of each
  /// document window. Errors of the manager are written to the console.
  /// </summary>
  [ProgId("TaskPane.AddinModule"), Guid("4BB1B580-0E3B-4FC4-ADD1-E09E3F35BA01")]
  public class AddinModule : OBDELIXAddinModule
  {
    private readonly OBDELIXWordTaskPanesManager taskPanesManager;

    public AddinModule()
    {
      AddinName = "Task-Pane-Beispiel";
      SupportedApps = OBDELIXOfficeHostApp.ohaWord;
      taskPanesManager = new OBDELIXWordTaskPanesManager(GetContainer());
      taskPanesManager.Items.Add(new OBDELIXWordTaskPanesCollectionItem { TaskPaneClassName = "NotesPane", Position = OBDELIXWordTaskPanePosition.Right });
      taskPanesManager.OBDELIXError += TaskPanesManager_OBDELIXError;
      taskPanesManager.SetOwner(this);
    }

    private void TaskPanesManager_OBDELIXError(object sender, OBDELIXErrorEventArgs e)
    {
      Console.Error.WriteLine(Log.GetMessages());
      Log.ClearMessages();
      Console.Error.WriteLine("OBDELIXError: " + e.Exception);
      e.Handled = true;
    }

    [ComRegisterFunction]
    public static void AddinRegister(Type t)
    {
      OBDELIXRegister(t);
    }

    [ComUnregisterFunction]
    public static void AddinUnregister(Type t)
    {
      OBDELIXUnregister(t);
    }
  }
}
