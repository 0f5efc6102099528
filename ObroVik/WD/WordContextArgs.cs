/*
 * Captures Word's current context when it is created: the top-level Word window handle, wrappers
 * for the active document and window, and whether the document shows an e-mail envelope. The
 * constructors store the manager and its application wrapper, then InitializeActiveContext takes
 * the host handle from the caller or finds it from the active Word window, falling back to a
 * search by the active window's caption. The document type is worked out only once a handle has
 * been found. Dispose releases the document wrapper and resets the handle.
 */
using System;

using ObroVik.Extensions;

namespace ObroVik.WD
{
  internal class WordContextArgs : System.IDisposable
  {
    #region private fields
    private OBDELIXWordTaskPanesManager formsManager;
    private WordApplicationWrapper wordApplication;
    /// <summary>
    /// Stays IntPtr.Zero when no Word window is found, and IsValidForTaskPaneCreating depends on
    /// that.
    /// </summary>
    private IntPtr hostHandle = IntPtr.Zero;
    private DocumentWrapper document = null;
    private WindowWrapper window = null;

    /// <summary>
    /// Remains Unknown when no host handle is found, because the type is set only after a handle
    /// exists.
    /// </summary>
    private WordDocumentType documentType = WordDocumentType.Unknown;
    private ContextCause contextCause = ContextCause.Unknown;
    #endregion

    internal WordContextArgs(OBDELIXWordTaskPanesManager FormsManager)
    {
      Log.AddMessage("WordContextArgs");
      formsManager = FormsManager;
      wordApplication = FormsManager.WordApplication;
      // Passing IntPtr.Zero makes InitializeActiveContext find the host window itself.
      InitializeActiveContext(IntPtr.Zero);
    }

    internal WordContextArgs(OBDELIXWordTaskPanesManager FormsManager, 
      IntPtr HostHandle)
    {
      Log.AddMessage("WordContextArgs 2");
      formsManager = FormsManager;
      wordApplication = FormsManager.WordApplication;
      InitializeActiveContext(HostHandle);
    }

    /// <summary>
    /// After this call HostHandle reads IntPtr.Zero, so IsValidForTaskPaneCreating becomes false.
    /// </summary>
    public void Dispose()
    {
      hostHandle = IntPtr.Zero;
      if (document != null)
      {
        document.Dispose();
        document =  null;
      }
      wordApplication = null;
    }

    public IntPtr HostHandle
    {
      get
      {
        return hostHandle;
      }
    }

    public WordDocumentType DocumentType
    {
      get
      {
        return documentType;
      }
    }

    public bool IsValidForTaskPaneCreating
    {
      get
      {
        return (HostHandle != IntPtr.Zero);
      }
    }

    public ContextCause ContextCause
    {
      get
      {
        return contextCause;
      }
      set
      {
        contextCause = value;
      }
    }

    private void SetHostHandleFromActiveWindow()
    {
      hostHandle = WindowsAPI.GetActiveWindow(Globals.WordWindowClassName);
      Log.AddMessage(string.Format("SetHostHandleFromActiveWindow 1: {0:X}",
        (int)hostHandle));
    }

    private void SetHostHandleFromMainWindow(string WindowName)
    {
      // Looks under the desktop for a Word-class main window whose name matches; a zero result
      // keeps the handle found earlier.
      IntPtr Wnd = Utils.FindMainWindowInProcess(WindowsAPI.GetDesktopWindow(), 
        WindowName, Globals.WordWindowClassName, false);
      if (Wnd != IntPtr.Zero)
      {
        hostHandle = Wnd;
      }
    }

    private void SetHostHandle(IntPtr HostHandle)
    {
      hostHandle = HostHandle;
    }

    private void InitializeActiveContext(IntPtr HostHandle)
    {
      if (HostHandle == IntPtr.Zero)
      {
        SetHostHandleFromActiveWindow();
        // For any version outside the five listed, only the active-window handle is used, and no
        // document or window wrapper is read.
        switch (formsManager.WordVersion)
        {
          case OBDELIXWordVersion.v2000:
          case OBDELIXWordVersion.v2002:
          case OBDELIXWordVersion.v2003:
          case OBDELIXWordVersion.v2007:
          case OBDELIXWordVersion.v2010:

            // A failure while reading the active document or window is only logged, so
            // construction still completes with whatever was captured.
            try
            {
              if (wordApplication.DocumensCount > 0)
              {
                document = wordApplication.GetActiveDocument();
              }

              if (wordApplication.WindowsCount > 0)
              {
                window = wordApplication.GetActiveWindow();
              }
            }
            catch (Exception ex)
            {
              Log.AddWarning("InitializeActiveContext" + ex.Message);
            }

            // The caption search runs only if the active-window lookup found nothing and a window
            // wrapper was read.
            if (hostHandle == IntPtr.Zero)
            {  
              if (window != null)
              {
                SetHostHandleFromMainWindow(window.Caption);
              }
            }
            break;
        }
      }
      else
      {
        SetHostHandle(HostHandle);
      }
      // Type detection needs a host handle, because the envelope window is looked up under it.
      if (hostHandle != IntPtr.Zero)
      {
        SetActiveContextDocumentType();
      }
    }

    /// <summary>
    /// The window's EnvelopeVisible gives a first guess, which the visibility of the envelope
    /// command-bar window under the host then overrides. For example, EnvelopeVisible true with no
    /// such window found gives Standard, and no window wrapper with a visible envelope window gives
    /// WordEmailDocument.
    /// </summary>
    private void SetActiveContextDocumentType()
    {
      if (window != null)
      {
        if (window.EnvelopeVisible)
        {
          documentType = WordDocumentType.WordEmailDocument;
        }
        else
        {
          documentType = WordDocumentType.Standard;
        }
      }

      IntPtr OlInspectorWnd = 
        Utils.GetAppWindowHandle(
          (int)formsManager.WordVersion, 
          ObdelixItemType.OlEnvelopeCommandBarForWordInspectorPreviwControl,
          HostHandle);

      // True when the envelope window is missing, or present but not visible.
      bool EnvelopeHidden = 
        (OlInspectorWnd == IntPtr.Zero || OlInspectorWnd != IntPtr.Zero &&
        !WindowsAPI.IsWindowVisible(OlInspectorWnd));


      if (EnvelopeHidden)
      {
        documentType = WordDocumentType.Standard;
      }
      else
      {
        // A visible envelope upgrades only Unknown to WordEmailDocument; a Standard already set
        // from EnvelopeVisible stays Standard.
        if (documentType == WordDocumentType.Unknown)
        {
          documentType = WordDocumentType.WordEmailDocument;
        }
      }
    }
  }
}
