using System;
using Microsoft.Win32;
using ObroVik.MSO;

namespace ObroVik.Extensions
{
	/// <summary>
	/// What the task-pane manager reads from the add-in module that owns it.
	/// </summary>
	public class AddinModuleWrapper : IDisposable
	{
		public AddinModuleWrapper(object addinModule)
		{
			AddinModuleObj = addinModule;
		}

		public object AddinModuleObj { get; private set; }

		public object HostApplication { get { return ((OBDELIXAddinModule)AddinModuleObj).HostApplication; } }

		// 2 = Word
		public int HostType { get { return HostApplication is Word._Application ? 2 : 0; } }

		/// <summary>
		/// True when the module's type or one of its base types has one of the given simple names.
		/// </summary>
		public bool CheckAddinModuleTypeCompatibility(string[] typeNames)
		{
			for (Type t = AddinModuleObj.GetType(); t != null; t = t.BaseType)
				if (Array.IndexOf(typeNames, t.Name) >= 0)
					return true;
			return false;
		}

		/// <summary>
		/// The add-in's own key, HKCU\Software\Microsoft\Office\Word\Addins\&lt;ProgId&gt;.
		/// </summary>
		public static RegistryKey GetRegistryKey(object addinModule)
		{
			return Registry.CurrentUser.CreateSubKey(OBDELIXAddinModule.AddinKeyPath(addinModule.GetType()));
		}

		public void Dispose()
		{
			AddinModuleObj = null;
		}
	}
}
