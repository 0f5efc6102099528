/*
 * Builds the window-finder object for a requested item type, choosing it by the Word version that
 * the task-pane manager singleton reports; the envelope command-bar item is the only type it
 * supports.
 */
using System;

using ObroVik.Extensions;

namespace ObroVik.WD
{
  internal class FindWordWindowFactory : FindWindowFactory
  {
    public FindWordWindowFactory()
    {
    }

    public OBDELIXHostVersion HostVersion
    {
      get
      {
        // Casts the Word version enum to the host version enum, so the two enums must keep
        // matching underlying values.
        return (OBDELIXHostVersion)OBDELIXWordTaskPanesManager.Singleton.WordVersion;
      }
    }

    public override FindWindowObject CreateSpecificFindWindowObject(ObdelixItemType ItemType)
    {
      switch (ItemType)
      {
        case ObdelixItemType.OlEnvelopeCommandBarForWordInspectorPreviwControl:
          switch (HostVersion)
          {
            case OBDELIXHostVersion.v2000:
            case OBDELIXHostVersion.v2002:
            case OBDELIXHostVersion.v2003:
            case OBDELIXHostVersion.v2007:
            case OBDELIXHostVersion.v2010:
              return new EnvelopeCommandBarForWordInspectorPreviwControlFinder(HostVersion);
            // Any version outside the five listed, and any other item type below, raises a plain
            // Exception.
            default:
              throw new Exception("FindOutlookWindowFactory.GetFindWindowObject: Unknown HostVersion");
          }

        default:
          throw new Exception("FindOutlookWindowFactory.GetFindWindowObject: Unknown ObdelixItemType" + ItemType.ToString());
      }
    }
  }
}
