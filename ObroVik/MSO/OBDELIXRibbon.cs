using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Xml.Linq;

namespace ObroVik.MSO
{
  public delegate void OBDELIXRibbonOnClickEventHandler(object sender, IRibbonControl control, bool pressed);

  /// <summary>
  /// A ribbon component of the module; it writes its element of the customUI XML.
  /// </summary>
  public abstract class OBDELIXRibbonControl : Component
  {
    internal static readonly XNamespace ns = "http://schemas.microsoft.com/office/2006/01/customui";

    protected OBDELIXRibbonControl(IContainer container)
    {
      container.Add(this);
    }

    public string Id { get; set; }
    public OBDELIXRibbons Ribbons { get; set; }

    internal abstract XElement ToXml(OBDELIXAddinModule module, OBDELIXRibbons ribbon);

    internal static List<XElement> ToXml(IEnumerable<OBDELIXRibbonControl> controls, OBDELIXAddinModule module, OBDELIXRibbons ribbon)
    {
      return controls.Where(c => (c.Ribbons & ribbon) != 0).Select(c => c.ToXml(module, ribbon)).ToList();
    }

    internal static XAttribute Attr(string name, string value)
    {
      return string.IsNullOrEmpty(value) ? null : new XAttribute(name, value);
    }

    internal XAttribute IdAttr(bool shared)
    {
      return shared ? new XAttribute("idQ", "shared:" + Id) : new XAttribute("id", Id);
    }
  }

  public class OBDELIXRibbonTab : OBDELIXRibbonControl
  {
    public OBDELIXRibbonTab(IContainer container) : base(container) { }
    public string Caption { get; set; }
    public string IdMso { get; set; }
    public bool Shared { get; set; }
    public List<OBDELIXRibbonControl> Controls { get; } = new List<OBDELIXRibbonControl>();

    internal override XElement ToXml(OBDELIXAddinModule module, OBDELIXRibbons ribbon)
    {
      if (!string.IsNullOrEmpty(IdMso))
        return new XElement(ns + "tab", new XAttribute("idMso", IdMso), ToXml(Controls, module, ribbon));
      return new XElement(ns + "tab", IdAttr(Shared), Attr("label", Caption), ToXml(Controls, module, ribbon));
    }
  }

  public class OBDELIXRibbonGroup : OBDELIXRibbonControl
  {
    private OBDELIXAddinModule module;
    private bool visible = true;

    public OBDELIXRibbonGroup(IContainer container) : base(container) { }
    public string Caption { get; set; }
    public Color ImageTransparentColor { get; set; }
    public bool Shared { get; set; }
    public List<OBDELIXRibbonControl> Controls { get; } = new List<OBDELIXRibbonControl>();

    /// <summary>
    /// Answered through getVisible; a change invalidates the loaded ribbon.
    /// </summary>
    public bool Visible
    {
      get { return visible; }
      set
      {
        visible = value;
        module?.ribbonUI?.Invalidate();
      }
    }

    internal override XElement ToXml(OBDELIXAddinModule module, OBDELIXRibbons ribbon)
    {
      this.module = module;
      module.ribbonIds[Id] = this;
      return new XElement(ns + "group", IdAttr(Shared), Attr("label", Caption),
        new XAttribute("getVisible", "OBDELIXRibbon_GetVisible"), ToXml(Controls, module, ribbon));
    }
  }

  public class OBDELIXRibbonBox : OBDELIXRibbonControl
  {
    public OBDELIXRibbonBox(IContainer container) : base(container) { }
    public OBDELIXRibbonXBoxStyle BoxStyle { get; set; }
    public List<OBDELIXRibbonControl> Controls { get; } = new List<OBDELIXRibbonControl>();

    internal override XElement ToXml(OBDELIXAddinModule module, OBDELIXRibbons ribbon)
    {
      return new XElement(ns + "box", IdAttr(false),
        new XAttribute("boxStyle", BoxStyle == OBDELIXRibbonXBoxStyle.obdelixXBoxStyleVertical ? "vertical" : "horizontal"),
        ToXml(Controls, module, ribbon));
    }
  }

  public class OBDELIXRibbonButton : OBDELIXRibbonControl
  {
    public OBDELIXRibbonButton(IContainer container) : base(container) { }
    public string Caption { get; set; }
    public string ImageMso { get; set; }
    public Color ImageTransparentColor { get; set; }
    public string ScreenTip { get; set; }
    public string SuperTip { get; set; }

    public event OBDELIXRibbonOnClickEventHandler OnClick;

    internal void RaiseOnClick(IRibbonControl control, bool pressed)
    {
      OnClick?.Invoke(this, control, pressed);
    }

    internal override XElement ToXml(OBDELIXAddinModule module, OBDELIXRibbons ribbon)
    {
      return ButtonXml(module, Id);
    }

    internal XElement ButtonXml(OBDELIXAddinModule module, string id)
    {
      module.ribbonIds[id] = this;
      return new XElement(ns + "button", new XAttribute("id", id), Attr("label", Caption), Attr("imageMso", ImageMso),
        Attr("screentip", ScreenTip), Attr("supertip", SuperTip), new XAttribute("onAction", "OBDELIXRibbon_OnAction"));
    }
  }

  /// <summary>
  /// Written as Office wants it: the split button holds a button (id "&lt;Id&gt;_btn") and its menu.
  /// </summary>
  public class OBDELIXRibbonSplitButton : OBDELIXRibbonButton
  {
    public OBDELIXRibbonSplitButton(IContainer container) : base(container) { }
    public OBDELIXRibbonXControlSize Size { get; set; }
    public List<OBDELIXRibbonControl> Controls { get; } = new List<OBDELIXRibbonControl>();

    internal override XElement ToXml(OBDELIXAddinModule module, OBDELIXRibbons ribbon)
    {
      return new XElement(ns + "splitButton", IdAttr(false),
        Size == OBDELIXRibbonXControlSize.obdelixXControlSizeLarge ? new XAttribute("size", "large") : null,
        ButtonXml(module, Id + "_btn"), ToXml(Controls, module, ribbon));
    }
  }

  public class OBDELIXRibbonMenu : OBDELIXRibbonControl
  {
    public OBDELIXRibbonMenu(IContainer container) : base(container) { }
    public string Caption { get; set; }
    public Color ImageTransparentColor { get; set; }
    public string ScreenTip { get; set; }
    public string SuperTip { get; set; }
    public List<OBDELIXRibbonControl> Controls { get; } = new List<OBDELIXRibbonControl>();

    internal override XElement ToXml(OBDELIXAddinModule module, OBDELIXRibbons ribbon)
    {
      return new XElement(ns + "menu", IdAttr(false), Attr("label", Caption), Attr("screentip", ScreenTip),
        Attr("supertip", SuperTip), ToXml(Controls, module, ribbon));
    }
  }

  public class OBDELIXRibbonSeparator : OBDELIXRibbonControl
  {
    public OBDELIXRibbonSeparator(IContainer container) : base(container) { }

    internal override XElement ToXml(OBDELIXAddinModule module, OBDELIXRibbons ribbon)
    {
      return new XElement(ns + "separator", IdAttr(false));
    }
  }
}
