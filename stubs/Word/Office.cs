// Stand-in for Word: Office's shared types (command bars, COM add-ins, ribbon) and the add-in connection interface.
using System;
using System.Collections;
using System.Collections.Generic;

namespace Extensibility
{
  public enum ext_ConnectMode { ext_cm_AfterStartup = 0, ext_cm_Startup = 1, ext_cm_External = 2, ext_cm_CommandLine = 3 }
  public enum ext_DisconnectMode { ext_dm_HostShutdown = 0, ext_dm_UserClosed = 1 }

  public interface IDTExtensibility2
  {
    void OnConnection(object Application, ext_ConnectMode ConnectMode, object AddInInst, ref Array custom);
    void OnDisconnection(ext_DisconnectMode RemoveMode, ref Array custom);
    void OnAddInsUpdate(ref Array custom);
    void OnStartupComplete(ref Array custom);
    void OnBeginShutdown(ref Array custom);
  }
}

namespace Microsoft.Office.Core
{
  public enum MsoLineDashStyle { msoLineSolid = 1, msoLineRoundDot = 3, msoLineDash = 4, msoLineDashDot = 5, msoLineDashDotDot = 6, msoLineLongDash = 7 }
  public enum MsoLineStyle { msoLineSingle = 1, msoLineThinThin = 2 }
  public enum MsoTriState { msoFalse = 0 }
  public enum MsoControlType { msoControlButton = 1, msoControlPopup = 10 }
  public enum MsoButtonStyle { msoButtonAutomatic = 0, msoButtonIcon = 1, msoButtonCaption = 2, msoButtonIconAndCaption = 3 }

  public interface IRibbonExtensibility { string GetCustomUI(string RibbonID); }
  public interface IRibbonControl { string Id { get; } object Context { get; } string Tag { get; } }
  public interface IRibbonUI { void Invalidate(); void InvalidateControl(string ControlID); }

  public delegate void _CommandBarButtonEvents_ClickEventHandler(CommandBarButton Ctrl, ref bool CancelDefault);

  public class CommandBars
  {
    private readonly List<CommandBar> bars = new List<CommandBar> { new CommandBar("Menu Bar") };
    public CommandBar this[object Index] => bars.Find(b => b.Name == (string)Index);
  }

  public class CommandBar
  {
    internal CommandBar(string name)
    {
      Name = name;
      Controls = new CommandBarControls(this);
    }
    public string Name { get; }
    public CommandBarControls Controls { get; }

    /// <summary>The first control matching the given Type, Id and Tag (Visible: only visible ones; Recursive: also in popups), or null.</summary>
    public CommandBarControl FindControl(object Type, object Id, object Tag, object Visible, object Recursive)
    {
      foreach (CommandBarControl c in Controls)
      {
        if (Visible is bool v && v && !c.Visible) continue;
        if ((Type == System.Type.Missing || Convert.ToInt32(Type) == (int)c.Type)
            && (Id == System.Type.Missing || Convert.ToInt32(Id) == c.Id)
            && (Tag == System.Type.Missing || (string)Tag == c.Tag))
          return c;
        if (Recursive is bool r && r && c is CommandBarPopup p && p.CommandBar.FindControl(Type, Id, Tag, Visible, Recursive) is CommandBarControl found)
          return found;
      }
      return null;
    }
  }

  public class CommandBarControls : IEnumerable
  {
    internal readonly List<CommandBarControl> list = new List<CommandBarControl>();
    private readonly CommandBar bar;
    internal CommandBarControls(CommandBar bar) { this.bar = bar; }
    public int Count => list.Count;
    public CommandBarControl this[object Index] => list[Convert.ToInt32(Index) - 1];
    public IEnumerator GetEnumerator() => list.GetEnumerator();

    /// <summary>Adds a button or popup before the 1-based index Before, or at the end when Before is missing.</summary>
    public CommandBarControl Add(object Type, object Id, object Parameter, object Before, object Temporary)
    {
      MsoControlType type = Type == System.Type.Missing ? MsoControlType.msoControlButton : (MsoControlType)Convert.ToInt32(Type);
      CommandBarControl c = type == MsoControlType.msoControlPopup ? new CommandBarPopup() : (CommandBarControl)new CommandBarButton();
      c.Type = type;
      c.Id = Id == System.Type.Missing ? 1 : Convert.ToInt32(Id);
      c.Parent = bar;
      list.Insert(Before == System.Type.Missing ? list.Count : Convert.ToInt32(Before) - 1, c);
      return c;
    }
  }

  public class CommandBarControl
  {
    public MsoControlType Type { get; internal set; }
    public string Caption { get; set; }
    public string Tag { get; set; }
    public string TooltipText { get; set; }
    public bool Visible { get; set; } = true;
    public bool Enabled { get; set; } = true;
    public bool BeginGroup { get; set; }
    public int Id { get; internal set; }
    public CommandBar Parent { get; internal set; }
    public int Index => Parent.Controls.list.IndexOf(this) + 1;
    public void Delete(object Temporary) => Parent.Controls.list.Remove(this);
  }

  public class CommandBarPopup : CommandBarControl
  {
    internal readonly CommandBar CommandBar = new CommandBar("");
    public CommandBarControls Controls => CommandBar.Controls;
  }

  public class CommandBarButton : CommandBarControl
  {
    public int FaceId { get; set; }
    public MsoButtonStyle Style { get; set; }
    public event _CommandBarButtonEvents_ClickEventHandler Click;

    /// <summary>Runs the button as a user's choice does: raises Click.</summary>
    public void Execute()
    {
      bool cancelDefault = false;
      Click?.Invoke(this, ref cancelDefault);
    }
  }

  public class COMAddIns : IEnumerable
  {
    internal readonly List<COMAddIn> list = new List<COMAddIn>();
    public int Count => list.Count;
    public IEnumerator GetEnumerator() => list.GetEnumerator();

    /// <summary>By 1-based index or ProgId.</summary>
    public COMAddIn Item(ref object Index)
    {
      string progId = Index as string;
      return progId != null ? list.Find(a => string.Equals(a.ProgId, progId, StringComparison.OrdinalIgnoreCase)) ?? throw new IndexOutOfRangeException(progId) : list[Convert.ToInt32(Index) - 1];
    }
  }

  public class COMAddIn
  {
    public string Description { get; internal set; }
    public string ProgId { get; internal set; }
    public string Guid { get; internal set; }
    public bool Connect { get; internal set; }
    public object Object { get; set; }
  }
}
