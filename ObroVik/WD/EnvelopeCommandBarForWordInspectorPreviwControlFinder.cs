/*
 * Looks for a child of the host window using the strings "Envelope" and "MsoCommandBar", and only
 * for the 2002 and 2003 versions. Every other version override returns IntPtr.Zero without
 * searching. Each version has its own override.
 */
using System;

using ObroVik.Extensions;

namespace ObroVik.WD
{
  internal class EnvelopeCommandBarForWordInspectorPreviwControlFinder : FindWindowObject
  {
    public EnvelopeCommandBarForWordInspectorPreviwControlFinder(OBDELIXHostVersion hostVersion)
      : base(hostVersion)
    {
    }

    protected override IntPtr FindIn2000(IntPtr HostHandle, FindWindowCondition condition)
    {
      return IntPtr.Zero;
    }

    protected override IntPtr FindIn2002(IntPtr HostHandle, FindWindowCondition condition)
    {
      // MustVisible turns the condition into the visibility flag for the search; FindIn2003 makes
      // this same call.
      return FindChildWindowV(HostHandle, "Envelope", "MsoCommandBar", string.Empty, true, MustVisible(condition));
    }

    protected override IntPtr FindIn2003(IntPtr HostHandle, FindWindowCondition condition)
    {
      return FindChildWindowV(HostHandle, "Envelope", "MsoCommandBar", string.Empty, true, MustVisible(condition));
    }

    protected override IntPtr FindIn2007(IntPtr HostHandle, FindWindowCondition condition)
    {
      return IntPtr.Zero;
    }

    protected override IntPtr FindIn2010(IntPtr HostHandle, FindWindowCondition condition)
    {
      return IntPtr.Zero;
    }
  }
}
