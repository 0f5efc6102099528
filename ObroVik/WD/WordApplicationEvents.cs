/*
 * Receives Word application events as a COM sink and forwards them to the task-pane manager. The
 * base class holds the manager and a wrapper around the Word application object, and supplies one
 * protected Do method per event; two sealed subclasses implement the event interfaces of two Word
 * generations and call those methods. Only document change, window activation and
 * document-before-close reach the manager, while the other Do methods check the manager and take
 * no action. Sink methods that receive a document or selection release it in a finally block after
 * the Do method returns, so the release happens even when handling throws.
 */
using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;

using ObroVik.Extensions;

namespace ObroVik.WD
{
  /// <summary>
  /// With ClassInterfaceType.None no class interface is generated, so COM sees this type only
  /// through the event interfaces its subclasses implement.
  /// </summary>
  [ClassInterface(ClassInterfaceType.None)]
  internal class WordApplicationEvents : System.IDisposable
  {
    #region protected and internal fields
    /// <summary>
    /// The manager that receives forwarded events; Dispose sets it to null, after which the guarded
    /// Do methods do nothing.
    /// </summary>
    protected OBDELIXWordTaskPanesManager eventsHandler = null;
    /// <summary>
    /// Created from the raw application object in the constructor and owned by this instance; the
    /// base Dispose disposes it.
    /// </summary>
    protected WordApplicationWrapper wordApplication = null;
    #endregion

    #region public constructor
    public WordApplicationEvents(OBDELIXWordTaskPanesManager eventsHandler,
        object WordApplication)
    {
      this.eventsHandler = eventsHandler;
      wordApplication = new WordApplicationWrapper(WordApplication);
    }
    #endregion

    #region IDisposable Members
    /// <summary>
    /// Clears the manager first and then disposes the wrapper; a second call finds the wrapper
    /// already null and skips it.
    /// </summary>
    public virtual void Dispose()
    {
      eventsHandler = null;
      if (wordApplication != null)
      {
        wordApplication.Dispose();
        wordApplication = null;
      }
    }
    #endregion

    #region public fields
    public OBDELIXWordTaskPanesManager FormsManager
    {
      get
      {
        // Returns the same reference as eventsHandler, so it is null after Dispose.
        // DoDocumentChange and DoWindowActivate need it to be non-null, because WordContextArgs
        // reads its WordApplication.
        return eventsHandler;
      }
    }
    #endregion

    #region protected methods for working with events
    protected void DoStartup()
    {
      if (eventsHandler != null)
      {
      }
    }

    protected void DoQuit()
    {
      if (eventsHandler != null)
      {
      }
    }

    /// <summary>
    /// Each change builds a fresh context from the currently active Word window and document, and
    /// disposes it when the manager's handler returns, so the manager must not hold on to the args
    /// beyond the call.
    /// </summary>
    protected void DoDocumentChange()
    {
      using (WordContextArgs ContextArgs = new WordContextArgs(FormsManager))
      {
        eventsHandler.DoDocumentChange(ContextArgs);
      }
    }

    protected void DoDocumentOpen(object doc)
    {
      if (eventsHandler != null)
      {
      }
    }

    /// <summary>
    /// Before a document closes, the manager refreshes its show-in-taskbar flag; cancel is left as
    /// received.
    /// </summary>
    protected void DoDocumentBeforeClose(object doc, ref bool cancel)
    {
      if (eventsHandler != null)
      {
        eventsHandler.UpdateShowWindowsInTaskbarFlag();
      }
    }

    protected void DoDocumentBeforePrint(object doc, ref bool cancel)
    {
      if (eventsHandler != null)
      {
      }
    }

    protected void DoDocumentBeforeSave(object doc, ref bool saveAsUI, ref bool cancel)
    {
      if (eventsHandler != null)
      {
      }
    }

    protected void DoNewDocument(object doc)
    {
      if (eventsHandler != null)
      {
      }
    }

    /// <summary>
    /// Uses the same context pattern as DoDocumentChange; doc and wn are not passed on, because the
    /// context reads the active document and window itself.
    /// </summary>
    protected void DoWindowActivate(object doc, object wn)
    {
      using (WordContextArgs ContextArgs = new WordContextArgs(FormsManager))
      {
        eventsHandler.DoWindowActivate(ContextArgs);
      }
    }

    protected void DoWindowDeactivate(object doc, object wn)
    {
      // Gathers the active Word window's handle and caption, plus the caption of the deactivated
      // window, into a status string.
      IntPtr wnd = WindowsAPI.GetActiveWindow(Globals.WordWindowClassName);
      string status = string.Format(" APIActiveWindow = {0:X};", (int)wnd);
      status += string.Format("APICaption = {0}", WindowsAPI.GetWindowText(wnd));
      // The deactivated window is wrapped only long enough to read its caption and is disposed
      // straight after.
      using (WindowWrapper WindowDeactivate = new WindowWrapper(wn, false, false))
      {
        status += string.Format("WinCapt = {0}", WindowDeactivate.Caption);
      }

      if (eventsHandler != null)
      {
      }
    }

    protected void DoWindowSelectionChange(object sel)
    {
      if (eventsHandler != null)
      {
      }
    }

    protected void DoWindowBeforeRightClick(object sel, ref bool cancel)
    {
      if (eventsHandler != null)
      {
      }
    }

    protected void DoWindowBeforeDoubleClick(object sel, ref bool cancel)
    {
      if (eventsHandler != null)
      {
      }
    }

    protected void DoEPostagePropertyDialog(object document)
    {
      if (eventsHandler != null)
      {
      }
    }

    protected void DoEPostageInsert(object document)
    {
      if (eventsHandler != null)
      {
      }
    }

    protected void DoMailMergeAfterMerge(object document, object documentResult)
    {
      if (eventsHandler != null)
      {
      }
    }

    protected void DoMailMergeAfterRecordMerge(object document)
    {
      if (eventsHandler != null)
      {
      }
    }

    protected void DoMailMergeBeforeMerge(object document, long startRecord, 
      long endRecord, ref bool cancel)
    {
      if (eventsHandler != null)
      {
      }
    }

    protected void DoMailMergeBeforeRecordMerge(object document, ref bool cancel)
    {
      if (eventsHandler != null)
      {
      }
    }

    protected void DoMailMergeDataSourceLoad(object document)
    {
      if (eventsHandler != null)
      {
      }
    }

    protected void DoMailMergeDataSourceValidate(object document, ref bool handled)
    {
      if (eventsHandler != null)
      {
      }
    }

    protected void DoMailMergeWizardSendToCustom(object document)
    {
      if (eventsHandler != null)
      {
      }
    }

    protected void DoMailMergeWizardStateChange(object document, ref int fromState, 
      ref int toState, ref bool handled)
    {
      if (eventsHandler != null)
      {
      }
    }

    protected void DoWindowSize(object document, object window)
    {
      if (eventsHandler != null)
      {
      }
    }

    protected void DoXMLSelectionChange(object selection, object oldXMLNode, 
      object newXMLNode, ref long reason)
    {
      if (eventsHandler != null)
      {
      }
    }

    protected void DoXMLValidationError(object xmlNode)
    {
      if (eventsHandler != null)
      {
      }
    }

    protected void DoDocumentSync(object document, OBDELIXSyncEventType syncEventType)
    {
      if (eventsHandler != null)
      {
      }
    }

    protected void DoEPostageInsertEx(object document, 
      int cpDeliveryAddrStart, int cpDeliveryAddrEnd,
      int cpReturnAddrStart, int cpReturnAddrEnd, 
      int xaWidth, int yaHeight,
      string bstrPrinterName, string bstrPaperFeed, bool fPrint, ref bool fCancel)
    {
      if (eventsHandler != null)
      {
      }
    }

    protected void DoMailMergeDataSourceValidate2(object doc, ref bool handled)
    {
      if (eventsHandler != null)
      {
      }
    }

    #endregion
  }

  #region WordApplicationEvents2000
  /// <summary>
  /// Sink for the older event interface, covering document, window and selection events. Its
  /// Dispose override only clears the manager reference.
  /// </summary>
  [ClassInterface(ClassInterfaceType.None)]
  internal sealed class WordApplicationEvents2000 : WordApplicationEvents, 
    IWordApplicationEvents2, System.IDisposable
  {
    public WordApplicationEvents2000(OBDELIXWordTaskPanesManager eventsHandler,
        object WordApplication)
      : base(eventsHandler, WordApplication)
    {
    }

    public override void Dispose()
    {
      // Only the manager reference is cleared here; the base Dispose is not called.
      eventsHandler = null;
    }

    /// <summary>
    /// Startup and Quit receive no COM arguments, so there is nothing to release.
    /// </summary>
    void IWordApplicationEvents2.Startup()
    {
      DoStartup();
    }

    void IWordApplicationEvents2.Quit()
    {
      DoQuit();
    }

    void IWordApplicationEvents2.DocumentChange()
    {
      DoDocumentChange();
    }

    void IWordApplicationEvents2.DocumentOpen(object doc)
    {
      // The finally block releases the document after handling even if the handler throws; the
      // same pattern repeats in the methods below.
      try
      {
        DoDocumentOpen(doc);
      }
      finally
      {
        Globals.ReleaseComObject(doc);
      }
    }

    void IWordApplicationEvents2.DocumentBeforeClose(object doc, ref bool cancel)
    {
      try
      {
        DoDocumentBeforeClose(doc, ref cancel);
      }
      finally
      {
        Globals.ReleaseComObject(doc);
      }
    }

    void IWordApplicationEvents2.DocumentBeforePrint(object doc, ref bool cancel)
    {
      try
      {
        DoDocumentBeforePrint(doc, ref cancel);
      }
      finally
      {
        Globals.ReleaseComObject(doc);
      }
    }

    void IWordApplicationEvents2.DocumentBeforeSave(object doc, ref bool saveAsUI, ref bool cancel)
    {
      try
      {
        DoDocumentBeforeSave(doc, ref saveAsUI, ref cancel);
      }
      finally
      {
        Globals.ReleaseComObject(doc);
      }
    }

    void IWordApplicationEvents2.NewDocument(object doc)
    {
      try
      {
        DoNewDocument(doc);
      }
      finally
      {
        Globals.ReleaseComObject(doc);
      }
    }

    /// <summary>
    /// Only the document is released here; the window argument is passed on as received.
    /// </summary>
    void IWordApplicationEvents2.WindowActivate(object doc, object wn)
    {
      try
      {
        DoWindowActivate(doc, wn);
      }
      finally
      {
        Globals.ReleaseComObject(doc);
      }
    }

    void IWordApplicationEvents2.WindowDeactivate(object doc, object wn)
    {
      try
      {
        DoWindowDeactivate(doc, wn);
      }
      finally
      {
        Globals.ReleaseComObject(doc);
      }
    }

    /// <summary>
    /// Selection events release the selection object in place of a document.
    /// </summary>
    void IWordApplicationEvents2.WindowSelectionChange(object sel)
    {
      try
      {
        DoWindowSelectionChange(sel);
      }
      finally
      {
        Globals.ReleaseComObject(sel);
      }
    }

    void IWordApplicationEvents2.WindowBeforeRightClick(object sel, ref bool cancel)
    {
      try
      {
        DoWindowBeforeRightClick(sel, ref cancel);
      }
      finally
      {
        Globals.ReleaseComObject(sel);
      }
    }

    void IWordApplicationEvents2.WindowBeforeDoubleClick(object sel, ref bool cancel)
    {
      try
      {
        DoWindowBeforeDoubleClick(sel, ref cancel);
      }
      finally
      {
        Globals.ReleaseComObject(sel);
      }
    }
  }
  #endregion

  #region WordApplicationEvents2002
  /// <summary>
  /// Sink for the newer event interface, which adds e-postage, mail-merge and window-size events to
  /// the set above.
  /// </summary>
  [ClassInterface(ClassInterfaceType.None)]
  internal sealed class WordApplicationEvents2002 : WordApplicationEvents, 
    IWordApplicationEvents3, System.IDisposable
  {
    public WordApplicationEvents2002(OBDELIXWordTaskPanesManager eventsHandler,
        object WordApplication)
      : base(eventsHandler, WordApplication)
    {
    }

    public override void Dispose()
    {
      // Defers to the base, which clears the manager and also disposes the application wrapper.
      base.Dispose();
    }

    void IWordApplicationEvents3.Startup()
    {
      DoStartup();
    }

    void IWordApplicationEvents3.Quit()
    {
      DoQuit();
    }

    void IWordApplicationEvents3.DocumentChange()
    {
      DoDocumentChange();
    }

    void IWordApplicationEvents3.DocumentOpen(object doc)
    {
      try
      {
        DoDocumentOpen(doc);
      }
      finally
      {
        Globals.ReleaseComObject(doc);
      }
    }

    void IWordApplicationEvents3.DocumentBeforeClose(object doc, ref bool cancel)
    {
      try
      {
        DoDocumentBeforeClose(doc, ref cancel);
      }
      finally
      {
        Globals.ReleaseComObject(doc);
      }
    }

    void IWordApplicationEvents3.DocumentBeforePrint(object doc, ref bool cancel)
    {
      try
      {
        DoDocumentBeforePrint(doc, ref cancel);
      }
      finally
      {
        Globals.ReleaseComObject(doc);
      }
    }

    void IWordApplicationEvents3.DocumentBeforeSave(object doc, ref bool saveAsUI, ref bool cancel)
    {
      try
      {
        DoDocumentBeforeSave(doc, ref saveAsUI, ref cancel);
      }
      finally
      {
        Globals.ReleaseComObject(doc);
      }
    }

    void IWordApplicationEvents3.NewDocument(object doc)
    {
      try
      {
        DoNewDocument(doc);
      }
      finally
      {
        Globals.ReleaseComObject(doc);
      }
    }

    /// <summary>
    /// Unlike the older sink, this one releases both the document and the window after activation.
    /// </summary>
    void IWordApplicationEvents3.WindowActivate(object doc, object wn)
    {
      try
      {
        DoWindowActivate(doc, wn);
      }
      finally
      {
        Globals.ReleaseComObject(doc);
        Globals.ReleaseComObject(wn);
      }
    }

    /// <summary>
    /// Both arguments are released here as well, in the same order as on activation.
    /// </summary>
    void IWordApplicationEvents3.WindowDeactivate(object doc, object wn)
    {
      try
      {
        DoWindowDeactivate(doc, wn);
      }
      finally
      {
        Globals.ReleaseComObject(doc);
        Globals.ReleaseComObject(wn);
      }
    }

    void IWordApplicationEvents3.WindowSelectionChange(object sel)
    {
      try
      {
        DoWindowSelectionChange(sel);
      }
      finally
      {
        Globals.ReleaseComObject(sel);
      }
    }

    void IWordApplicationEvents3.WindowBeforeRightClick(object sel, ref bool cancel)
    {
      try
      {
        DoWindowBeforeRightClick(sel, ref cancel);
      }
      finally
      {
        Globals.ReleaseComObject(sel);
      }
    }

    void IWordApplicationEvents3.WindowBeforeDoubleClick(object sel, ref bool cancel)
    {
      try
      {
        DoWindowBeforeDoubleClick(sel, ref cancel);
      }
      finally
      {
        Globals.ReleaseComObject(sel);
      }
    }

    void IWordApplicationEvents3.EPostagePropertyDialog(object document)
    {
      try
      {
        DoEPostagePropertyDialog(document);
      }
      finally
      {
        Globals.ReleaseComObject(document);
      }
    }

    void IWordApplicationEvents3.EPostageInsert(object document)
    {
      try
      {
        DoEPostageInsert(document);
      }
      finally
      {
        Globals.ReleaseComObject(document);
      }
    }

    void IWordApplicationEvents3.MailMergeAfterMerge(object document, object documentResult)
    {
      try
      {
        DoMailMergeAfterMerge(document, documentResult);
      }
      finally
      {
        Globals.ReleaseComObject(document);
      }
    }

    void IWordApplicationEvents3.MailMergeAfterRecordMerge(object document)
    {
      try
      {
        DoMailMergeAfterRecordMerge(document);
      }
      finally
      {
        Globals.ReleaseComObject(document);
      }
    }

    void IWordApplicationEvents3.MailMergeBeforeMerge(object document, long startRecord, long endRecord, ref bool cancel)
    {
      try
      {
        DoMailMergeBeforeMerge(document, startRecord, endRecord, ref cancel);
      }
      finally
      {
        Globals.ReleaseComObject(document);
      }
    }

    void IWordApplicationEvents3.MailMergeBeforeRecordMerge(object document, ref bool cancel)
    {
      try
      {
        DoMailMergeBeforeRecordMerge(document, ref cancel);
      }
      finally
      {
        Globals.ReleaseComObject(document);
      }
    }

    void IWordApplicationEvents3.MailMergeDataSourceLoad(object document)
    {
      try
      {
        DoMailMergeDataSourceLoad(document);
      }
      finally
      {
        Globals.ReleaseComObject(document);
      }
    }

    void IWordApplicationEvents3.MailMergeDataSourceValidate(object document, ref bool handled)
    {
      try
      {
        DoMailMergeDataSourceValidate(document, ref handled);
      }
      finally
      {
        Globals.ReleaseComObject(document);
      }
    }

    void IWordApplicationEvents3.MailMergeWizardSendToCustom(object document)
    {
      try
      {
        DoMailMergeWizardSendToCustom(document);
      }
      finally
      {
        Globals.ReleaseComObject(document);
      }
    }

    void IWordApplicationEvents3.MailMergeWizardStateChange(object document, ref int fromState, ref int toState, ref bool handled)
    {
      try
      {
        DoMailMergeWizardStateChange(document, ref fromState, ref toState, ref handled);
      }
      finally
      {
        Globals.ReleaseComObject(document);
      }
    }

    /// <summary>
    /// Both the document and the window are released after a resize.
    /// </summary>
    void IWordApplicationEvents3.WindowSize(object document, object window)
    {
      try
      {
        DoWindowSize(document, window);
      }
      finally
      {
        Globals.ReleaseComObject(document);
        Globals.ReleaseComObject(window);
      }
    }
  }
  #endregion

 }
