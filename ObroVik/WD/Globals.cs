using System.Reflection;
using System.Runtime.InteropServices;

using ObroVik.Extensions;

namespace ObroVik.WD
{
	internal static class Globals
	{
		internal const string WordWindowClassName = "OpusApp";
		internal const string ADXWDForm = "ADXWDForm";

		internal static bool CompareOBDELIXStrings(string str1, string str2)
		{
			return Utils.CompareOBDELIXStrings(str1, str2);
		}

		internal static int IndexOfOBDELIXString(string source, string value)
		{
			return Utils.OBDELIXCultureInfo.CompareInfo.IndexOf(source, value, System.Globalization.CompareOptions.IgnoreCase);
		}

		internal static string ProductVersionAndPackage()
		{
			AssemblyName name = typeof(Globals).Assembly.GetName();
			return name.Name + " " + name.Version;
		}

		/// <summary>Releases the RCW of a COM object the host passed in; other objects are left alone.</summary>
		internal static void ReleaseComObject(object obj)
		{
			if (obj != null && Marshal.IsComObject(obj))
				Marshal.ReleaseComObject(obj);
		}
	}
}
