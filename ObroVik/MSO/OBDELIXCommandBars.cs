using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using Microsoft.Office.Core;

namespace ObroVik.MSO
{
  public delegate void OBDELIXClickEventHandler(object sender);

  /// <summary>
  /// Puts its controls into the host's command bar named by CommandBarName.
  /// </summary>
  public class OBDELIXMainMenu : Component
  {
    public OBDELIXMainMenu(IContainer container)
    {
      container.Add(this);
    }

    public string CommandBarName { get; set; }
    public string CommandBarTag { get; set; }
    public OBDELIXOfficeHostApp SupportedApp { get; set; }
    public OBDELIXOfficeHostApp SupportedApps { get; set; }
    public bool Temporary { get; set; }
    public int UpdateCounter { get; set; }
    public List<OBDELIXCommandBarControl> Controls { get; } = new List<OBDELIXCommandBarControl>();

    internal void Install(CommandBar commandBar)
    {
      foreach (OBDELIXCommandBarControl c in Controls)
        c.Install(commandBar.Controls);
    }

    internal void Uninstall()
    {
      foreach (OBDELIXCommandBarControl c in Controls)
        if (c.Temporary)
          c.control?.Delete(Type.Missing);
    }
  }

  public abstract class OBDELIXCommandBarControl : Component
  {
    internal CommandBarControl control;
    private bool visible = true;

    protected OBDELIXCommandBarControl(IContainer container)
    {
      container.Add(this);
    }

    public int BeforeID { get; set; }
    public string Caption { get; set; }
    public string ControlTag { get; set; }
    public OBDELIXOlExplorerItemTypes OlExplorerItemTypes { get; set; }
    public OBDELIXOlInspectorItemTypes OlInspectorItemTypes { get; set; }
    public bool Temporary { get; set; }
    public string TooltipText { get; set; }
    public int UpdateCounter { get; set; }

    public bool Visible
    {
      get { return visible; }
      set
      {
        visible = value;
        if (control != null)
          control.Visible = value;
      }
    }

    /// <summary>
    /// Adds the host control before the control whose Id is BeforeID, or at the end.
    /// </summary>
    internal virtual void Install(CommandBarControls controls)
    {
      object before = Type.Missing;
      if (BeforeID != 0)
        foreach (CommandBarControl c in controls)
          if (c.Id == BeforeID)
          {
            before = c.Index;
            break;
          }
      control = controls.Add(this is OBDELIXCommandBarPopup ? MsoControlType.msoControlPopup : MsoControlType.msoControlButton,
        Type.Missing, Type.Missing, before, Temporary);
      control.Caption = Caption;
      control.Tag = ControlTag;
      control.TooltipText = TooltipText;
      control.Visible = visible;
    }
  }

  public class OBDELIXCommandBarPopup : OBDELIXCommandBarControl
  {
    public OBDELIXCommandBarPopup(IContainer container) : base(container) { }
    public List<OBDELIXCommandBarControl> Controls { get; } = new List<OBDELIXCommandBarControl>();

    internal override void Install(CommandBarControls controls)
    {
      base.Install(controls);
      foreach (OBDELIXCommandBarControl c in Controls)
        c.Install(((CommandBarPopup)control).Controls);
    }
  }

  public class OBDELIXCommandBarButton : OBDELIXCommandBarControl
  {
    public OBDELIXCommandBarButton(IContainer container) : base(container) { }
    public int FaceID { get; set; }
    public Color ImageTransparentColor { get; set; }
    public OBDELIXMsoButtonStyle Style { get; set; }

    public event OBDELIXClickEventHandler Click;

    internal override void Install(CommandBarControls controls)
    {
      base.Install(controls);
      CommandBarButton button = (CommandBarButton)control;
      button.FaceId = FaceID;
      button.Style = (MsoButtonStyle)Style;
      button.Click += HostClick;
    }

    private void HostClick(CommandBarButton Ctrl, ref bool CancelDefault)
    {
      Click?.Invoke(this);
    }
  }
}
