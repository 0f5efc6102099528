// Stand-in for Word: the part of Word's object model the add-in calls, holding real state.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing.Printing;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Windows.Forms;
using Microsoft.Office.Core;

namespace Word
{
  public enum WdProtectionType { wdNoProtection = -1, wdAllowOnlyFormFields = 2 }
  public enum WdSpecialPane { wdPaneNone = 0 }
  public enum WdViewType { wdPrintView = 3, wdPageView = 3 }
  public enum WdSeekView { wdSeekMainDocument = 0, wdSeekPrimaryHeader = 1, wdSeekCurrentPageHeader = 9 }
  public enum WdHeaderFooterIndex { wdHeaderFooterPrimary = 1, wdHeaderFooterFirstPage = 2 }
  public enum WdUnits { wdStory = 6 }
  public enum WdRelativeHorizontalPosition { wdRelativeHorizontalPositionPage = 1 }
  public enum WdRelativeVerticalPosition { wdRelativeVerticalPositionPage = 1 }
  public enum WdWordDialog { wdDialogFilePageSetup = 178 }
  public enum WdPaperSize { wdPaperA4 = 7 }

  /// <summary>The application; Application is the class the host creates, _Application the interface name casts use.</summary>
  public abstract class _Application
  {
    public string Version { get; set; } = "14.0";
    public string Name => "Microsoft Word";
    public string ActivePrinter { get; set; } = new PrinterSettings().PrinterName + " on Ne00:";
    public bool ScreenUpdating { get; set; } = true;
    public bool ShowWindowsInTaskbar { get; set; } = true;
    public Documents Documents { get; }
    public Windows Windows { get; }
    public Selection Selection { get; } = new Selection();
    public Template NormalTemplate { get; } = new Template();
    public Dialogs Dialogs { get; } = new Dialogs();
    public CommandBars CommandBars { get; } = new CommandBars();
    public COMAddIns COMAddIns { get; } = new COMAddIns();

    protected _Application()
    {
      Documents = new Documents(this);
      Windows = new Windows(Documents);
      Documents.Add();
    }

    public Document ActiveDocument => Documents.Count > 0 ? Documents[Documents.Count] : throw NoDocument();
    public Window ActiveWindow => ActiveDocument.ActiveWindow;
    public float CentimetersToPoints(float Centimeters) => Centimeters * 72f / 2.54f;
    public float PointsToCentimeters(float Points) => Points * 2.54f / 72f;

    internal static COMException NoDocument() =>
      new COMException("Dieser Befehl ist nicht verfügbar, weil kein Dokument geöffnet ist.", unchecked((int)0x800A1098));
  }

  /// <summary>Word's application object; its connection points keep the event sinks that advise on them.</summary>
  public class Application : _Application, IConnectionPointContainer
  {
    private readonly Dictionary<Guid, EventsPoint> points = new Dictionary<Guid, EventsPoint>();

    public void FindConnectionPoint(ref Guid riid, out IConnectionPoint ppCP)
    {
      if (!points.TryGetValue(riid, out EventsPoint point)) points[riid] = point = new EventsPoint(this, riid);
      ppCP = point;
    }

    public void EnumConnectionPoints(out IEnumConnectionPoints ppenum) => throw new NotImplementedException();
  }

  internal class EventsPoint : IConnectionPoint
  {
    private readonly IConnectionPointContainer owner;
    private readonly Guid iid;
    internal readonly Dictionary<int, object> Sinks = new Dictionary<int, object>();
    private int cookies;
    internal EventsPoint(IConnectionPointContainer owner, Guid iid) { this.owner = owner; this.iid = iid; }
    public void GetConnectionInterface(out Guid pIID) => pIID = iid;
    public void GetConnectionPointContainer(out IConnectionPointContainer ppCPC) => ppCPC = owner;
    public void Advise(object pUnkSink, out int pdwCookie) => Sinks[pdwCookie = ++cookies] = pUnkSink;
    public void Unadvise(int dwCookie) => Sinks.Remove(dwCookie);
    public void EnumConnections(out IEnumConnections ppEnum) => throw new NotImplementedException();
  }

  public class Documents : IEnumerable
  {
    internal readonly List<Document> list = new List<Document>();
    private readonly _Application app;
    private int created;
    internal Documents(_Application app) { this.app = app; }
    public int Count => list.Count;
    public Document this[int Index] => list[Index - 1];
    public IEnumerator GetEnumerator() => list.GetEnumerator();

    public Document Add()
    {
      Document d = new Document(app, "Dokument" + ++created);
      list.Add(d);
      return d;
    }
  }

  public class Document
  {
    private readonly _Application app;
    internal Document(_Application app, string name)
    {
      this.app = app;
      Name = name;
      ActiveWindow = new Window(this);
      Sections = new Sections(app);
    }
    public string Name { get; }
    public Window ActiveWindow { get; }
    public Sections Sections { get; }
    public PageSetup PageSetup => Sections[1].PageSetup;
    public WdProtectionType ProtectionType { get; set; } = WdProtectionType.wdNoProtection;
    public Envelope Envelope { get; } = new Envelope();
    public void Close() => app.Documents.list.Remove(this);
  }

  public class Envelope { }

  public class Windows : IEnumerable
  {
    private readonly Documents documents;
    internal Windows(Documents documents) { this.documents = documents; }
    public int Count => documents.Count;
    public Window this[int Index] => documents[Index].ActiveWindow;
    public IEnumerator GetEnumerator() { foreach (Document d in documents) yield return d.ActiveWindow; }
  }

  public class Window
  {
    private readonly Document document;
    internal Window(Document document)
    {
      this.document = document;
      Panes = new Panes(this);
    }
    public string Caption => document.Name;
    public View View { get; } = new View();
    public Panes Panes { get; }
    public Pane ActivePane => Panes[1];
    public bool EnvelopeVisible { get; set; }
  }

  public class Panes : IEnumerable
  {
    internal readonly List<Pane> list = new List<Pane>();
    internal Panes(Window window) { list.Add(new Pane(window, this)); }
    public int Count => list.Count;
    public Pane this[int Index] => list[Index - 1];
    public IEnumerator GetEnumerator() => list.GetEnumerator();
  }

  public class Pane
  {
    private readonly Window window;
    private readonly Panes panes;
    internal Pane(Window window, Panes panes) { this.window = window; this.panes = panes; }
    public View View => window.View;
    public void Close() => panes.list.Remove(this);
  }

  public class View
  {
    public WdViewType Type { get; set; } = WdViewType.wdPrintView;
    public WdSpecialPane SplitSpecial { get; set; } = WdSpecialPane.wdPaneNone;
    public WdSeekView SeekView { get; set; } = WdSeekView.wdSeekMainDocument;
  }

  public class Sections : IEnumerable
  {
    private readonly List<Section> list = new List<Section>();
    internal Sections(_Application app) { list.Add(new Section(app)); }
    public int Count => list.Count;
    public Section this[int Index] => list[Index - 1];
    public IEnumerator GetEnumerator() => list.GetEnumerator();
  }

  public class Section
  {
    internal Section(_Application app) { Headers = new HeadersFooters(app); }
    public PageSetup PageSetup { get; } = new PageSetup();
    public HeadersFooters Headers { get; }
  }

  /// <summary>Starts at A4 in points.</summary>
  public class PageSetup
  {
    public WdPaperSize PaperSize { get; set; } = WdPaperSize.wdPaperA4;
    public float PageWidth { get; set; } = 21f * 72f / 2.54f;
    public float PageHeight { get; set; } = 29.7f * 72f / 2.54f;
    public int DifferentFirstPageHeaderFooter { get; set; }
  }

  public class HeadersFooters
  {
    private readonly HeaderFooter primary, firstPage;
    internal HeadersFooters(_Application app)
    {
      primary = new HeaderFooter(app);
      firstPage = new HeaderFooter(app);
    }
    public HeaderFooter this[WdHeaderFooterIndex Index] => Index == WdHeaderFooterIndex.wdHeaderFooterFirstPage ? firstPage : primary;
  }

  public class HeaderFooter
  {
    internal HeaderFooter(_Application app) { Shapes = new Shapes(app); }
    public Shapes Shapes { get; }
  }

  public class Shapes : IEnumerable
  {
    internal readonly List<Shape> list = new List<Shape>();
    private readonly _Application app;
    private int created;
    internal Shapes(_Application app) { this.app = app; }
    public int Count => list.Count;
    public IEnumerator GetEnumerator() => list.GetEnumerator();

    /// <summary>By name or 1-based index; a missing name fails as in Word.</summary>
    public Shape this[object Index] => Index is string name
      ? list.Find(s => s.Name == name) ?? throw new COMException("Das Element mit dem angegebenen Namen wurde nicht gefunden.", unchecked((int)0x80070057))
      : list[Convert.ToInt32(Index) - 1];

    public Shape AddLine(float BeginX, float BeginY, float EndX, float EndY, object Anchor = null)
    {
      Shape s = new Shape(app, this, "Line " + ++created, BeginX, BeginY, EndX, EndY);
      list.Add(s);
      return s;
    }
  }

  /// <summary>A line shape; BeginX/BeginY/EndX/EndY are the points AddLine was given.</summary>
  public class Shape
  {
    private readonly _Application app;
    private readonly Shapes shapes;
    internal Shape(_Application app, Shapes shapes, string name, float x1, float y1, float x2, float y2)
    {
      this.app = app;
      this.shapes = shapes;
      Name = name;
      BeginX = x1; BeginY = y1; EndX = x2; EndY = y2;
    }
    public string Name { get; set; }
    public float BeginX { get; }
    public float BeginY { get; }
    public float EndX { get; }
    public float EndY { get; }
    public WdRelativeHorizontalPosition RelativeHorizontalPosition { get; set; }
    public WdRelativeVerticalPosition RelativeVerticalPosition { get; set; }
    public int LockAnchor { get; set; }
    public LineFormat Line { get; } = new LineFormat();
    public ShadowFormat Shadow { get; } = new ShadowFormat();
    public void Select(object Replace = null) => app.Selection.Shape = this;

    public void Delete()
    {
      shapes.list.Remove(this);
      if (app.Selection.Shape == this) app.Selection.Shape = null;
    }
  }

  public class LineFormat
  {
    public float Weight { get; set; } = 0.75f;
    public float Transparency { get; set; }
    public MsoLineDashStyle DashStyle { get; set; } = MsoLineDashStyle.msoLineSolid;
    public MsoLineStyle Style { get; set; } = MsoLineStyle.msoLineSingle;
  }

  public class ShadowFormat
  {
    public MsoTriState Visible { get; set; } = MsoTriState.msoFalse;
  }

  /// <summary>The selected shape, or null for the insertion point (the documents hold no text).</summary>
  public class Selection
  {
    public Shape Shape { get; internal set; }

    public int HomeKey(object Unit = null, object Extend = null)
    {
      Shape = null;
      return 0;
    }
  }

  public class Template
  {
    public bool Saved { get; set; }
  }

  public class Dialogs
  {
    public Dialog this[WdWordDialog Index] => new Dialog(Index);
  }

  /// <summary>A built-in dialog: Show() shows a plain modal window naming it; -1 on OK, 0 on Cancel.</summary>
  public class Dialog
  {
    internal Dialog(WdWordDialog type) { Type = type; }
    public WdWordDialog Type { get; }
    public int Tab { get; set; }

    public int Show(object TimeOut = null)
    {
      using (Form f = new Form { Text = Type + " (Tab " + Tab + ")", Width = 320, Height = 140, StartPosition = FormStartPosition.CenterScreen })
      {
        Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Left = 60, Top = 40 };
        Button cancel = new Button { Text = "Abbrechen", DialogResult = DialogResult.Cancel, Left = 160, Top = 40 };
        f.Controls.AddRange(new Control[] { new Label { Text = f.Text, AutoSize = true, Left = 20, Top = 12 }, ok, cancel });
        f.AcceptButton = ok;
        f.CancelButton = cancel;
        return f.ShowDialog() == DialogResult.OK ? -1 : 0;
      }
    }
  }
}
