// Stand-in for Word: WordHost.exe [--version N] <add-in assembly>... loads the add-ins and shows their ribbon, menu and the document's marks.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Microsoft.Office.Core;
using Word;

static class Program
{
  [STAThread]
  static void Main(string[] args)
  {
    AddinHost host = new AddinHost();
    List<Assembly> assemblies = new List<Assembly>();
    for (int i = 0; i < args.Length; i++)
      if (args[i] == "--version") host.Application.Version = args[++i] + ".0";
      else assemblies.Add(Assembly.LoadFrom(args[i]));
    System.Windows.Forms.Application.EnableVisualStyles();
    assemblies.ForEach(AddinHost.Register);
    host.Connect(assemblies.ToArray());
    System.Windows.Forms.Application.Run(new HostForm(host));
  }
}

/// <summary>Word's window: ribbon (version 12 on), menu bar, the active document and the shapes of section 1's first-page header.</summary>
class HostForm : Form
{
  private readonly AddinHost host;
  private readonly MenuStrip menu = new MenuStrip();
  private readonly TabControl tabs = new TabControl { Dock = DockStyle.Top, Height = 150 };
  private readonly Label document = new Label { Dock = DockStyle.Top, Height = 24, TextAlign = ContentAlignment.MiddleLeft };
  private readonly ListView shapes = new ListView { Dock = DockStyle.Fill, View = System.Windows.Forms.View.Details, FullRowSelect = true };
  private readonly List<KeyValuePair<RibbonItem, Action<bool>>> visibility = new List<KeyValuePair<RibbonItem, Action<bool>>>();

  public HostForm(AddinHost host)
  {
    this.host = host;
    Width = 800;
    Height = 560;
    foreach (string c in new[] { "Name", "x1 (pt)", "y1 (pt)", "x2 (pt)", "y2 (pt)", "Stärke (pt)", "Strichart" })
      shapes.Columns.Add(c, c == "Name" || c == "Strichart" ? 160 : 80);
    FlowLayoutPanel buttons = new FlowLayoutPanel { Dock = DockStyle.Top, Height = 34 };
    buttons.Controls.Add(Button("Neues Dokument", () => host.Application.Documents.Add()));
    buttons.Controls.Add(Button("Dokument schließen", () => host.Application.ActiveDocument.Close()));
    Controls.Add(shapes);
    Controls.Add(new Label { Dock = DockStyle.Top, Height = 20, Text = "Formen der Kopfzeile erste Seite, Abschnitt 1:" });
    Controls.Add(document);
    Controls.Add(buttons);
    if (int.Parse(host.Application.Version.Split('.')[0]) >= 12) Controls.Add(tabs);
    Controls.Add(menu);
    MainMenuStrip = menu;
    foreach (AddinHost.Addin a in host.Addins.Where(a => a.Ribbon != null))
    {
      foreach (RibbonItem tab in a.Ribbon.Tabs)
        AddTab(a.Ribbon, tab);
      a.Ribbon.Invalidated += (s, e) => ApplyVisibility();
    }
    host.StartupComplete();
    RefreshState();
  }

  protected override void OnFormClosing(FormClosingEventArgs e)
  {
    host.Shutdown();
    base.OnFormClosing(e);
  }

  /// <summary>Runs a user's action, shows its failure as the host's error and refreshes the window afterwards.</summary>
  private void Run(Action action)
  {
    try { action(); }
    catch (Exception e) { AddinHost.ShowError((e as TargetInvocationException)?.InnerException?.Message ?? e.Message); }
    BeginInvoke((Action)RefreshState);
  }

  private Button Button(string text, Action action)
  {
    Button b = new Button { Text = text, AutoSize = true };
    b.Click += (s, e) => Run(action);
    return b;
  }

  private void RefreshState()
  {
    _Application app = host.Application;
    Document doc = app.Documents.Count > 0 ? app.ActiveDocument : null;
    Text = (doc != null ? doc.Name + " - " : "") + app.Name;
    document.Text = "Aktives Dokument: " + (doc?.Name ?? "(keines)");
    shapes.Items.Clear();
    if (doc != null)
      foreach (Shape s in doc.Sections[1].Headers[WdHeaderFooterIndex.wdHeaderFooterFirstPage].Shapes)
        shapes.Items.Add(new ListViewItem(new[] { s.Name + (app.Selection.Shape == s ? " (markiert)" : ""),
          s.BeginX.ToString("0.0"), s.BeginY.ToString("0.0"), s.EndX.ToString("0.0"), s.EndY.ToString("0.0"),
          s.Line.Weight.ToString("0.00"), s.Line.DashStyle.ToString() }));
    menu.Items.Clear();
    AddMenu(menu.Items, app.CommandBars["Menu Bar"].Controls);
    ApplyVisibility();
  }

  /// <summary>The visible command-bar controls as menu items; popups become submenus, buttons raise Click.</summary>
  private void AddMenu(ToolStripItemCollection items, CommandBarControls controls)
  {
    foreach (CommandBarControl c in controls)
    {
      if (!c.Visible) continue;
      if (c.BeginGroup && items.Count > 0) items.Add(new ToolStripSeparator());
      ToolStripMenuItem item = new ToolStripMenuItem(c.Caption) { ToolTipText = c.TooltipText, Enabled = c.Enabled };
      if (c is CommandBarPopup p) AddMenu(item.DropDownItems, p.Controls);
      else if (c is CommandBarButton b) item.Click += (s, e) => Run(b.Execute);
      items.Add(item);
    }
  }

  private void ApplyVisibility()
  {
    foreach (KeyValuePair<RibbonItem, Action<bool>> v in visibility) v.Value(v.Key.Visible);
  }

  /// <summary>An own tab by its label; idMso "TabInsert" is the built-in Einfügen tab, shared by all add-ins.</summary>
  private void AddTab(Ribbon ribbon, RibbonItem tab)
  {
    string text = tab.IdMso == "TabInsert" ? "Einfügen" : tab.IdMso ?? tab.Label ?? tab.Id;
    TabPage page = tabs.TabPages.Cast<TabPage>().FirstOrDefault(t => t.Text == text);
    if (page == null)
    {
      tabs.TabPages.Add(page = new TabPage(text));
      page.Controls.Add(new FlowLayoutPanel { Dock = DockStyle.Fill, WrapContents = false });
    }
    foreach (RibbonItem group in tab.Items)
      page.Controls[0].Controls.Add(Group(ribbon, group));
  }

  private Control Group(Ribbon ribbon, RibbonItem group)
  {
    GroupBox box = new GroupBox { Text = group.Label, Height = 115 };
    FlowLayoutPanel panel = new FlowLayoutPanel { Location = new Point(4, 16), AutoSize = true, WrapContents = false };
    box.Controls.Add(panel);
    foreach (RibbonItem i in group.Items) panel.Controls.Add(Control(ribbon, i));
    box.Width = Math.Max(panel.PreferredSize.Width + 10, 80);
    Bind(group, v => box.Visible = v);
    return box;
  }

  /// <summary>A control of a group or box: box, button, split button (button + menu), menu or separator.</summary>
  private Control Control(Ribbon ribbon, RibbonItem i)
  {
    Control c;
    switch (i.Kind)
    {
      case "box":
        FlowLayoutPanel box = new FlowLayoutPanel { AutoSize = true, WrapContents = false, FlowDirection = i.BoxStyle == "vertical" ? FlowDirection.TopDown : FlowDirection.LeftToRight };
        foreach (RibbonItem sub in i.Items) box.Controls.Add(Control(ribbon, sub));
        c = box;
        break;
      case "button":
        c = new Button { Text = i.Label, AutoSize = true, AutoSizeMode = AutoSizeMode.GrowAndShrink };
        c.Click += (s, e) => Run(() => ribbon.Click(i));
        break;
      case "splitButton":
        FlowLayoutPanel split = new FlowLayoutPanel { AutoSize = true, WrapContents = false, Margin = Padding.Empty };
        RibbonItem button = i.Items.FirstOrDefault(x => x.Kind == "button" || x.Kind == "toggleButton");
        RibbonItem menuItem = i.Items.FirstOrDefault(x => x.Kind == "menu");
        if (button != null) split.Controls.Add(Control(ribbon, button));
        if (menuItem != null) split.Controls.Add(MenuButton(ribbon, menuItem, "▾"));
        c = split;
        break;
      case "menu":
        c = MenuButton(ribbon, i, i.Label + " ▾");
        break;
      default:
        c = new Label { Width = 2, Height = 60, BorderStyle = BorderStyle.Fixed3D };
        break;
    }
    Bind(i, v => c.Visible = v);
    return c;
  }

  /// <summary>A button opening the menu's buttons and separators.</summary>
  private Button MenuButton(Ribbon ribbon, RibbonItem menuItem, string text)
  {
    Button b = new Button { Text = text, AutoSize = true, AutoSizeMode = AutoSizeMode.GrowAndShrink };
    ContextMenuStrip strip = new ContextMenuStrip();
    AddMenuItems(ribbon, strip.Items, menuItem);
    b.Click += (s, e) => strip.Show(b, new Point(0, b.Height));
    return b;
  }

  private void AddMenuItems(Ribbon ribbon, ToolStripItemCollection items, RibbonItem menuItem)
  {
    foreach (RibbonItem i in menuItem.Items)
    {
      ToolStripItem t;
      if (i.Kind == "menu")
      {
        ToolStripMenuItem sub = new ToolStripMenuItem(i.Label);
        AddMenuItems(ribbon, sub.DropDownItems, i);
        t = sub;
      }
      else if (i.Kind == "button") t = new ToolStripMenuItem(i.Label, null, (s, e) => Run(() => ribbon.Click(i)));
      else t = new ToolStripSeparator();
      Bind(i, v => t.Available = v);
      items.Add(t);
    }
  }

  private void Bind(RibbonItem item, Action<bool> setVisible)
  {
    visibility.Add(new KeyValuePair<RibbonItem, Action<bool>>(item, setVisible));
    setVisible(item.Visible);
  }
}
