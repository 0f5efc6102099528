/*
 * String constants holding interface identifiers, kept as GUID text for use elsewhere.
 */
namespace ObroVik.WD
{
  internal class RequestedInterfaces
  {
    public const string WordAppEventsID2 = "000209fe-0000-0000-c000-000000000046";
    public const string WordAppEventsID3 = "00020A00-0000-0000-C000-000000000046";
    public const string WordAppEventsID4 = "00020A01-0000-0000-C000-000000000046";
    public const string AddinEventsID = "441D6D15-71C6-43f7-89AF-B56EA1516DAE";
  }
}
