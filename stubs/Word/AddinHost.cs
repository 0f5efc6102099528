// Stand-in for Word: Word's part in loading COM add-ins and their ribbon, without a window.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Xml.Linq;
using Extensibility;
using Microsoft.Office.Core;
using Microsoft.Win32;

namespace Word
{
  /// <summary>
  /// Registers add-in assemblies, loads the add-ins registered for Word with LoadBehavior 3 by
  /// ProgId, connects them to Application and shuts them down, in Word's order.
  /// </summary>
  public class AddinHost
  {
    public class Addin
    {
      public object Instance;
      public COMAddIn ComAddIn;
      public string CustomUI;
      public Ribbon Ribbon;
    }

    /// <summary>How the host shows an error (a MessageBox); tests may replace it.</summary>
    public static Action<string> ShowError = m => MessageBox.Show(m, "Microsoft Word", MessageBoxButtons.OK, MessageBoxIcon.Error);

    public readonly Application Application = new Application();
    public readonly List<Addin> Addins = new List<Addin>();
    private Array custom = new object[0];

    /// <summary>Runs each [ComRegisterFunction] method of the assembly with its type, as COM registration does.</summary>
    public static void Register(Assembly assembly)
    {
      foreach (Type t in assembly.GetTypes())
        foreach (MethodInfo m in t.GetMethods(BindingFlags.Static | BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.DeclaredOnly))
          if (m.IsDefined(typeof(ComRegisterFunctionAttribute), false))
            m.Invoke(null, new object[] { t });
    }

    /// <summary>
    /// Creates each add-in of HKCU\Software\Microsoft\Office\Word\Addins with LoadBehavior 3 by its
    /// ProgId (searched in the given assemblies, then in the .dll files beside Word.dll), lists it in
    /// COMAddIns and calls OnConnection (ProgIds compare without case, as in COM: Mono's registry keeps key names in lower case); from version 12 on it asks GetCustomUI and loads the ribbon.
    /// </summary>
    public void Connect(params Assembly[] assemblies)
    {
      using (RegistryKey addins = Registry.CurrentUser.OpenSubKey(@"Software\Microsoft\Office\Word\Addins"))
        foreach (string progId in addins?.GetSubKeyNames() ?? new string[0])
          using (RegistryKey key = addins.OpenSubKey(progId))
          {
            if (Convert.ToInt32(key.GetValue("LoadBehavior", 0)) != 3) continue;
            Type type = FindProgId(progId, assemblies);
            COMAddIn comAddIn = new COMAddIn { Description = (string)(key.GetValue("FriendlyName") ?? key.GetValue("Description")), ProgId = type != null ? Marshal.GenerateProgIdForType(type) : progId, Guid = type?.GUID.ToString("B").ToUpper(), Connect = type != null };
            Application.COMAddIns.list.Add(comAddIn);
            if (type == null) continue;
            Addin a = new Addin { Instance = Activator.CreateInstance(type), ComAddIn = comAddIn };
            Addins.Add(a);
            ((IDTExtensibility2)a.Instance).OnConnection(Application, ext_ConnectMode.ext_cm_Startup, comAddIn, ref custom);
            if (int.Parse(Application.Version.Split('.')[0]) < 12 || !(a.Instance is IRibbonExtensibility r)) continue;
            a.CustomUI = r.GetCustomUI("Microsoft.Word.Document");
            try { a.Ribbon = new Ribbon(a.Instance, a.CustomUI, Application); }
            catch (Exception e) { ShowError("Fehler im benutzerdefinierten UI-XML von '" + progId + "': " + e.Message); }
          }
    }

    private static Type FindProgId(string progId, Assembly[] assemblies)
    {
      string folder = Path.GetDirectoryName(typeof(AddinHost).Assembly.Location);
      foreach (Assembly a in assemblies.Concat(Directory.GetFiles(folder, "*.dll").Select(Assembly.LoadFrom)))
        foreach (Type t in a.GetExportedTypes())
          if (string.Equals(t.GetCustomAttribute<ProgIdAttribute>()?.Value, progId, StringComparison.OrdinalIgnoreCase))
            return t;
      return null;
    }

    /// <summary>OnAddInsUpdate, then OnStartupComplete, for each connected add-in.</summary>
    public void StartupComplete()
    {
      foreach (Addin a in Addins) ((IDTExtensibility2)a.Instance).OnAddInsUpdate(ref custom);
      foreach (Addin a in Addins) ((IDTExtensibility2)a.Instance).OnStartupComplete(ref custom);
    }

    /// <summary>OnBeginShutdown, then OnDisconnection(ext_dm_HostShutdown), for each connected add-in.</summary>
    public void Shutdown()
    {
      foreach (Addin a in Addins) ((IDTExtensibility2)a.Instance).OnBeginShutdown(ref custom);
      foreach (Addin a in Addins) ((IDTExtensibility2)a.Instance).OnDisconnection(ext_DisconnectMode.ext_dm_HostShutdown, ref custom);
    }
  }

  /// <summary>
  /// An add-in's ribbon as Office loads it from the customUI XML: calls onLoad with itself as
  /// IRibbonUI, reads getVisible (again on Invalidate) and runs onAction, by name on the add-in.
  /// A failing callback is shown through AddinHost.ShowError.
  /// </summary>
  public class Ribbon : IRibbonUI
  {
    private static readonly string[] namespaces = { "http://schemas.microsoft.com/office/2006/01/customui", "http://schemas.microsoft.com/office/2009/07/customui" };
    private readonly object addin;
    private readonly _Application app;
    public readonly List<RibbonItem> Tabs;
    public event EventHandler Invalidated;

    public Ribbon(object addin, string xml, _Application app)
    {
      this.addin = addin;
      this.app = app;
      XElement root = XElement.Parse(xml);
      if (root.Name.LocalName != "customUI" || !namespaces.Contains(root.Name.NamespaceName))
        throw new FormatException("Das Stammelement ist nicht customUI eines bekannten Namespaces: " + root.Name);
      Tabs = root.Descendants(root.Name.Namespace + "tab").Select(e => new RibbonItem(this, e)).ToList();
      string onLoad = (string)root.Attribute("onLoad");
      if (onLoad != null) Call(onLoad, this);
      Invalidate();
    }

    internal object Context => app.Documents.Count > 0 ? app.ActiveWindow : null;

    public IEnumerable<RibbonItem> All => Tabs.SelectMany(t => t.All);
    public RibbonItem Find(string id) => All.FirstOrDefault(i => i.Id == id);

    public void Invalidate() => Reread(All);
    public void InvalidateControl(string ControlID) => Reread(All.Where(i => i.Id == ControlID));

    /// <summary>Runs the item's onAction, if it has one, as a click does.</summary>
    public void Click(RibbonItem item)
    {
      if (item.OnAction != null) Call(item.OnAction, item);
    }

    private void Reread(IEnumerable<RibbonItem> items)
    {
      foreach (RibbonItem i in items.Where(i => i.GetVisible != null).ToList())
        i.Visible = Call(i.GetVisible, i) as bool? ?? i.Visible;
      Invalidated?.Invoke(this, EventArgs.Empty);
    }

    private object Call(string callback, params object[] args)
    {
      try { return addin.GetType().InvokeMember(callback, BindingFlags.InvokeMethod | BindingFlags.Public | BindingFlags.Instance, null, addin, args); }
      catch (Exception e)
      {
        ShowError(callback, (e as TargetInvocationException)?.InnerException ?? e);
        return null;
      }
    }

    private static void ShowError(string callback, Exception e) =>
      AddinHost.ShowError("Das Makro bzw. der Rückruf '" + callback + "' konnte nicht ausgeführt werden: " + e.Message);
  }

  /// <summary>An element of the customUI XML (tab, group, box, button, splitButton, menu, separator, ...), given to callbacks as IRibbonControl.</summary>
  public class RibbonItem : IRibbonControl
  {
    private readonly Ribbon ribbon;

    internal RibbonItem(Ribbon ribbon, XElement e)
    {
      this.ribbon = ribbon;
      Kind = e.Name.LocalName;
      string idQ = (string)e.Attribute("idQ");
      Id = (string)e.Attribute("id") ?? idQ?.Substring(idQ.IndexOf(':') + 1);
      IdMso = (string)e.Attribute("idMso");
      Label = (string)e.Attribute("label");
      Tag = (string)e.Attribute("tag");
      OnAction = (string)e.Attribute("onAction");
      GetVisible = (string)e.Attribute("getVisible");
      BoxStyle = (string)e.Attribute("boxStyle");
      Visible = (string)e.Attribute("visible") != "false";
      Items = e.Elements().Select(c => new RibbonItem(ribbon, c)).ToList();
    }

    public string Kind { get; }
    public string Id { get; }
    public string IdMso { get; }
    public string Label { get; }
    public string Tag { get; }
    public string OnAction { get; }
    public string GetVisible { get; }
    public string BoxStyle { get; }
    public bool Visible { get; internal set; }
    public List<RibbonItem> Items { get; }
    public object Context => ribbon.Context;
    public IEnumerable<RibbonItem> All => new[] { this }.Concat(Items.SelectMany(i => i.All));
  }
}
