using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Xml.Linq;
using Extensibility;
using Microsoft.Win32;

namespace ObroVik.MSO
{
  /// <summary>
  /// The add-in module: Word's connection interface, its command bars and its ribbon.
  /// </summary>
  public class OBDELIXAddinModule : Component, IDTExtensibility2, Microsoft.Office.Core.IRibbonExtensibility, IConnectionPointContainer
  {
    private IContainer components;
    private readonly AddinEventsConnectionPoint eventsConnectionPoint;
    internal Microsoft.Office.Core.IRibbonUI ribbonUI;
    internal readonly Dictionary<string, OBDELIXRibbonControl> ribbonIds = new Dictionary<string, OBDELIXRibbonControl>();

    public OBDELIXAddinModule()
    {
      eventsConnectionPoint = new AddinEventsConnectionPoint(this);
    }

    public string AddinName { get; set; }
    public string Namespace { get; set; }
    public OBDELIXOfficeHostApp SupportedApps { get; set; }
    public object HostApplication { get; private set; }
    public AppDomain OBDELIXAppDomain { get { return AppDomain.CurrentDomain; } }

    public event EventHandler AddinInitialize;
    public event EventHandler AddinStartupComplete;
    public event EventHandler AddinBeginShutdown;
    public event EventHandler AddinFinalize;
    public event EventHandler<OBDELIXRibbonBeforeLoadEventArgs> OnRibbonBeforeLoad;

    public virtual IContainer GetContainer()
    {
      return components ?? (components = new Container());
    }

    #region Command bars

    /// <summary>
    /// Removes the temporary command-bar controls the module installed.
    /// </summary>
    public virtual void UninstallControls()
    {
      foreach (OBDELIXMainMenu menu in GetContainer().Components.OfType<OBDELIXMainMenu>())
        menu.Uninstall();
    }

    #endregion

    #region IDTExtensibility2

    public void OnConnection(object Application, ext_ConnectMode ConnectMode, object AddInInst, ref Array custom)
    {
      HostApplication = Application;
      ((Microsoft.Office.Core.COMAddIn)AddInInst).Object = this;
      Raise(AddinInitialize, "AddinInitialize");
    }

    public void OnStartupComplete(ref Array custom)
    {
      foreach (OBDELIXMainMenu menu in GetContainer().Components.OfType<OBDELIXMainMenu>())
        menu.Install(((Word._Application)HostApplication).CommandBars[menu.CommandBarName]);
      Raise(AddinStartupComplete, "AddinStartupComplete");
    }

    public void OnAddInsUpdate(ref Array custom)
    {
    }

    public void OnBeginShutdown(ref Array custom)
    {
      Raise(AddinBeginShutdown, "AddinBeginShutdown");
    }

    public void OnDisconnection(ext_DisconnectMode RemoveMode, ref Array custom)
    {
      Raise(AddinFinalize, "AddinFinalize");
      UninstallControls();
      Dispose();
    }

    private void Raise(EventHandler handler, string name)
    {
      handler?.Invoke(this, EventArgs.Empty);
      eventsConnectionPoint.Raise(name, EventArgs.Empty);
    }

    protected override void Dispose(bool disposing)
    {
      if (disposing)
        GetContainer().Dispose();
      base.Dispose(disposing);
    }

    #endregion

    #region Ribbon

    public string GetCustomUI(string RibbonID)
    {
      OBDELIXRibbons ribbon = RibbonID == "Microsoft.Word.Document" ? OBDELIXRibbons.obdelixWordDocument : 0;
      ribbonIds.Clear();
      XElement customUI = new XElement(OBDELIXRibbonControl.ns + "customUI",
        new XAttribute("onLoad", "OBDELIXRibbon_OnLoad"),
        string.IsNullOrEmpty(Namespace) ? null : new XAttribute(XNamespace.Xmlns + "shared", Namespace),
        new XElement(OBDELIXRibbonControl.ns + "ribbon",
          new XElement(OBDELIXRibbonControl.ns + "tabs",
            OBDELIXRibbonControl.ToXml(GetContainer().Components.OfType<OBDELIXRibbonTab>(), this, ribbon))));
      OBDELIXRibbonBeforeLoadEventArgs e = new OBDELIXRibbonBeforeLoadEventArgs { Xml = customUI.ToString() };
      OnRibbonBeforeLoad?.Invoke(this, e);
      return e.Xml;
    }

    public void OBDELIXRibbon_OnLoad(Microsoft.Office.Core.IRibbonUI ribbon)
    {
      ribbonUI = ribbon;
    }

    public void OBDELIXRibbon_OnAction(Microsoft.Office.Core.IRibbonControl control)
    {
      ((OBDELIXRibbonButton)ribbonIds[LocalId(control)]).RaiseOnClick(new RibbonControl(control), false);
    }

    public bool OBDELIXRibbon_GetVisible(Microsoft.Office.Core.IRibbonControl control)
    {
      return ((OBDELIXRibbonGroup)ribbonIds[LocalId(control)]).Visible;
    }

    private static string LocalId(Microsoft.Office.Core.IRibbonControl control)
    {
      return control.Id.Substring(control.Id.IndexOf(':') + 1);
    }

    #endregion

    #region Registration

    public static void OBDELIXRegister(Type t)
    {
      using (OBDELIXAddinModule module = (OBDELIXAddinModule)Activator.CreateInstance(t))
      using (RegistryKey key = Registry.CurrentUser.CreateSubKey(AddinKeyPath(t)))
      {
        key.SetValue("FriendlyName", module.AddinName);
        key.SetValue("LoadBehavior", 3);
      }
    }

    public static void OBDELIXUnregister(Type t)
    {
      Registry.CurrentUser.DeleteSubKeyTree(AddinKeyPath(t), false);
    }

    internal static string AddinKeyPath(Type t)
    {
      return @"Software\Microsoft\Office\Word\Addins\" + Marshal.GenerateProgIdForType(t);
    }

    #endregion

    #region IConnectionPointContainer

    public void EnumConnectionPoints(out IEnumConnectionPoints ppEnum)
    {
      throw new NotImplementedException();
    }

    public void FindConnectionPoint(ref Guid riid, out IConnectionPoint ppCP)
    {
      ppCP = riid == AddinEventsConnectionPoint.IID ? eventsConnectionPoint : null;
    }

    #endregion
  }

  /// <summary>
  /// The connection point of the module's events: it calls the sink's method of the event's name,
  /// as late binding does.
  /// </summary>
  internal class AddinEventsConnectionPoint : IConnectionPoint
  {
    internal static readonly Guid IID = new Guid("441D6D15-71C6-43f7-89AF-B56EA1516DAE");
    private readonly OBDELIXAddinModule module;
    private readonly Dictionary<int, object> sinks = new Dictionary<int, object>();
    private int lastCookie;

    internal AddinEventsConnectionPoint(OBDELIXAddinModule module)
    {
      this.module = module;
    }

    internal void Raise(string name, EventArgs e)
    {
      foreach (object sink in sinks.Values.ToArray())
        sink.GetType().GetMethod(name, BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic)?.Invoke(sink, new object[] { module, e });
    }

    public void Advise(object pUnkSink, out int pdwCookie)
    {
      sinks.Add(pdwCookie = ++lastCookie, pUnkSink);
    }

    public void Unadvise(int dwCookie)
    {
      sinks.Remove(dwCookie);
    }

    public void GetConnectionInterface(out Guid pIID)
    {
      pIID = IID;
    }

    public void GetConnectionPointContainer(out IConnectionPointContainer ppCPC)
    {
      ppCPC = module;
    }

    public void EnumConnections(out IEnumConnections ppEnum)
    {
      throw new NotImplementedException();
    }
  }

  public class OBDELIXRibbonBeforeLoadEventArgs : EventArgs
  {
    public string Xml { get; set; }
  }

  /// <summary>
  /// The ribbon control a callback came from.
  /// </summary>
  public interface IRibbonControl
  {
    string Id { get; }
    object Context { get; }
    string Tag { get; }
  }

  internal class RibbonControl : IRibbonControl
  {
    private readonly Microsoft.Office.Core.IRibbonControl control;

    internal RibbonControl(Microsoft.Office.Core.IRibbonControl control)
    {
      this.control = control;
    }

    public string Id { get { return control.Id; } }
    public object Context { get { return control.Context; } }
    public string Tag { get { return control.Tag; } }
  }
}
