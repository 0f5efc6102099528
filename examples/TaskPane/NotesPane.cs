using System.Windows.Forms;
using ObroVik.WD;

namespace TaskPane
{
  /// <summary>The task pane the manager embeds: a label.</summary>
  public class NotesPane : OBDELIXWordTaskPane
  {
    public NotesPane()
    {
      Text = "Notizen";
      Controls.Add(new Label { Text = "Task Pane von ObroVik.WD", Dock = DockStyle.Fill });
    }
  }
}
