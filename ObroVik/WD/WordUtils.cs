/*
 * Static helpers for Word COM objects. They read the ActiveDocument and ActiveWindow properties
 * through late binding, and turn a COM object back into a managed reference through its IUnknown
 * pointer.
 */
using System;
using System.Runtime.InteropServices;
using System.Reflection;

namespace ObroVik.WD
{
  internal class WordUtils
  {
    internal static object NewRefObj(object Obj)
    {
      if (Obj != null)
      {
        // GetIUnknownForObject adds a reference, which Release gives back before the pointer is
        // turned into a managed object again.
        IntPtr I = Marshal.GetIUnknownForObject(Obj);
        Marshal.Release(I);
        return Marshal.GetObjectForIUnknown(I);
      }
      else return null;
    }

    internal static object GetActiveDocument(object WordApplication)
    {
      try
      {
        // Because this is a late-bound property read, any exception from the call is logged and
        // the method returns null instead.
        return WordApplication.GetType().InvokeMember("ActiveDocument",
             BindingFlags.GetProperty,
             null,
             WordApplication,
             new Object[0]);
      }
      catch (Exception e)
      {
        Log.AddWarning("WordUtils.GetActiveDocument: " + e.Message);
        return null;
      }
    }

    internal static object GetActiveWindow(object WordApplication)
    {
      try
      {

        return WordApplication.GetType().InvokeMember("ActiveWindow", 
          BindingFlags.GetProperty, null, WordApplication, new Object[0]);
      }
      catch (Exception e)
      {
        Log.AddWarning("WordUtils.GetActiveWindow: " + e.Message);
        return null;
      }
    }
  }
}
