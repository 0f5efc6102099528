/*
 * Gives an Outlook add-in a helper object that other processes and AppDomains can find through the
 * COM Running Object Table (ROT) and reach via remoting. On 32-bit Windows the constructor writes
 * a native library from the assembly's embedded resources to the temp folder, loads it and binds
 * four of its exports to delegates. DoUpdateOLExplorerParam forwards window-position updates to
 * that library when it is bound; otherwise it works out the region type itself and passes it to a
 * lazily created OBDELIXIntOlIntercept. Register and Unregister keep a usage count, and when the
 * count reaches zero Dispose revokes the ROT entry, frees the library, deletes the temp copy and
 * disposes the intercept.
 */
using System;
using System.Security.Permissions;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Runtime.Remoting.Lifetime;
using System.ComponentModel;
using System.Drawing.Drawing2D;
using System.Reflection;
using System.IO;
using System.Globalization;
using Microsoft.Win32;

namespace ObroVik.Extensions
{
	#region OBDELIXIntResource

	/// <summary>
	/// Класс-посредник для работы с Mapi
	/// </summary>
	[ComVisible(true)]
	[ToolboxItem(false)]
	public class OBDELIXIntResource : Component, ISponsor
	{
		#region Константы

		/// <summary>
		/// Register uses this as the item name of the moniker, and GetInstance finds the object by
		/// matching the end of each ROT display name against it, ignoring case.
		/// </summary>
		const string monikerName	=	"ipc://OBDELIXIterceptRemoteClass";
		/// <summary>
		/// With this flag the ROT holds a strong reference, so the object stays alive until Dispose
		/// revokes objectId.
		/// </summary>
		const int	ROTFLAGS_REGISTRATIONKEEPSALIVE	=	0x00000001;

		/// <summary>
		/// 300 seconds, the same span that Renewal returns as a literal.
		/// </summary>
		internal const int LifeTimeSecound =	300 /*5 мин*/;

		#endregion

		#region Код для вызова Mapi через proxy-DLL
		/// <summary>
		/// Each import of GetProcAddress declares a different delegate return type, so the
		/// marshaller turns the export's address straight into a callable delegate of that type.
		/// </summary>
		[DllImport("kernel32.dll", EntryPoint = "GetProcAddress", ExactSpelling = true, CharSet = CharSet.Ansi)]
		[return: MarshalAs(UnmanagedType.FunctionPtr)]
		internal static extern IntUpdateOLExplorerParamProc GetUpdateProcAddress(IntPtr hModule, string procName);

		#endregion
		#region CTP
		[DllImport("kernel32.dll", EntryPoint = "GetProcAddress", ExactSpelling = true, CharSet = CharSet.Ansi)]
		[return: MarshalAs(UnmanagedType.FunctionPtr)]
		internal static extern IntAddCTPProc GetAddCTPAddress(IntPtr hModule, string procName);

		[DllImport("kernel32.dll", EntryPoint = "GetProcAddress", ExactSpelling = true, CharSet = CharSet.Ansi)]
		[return: MarshalAs(UnmanagedType.FunctionPtr)]
		internal static extern IntDeleteCTPProc GetDeleteCTPAddress(IntPtr hModule, string procName);

		[DllImport("kernel32.dll", EntryPoint = "GetProcAddress", ExactSpelling = true, CharSet = CharSet.Ansi)]
		[return: MarshalAs(UnmanagedType.FunctionPtr)]
		internal static extern IntUpdateCTPProc GetUpdateCTPAddress(IntPtr hModule, string procName);

		#endregion

		#region Поля

		/// <summary>
		/// Set to true at the end of the 32-bit branch whether or not the load worked; Dispose
		/// frees and deletes the library only when this is true.
		/// </summary>
		bool			needFree	=	false; //признак того, что нам нужно освобождать библиотеку
		string			moduleName	=	string.Empty;

		/// <summary>
		/// Stays zero on x64 or when extraction or loading fails, and then all four procedure
		/// delegates stay null.
		/// </summary>
		IntPtr			IntModule	=	IntPtr.Zero;

		OBDELIXIntOlIntercept		olIntercept	=	null;
		#endregion

		#region Ссылки на процедуры

		/// <summary>
		/// Non-null only when the module loaded; DoUpdateOLExplorerParam picks the native path or
		/// the managed path by testing IntUpdateExplorerParam.
		/// </summary>
		internal IntUpdateOLExplorerParamProc	IntUpdateExplorerParam	=	null;
		internal IntAddCTPProc					IntAddCTP			=	null;
		internal IntUpdateCTPProc				IntUpdateCTP		=	null;
		internal IntDeleteCTPProc				IntDeleteCTP		=	null;
		#endregion

		#region Удержание LifeTime
		/// <summary>
		/// Each Register call raises this count and each Unregister call lowers it; the object is
		/// disposed when it reaches zero.
		/// </summary>
		int counter = 0;

		/// <summary>
		/// ROT registration cookie, where zero means not registered, so repeated Register calls
		/// register only once.
		/// </summary>
		int objectId = 0;
		#endregion

		#region Конструктор
		public OBDELIXIntResource()
		{
			// если X64, то загружать библиотеку не нужно
			if (!WindowsAPI.x64)
			{
				needFree		=	false;
				moduleName		=	WindowsAPI.GetTempPath() + Utils.ObdelixResourceLib;

				byte[] moduleData = null;
				Assembly asm = System.Reflection.Assembly.GetExecutingAssembly();
				// If the resource is missing the stream is null, moduleData stays null and no
				// library is written or loaded.
				Stream stream = asm.GetManifestResourceStream(Utils.GetResourcePath() + "." + Utils.ObdelixResourceLib);

				if (stream != null)
				{
					using (stream)
					{
						moduleData = new byte[stream.Length];
						int offset = 0, read;
						stream.Seek(0, SeekOrigin.Begin);
						// Read may return fewer bytes than asked for, so the loop continues until
						// the buffer is full or the stream ends.
						while (offset < moduleData.Length && (read = stream.Read(moduleData, offset, moduleData.Length - offset)) > 0)
							offset += read;
					}
				}

				if (moduleData != null)
				{
					// An existing temp file is reused only if it matches the resource byte for
					// byte; otherwise it is overwritten and checked again.
					FileStream moduleLock = OpenMatchingModule(moduleName, moduleData);
					if (moduleLock == null)
					{
						// FileMode.Create truncates any existing file; an I/O error here is not
						// caught and leaves the constructor.
						using (FileStream fs = System.IO.File.Open(moduleName, System.IO.FileMode.Create))
						{
							fs.Write(moduleData, 0, moduleData.Length);
						}
						// Reopening confirms that the bytes now on disk are exactly the resource
						// before anything is loaded.
						moduleLock = OpenMatchingModule(moduleName, moduleData);
					}

					if (moduleLock != null)
					{
						// файл удерживается открытым от записи до загрузки библиотеки
						using (moduleLock)
						{
							// The verifying stream shares only read access, so LoadLibrary can
							// open the file while writers are blocked until the load completes.
							IntModule	=	WindowsAPI.LoadLibrary(moduleName);
						}
					}
				}
				needFree	=	true;
				
				if	(IntModule != IntPtr.Zero)
				{
					IntUpdateExplorerParam	=	GetUpdateProcAddress(IntModule, "UpdateOLExplorerParam");
					IntAddCTP			=	GetAddCTPAddress(IntModule, "AddCTP");
					IntDeleteCTP		=	GetDeleteCTPAddress(IntModule, "DeleteCTP");
					IntUpdateCTP		=	GetUpdateCTPAddress(IntModule, "UpdateCTP");
				}
			}
		}
		#endregion

		/// <summary>
		/// Returns an open read-only stream when the file has the same length and the same bytes as
		/// data, and null otherwise; for example a 10-byte file compared with 12 bytes of data
		/// gives null. A missing file raises FileNotFoundException, which is an IOException, so it
		/// also gives null.
		/// </summary>
		private static FileStream OpenMatchingModule(string path, byte[] data)
		{
			FileStream fs = null;
			try
			{
				fs = new FileStream(path, FileMode.Open, FileAccess.Read, FileShare.Read);
				if (fs.Length == data.Length)
				{
					byte[] existing = new byte[data.Length];
					int offset = 0, read;
					while (offset < existing.Length && (read = fs.Read(existing, offset, existing.Length - offset)) > 0)
						offset += read;
					int i = 0;
					while (i < data.Length && existing[i] == data[i]) i++;
					// Checking offset as well makes sure that a short read cannot count as a
					// match.
					if (offset == data.Length && i == data.Length) return fs;
				}
			}
			catch (IOException) {}
			catch (UnauthorizedAccessException) {}
			// Any stream opened but not returned is closed here, so the caller owns only a stream
			// that matched.
			if (fs != null) fs.Dispose();
			return null;
		}

		#region Методы работы с сервисом CTP
		private void RegisterCTPControl()
		{
			Type ctpClass	=	typeof(ADXCTPControl);

			RegistryKey	rkService = Registry.CurrentUser.CreateSubKey(Utils.ServiceCTPPath, RegistryKeyPermissionCheck.ReadWriteSubTree);

			if (rkService != null)
			{
				// The class key is the type GUID in upper case inside braces, the usual form for
				// CLSID keys.
				RegistryKey	clsId	=	rkService.CreateSubKey("{" + ctpClass.GUID.ToString().ToUpper() + "}", RegistryKeyPermissionCheck.ReadWriteSubTree);
				if (clsId != null)
				{
					RegistryKey	inprocServer32	=	clsId.CreateSubKey("InprocServer32");
					if (inprocServer32 != null)
					{
						Assembly asm	=	Assembly.GetExecutingAssembly();

						inprocServer32.SetValue(string.Empty, "mscoree.dll", RegistryValueKind.String);
						inprocServer32.SetValue("Assembly", asm.ToString(), RegistryValueKind.String);
						inprocServer32.SetValue("Class", ctpClass.FullName, RegistryValueKind.String);
						inprocServer32.SetValue("CodeBase", asm.CodeBase, RegistryValueKind.String);
						inprocServer32.SetValue("RuntimeVersion", asm.ImageRuntimeVersion, RegistryValueKind.String);
						inprocServer32.SetValue("ThreadingModel", "Both", RegistryValueKind.String);

						RegistryKey sub10	=	inprocServer32.CreateSubKey("1.0.0.0");
						if (sub10 != null)
						{
							sub10.SetValue("Assembly", asm.ToString(), RegistryValueKind.String);
							sub10.SetValue("Class", ctpClass.FullName, RegistryValueKind.String);
							sub10.SetValue("CodeBase", asm.CodeBase, RegistryValueKind.String);
							sub10.SetValue("RuntimeVersion", asm.ImageRuntimeVersion, RegistryValueKind.String);
						}
					}
				}
			}
		}

		private void UnRegisterCTPControl()
		{
			// Deletes the whole ServiceCTPPath tree, including every class key registered under
			// it.
			Registry.CurrentUser.DeleteSubKeyTree(Utils.ServiceCTPPath);
		}
		#endregion

		#region Реализация IDisposable
		bool disposed	=	false;
		/// <summary>
		/// The disposed flag means a second call goes straight to base.Dispose, so revoking,
		/// freeing and deleting each happen at most once.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (!disposed)
			{
				disposed	=	true;
				if (objectId != 0)
				{
					IRunningObjectTable rot	=	null;

					// If the ROT cannot be obtained the registration is not revoked.
					if (WindowsAPI.GetRunningObjectTable(0, out rot) == 0)
						rot.Revoke(objectId);
				}
				if (needFree && (int)IntModule > 0)
				{
					//освобождаем библиотеку
					WindowsAPI.FreeLibrary(IntModule);
					IntModule	=	IntPtr.Zero;

					// The file can be deleted only after FreeLibrary has released the module; a
					// failed delete is ignored.
					if ((moduleName != string.Empty) && (File.Exists(moduleName)))
					{
						//Если библиотека загружена из TEMP, то ее можно удалить так как все равно при следующем запуске она будет проверяться
						try
						{
							File.Delete(moduleName);
						}
						catch
						{
								//и ничего не дулать в противном случае. На следующем сеансе удалим.	
						}
					}
				}

				if (olIntercept != null)
				{
					olIntercept.Dispose();
					olIntercept	=	null;
				}
			}
			base.Dispose(disposing);
		}
		#endregion

		#region Реализация ISponsor
		/// <summary>
		/// Remoting lease sponsor: each renewal adds 300 seconds while the object is alive, and
		/// after disposal it returns zero so the lease can expire.
		/// </summary>
		public TimeSpan Renewal(System.Runtime.Remoting.Lifetime.ILease lease)
		{
			if (!disposed)
			{
				return TimeSpan.FromSeconds(300); // 5 minutes
			}
			return TimeSpan.Zero;
		}
		#endregion

		#region Методы работы через remoting

		/// <summary>
		/// Walks the ROT one moniker at a time and returns the first object whose display name ends
		/// with monikerName; it returns null when none matches.
		/// </summary>
		public static OBDELIXIntResource GetInstance()
		{
			OBDELIXIntResource remObject = null;

			IRunningObjectTable rot;
			WindowsAPI.GetRunningObjectTable(0, out rot);
			IEnumMoniker enumMoniker;
			rot.EnumRunning(out enumMoniker);
			enumMoniker.Reset();
			IntPtr pceltFetched = IntPtr.Zero;
			IMoniker[] rgelt = new IMoniker[1];
			while (enumMoniker.Next(1, rgelt, pceltFetched) == 0)
			{
				IBindCtx bindCtx;
				WindowsAPI.CreateBindCtx(0, out bindCtx);
				string displayName;
				try
				{
					rgelt[0].GetDisplayName(bindCtx, null, out displayName);
				}
				catch
				{
					// Monikers whose display name cannot be read are skipped, and the enumeration
					// continues.
					continue;
				}
				if (displayName.EndsWith(monikerName, true, CultureInfo.InvariantCulture))
				{
					Object comObject;
					rot.GetObject(rgelt[0], out comObject);
					// The as cast gives null when the registered object is not of this type.
					remObject = comObject as OBDELIXIntResource;

					break;
				}
			}
			return remObject;
		}


		/// <summary>
		/// Failures are returned as an exception object rather than thrown, so the caller must
		/// check the result; the counter rises even when registration fails, so each call still
		/// needs a matching Unregister.
		/// </summary>
		public Exception Register()
		{
			try
			{
				counter++;

				if (objectId == 0)
				{
					IMoniker moniker = null;

					IRunningObjectTable rot	=	null;


					// The item moniker is built with "!" as the delimiter and monikerName as the
					// item, which gives the display name that GetInstance later matches.
					if (WindowsAPI.CreateItemMoniker("!", monikerName, out moniker) == 0)
					{					
						if (WindowsAPI.GetRunningObjectTable(0, out rot) == 0)
						{
							objectId = rot.Register(ROTFLAGS_REGISTRATIONKEEPSALIVE, this, moniker);
						}
					}		  
				}

				return null;
			}
			catch (Exception e)
			{
				return new Exception(e.Message, e);
			}
		}

		public void Unregister()
		{
			// Only the call that brings the count to zero disposes the object.
			if ((counter	-=	1) == 0)
				this.Dispose();
		}

		/// <summary>
		/// Creates a separate AppDomain, creates an instance of this class there from this
		/// assembly's file, and returns the proxy together with the new domain. Both null cases are
		/// thrown as ApplicationException.
		/// </summary>
		public static OBDELIXIntResource LoadAssembly(out AppDomain newDomain)
		{
			OBDELIXIntResource result = null;
			AppDomain parent = null;
			
			// create new app domain
			string domainName = "OBDELIXExtentions";
			
			try
			{
				parent = AppDomain.CurrentDomain;
				// While the instance is created, the current domain resolves every failed assembly
				// load to this assembly so the proxy's type can be bound; the finally block
				// removes the handler again.
				parent.AssemblyResolve += new ResolveEventHandler(AssemblyResolveEventHandler);
				newDomain = AppDomain.CreateDomain(domainName);
				if (newDomain == null)
					throw new ApplicationException("Unable to create AppDomain for the RemoteClass Output.");

				// create instance of OBDELIXExtentions.RemoteClass
				result = newDomain.CreateInstanceFromAndUnwrap(Assembly.GetAssembly(typeof(OBDELIXIntResource)).Location, typeof(OBDELIXIntResource).FullName) as OBDELIXIntResource;
				if (result == null)
					throw new ApplicationException("Unable to create proxy for the RemoteClass class.");
			}
			finally
			{
				if (parent != null)
					parent.AssemblyResolve -= new ResolveEventHandler(AssemblyResolveEventHandler);
			}

			return result;
		}

		public static Assembly AssemblyResolveEventHandler(object sender, ResolveEventArgs args)
		{
			// Returns this assembly for any requested name.
			return typeof(OBDELIXIntResource).Assembly;
		}

		#endregion

		#region Методы для работы прокси с Mapi
		/// <summary>
		/// Returns 1 without using its arguments, as DoAddCTP and DoUpdateCTP do.
		/// </summary>
		internal int DoDeleteCTP(int position, object CTPParentWindow)
		{
			return 1;
		}

		internal int DoAddCTP(object CTPFactory, object CTPParentWindow, IntPtr pCTPParam)
		{
			return 1;
		}

		internal int DoUpdateCTP(object CTPParentWindow, IntPtr pCTPParam)
		{
			return 1;
		}

		internal void DoUpdateOLExplorerParam(IntPtr ARegionHandle, IntPtr ARegionPosPtr)
		{
			
			// ARegionPosPtr must point to a WINDOWPOS, which is copied into a managed struct here.
			WindowsAPI.WINDOWPOS			ARegionPos	=	(WindowsAPI.WINDOWPOS)Marshal.PtrToStructure(ARegionPosPtr, typeof(WindowsAPI.WINDOWPOS));

			IntPtr							lHandle		=	ARegionHandle;
			int								style		=	0;
			
			if (IntUpdateExplorerParam != null)
			{
				IntUpdateExplorerParam(lHandle, ARegionPos);
			}
			else
			{
				// в WIN64 обработка команд на прорисовку по средствам прямого вызова Mapi-библиотеки посредством proxy производиться не будет
				// вместо этого будет использоваться anti-hook технология
				OBDELIXIntRegionType				lType		=	OBDELIXIntRegionType.Unknown;

				// The path string for the window is compared with fixed paths, and for some of
				// them the window's GWL_ID narrows the type; anything else stays Unknown.
				string							lPath		=	Utils.GetWindowPath(IntPtr.Zero, lHandle);

				if (lPath == @"rctrl_renwnd32\SUPERGRID")
				{
					style	=	(int)WindowsAPI.GetWindowLongCheckUnicode(lHandle, (int)OBDELIXWindowLongFlags.GWL_ID);
					if (style == 4704)	lType =	OBDELIXIntRegionType.Supergrid;
					else if (style == 4709)	lType =	OBDELIXIntRegionType.TodoBar;
				}
				else if (lPath == @"rctrl_renwnd32\NetUINativeHWNDHost")
				{
					if ((int)WindowsAPI.GetWindowLongCheckUnicode(lHandle, (int)OBDELIXWindowLongFlags.GWL_ID) == 103)
						lType	=	OBDELIXIntRegionType.NavigationPane;
				}
				else if (lPath == @"rctrl_renwnd32\rctrl_renwnd32")
				{
					//Может быть TaskView
					if ((int)WindowsAPI.GetWindowLongCheckUnicode(lHandle, (int)OBDELIXWindowLongFlags.GWL_ID) == 109)
						lType	=	OBDELIXIntRegionType.TaskView;
				}
				else if (lPath == @"rctrl_renwnd32\rctrl_renwnd32\AfxWndW")
				{
					lType	=	OBDELIXIntRegionType.ReadingPane;
				}
				else if (lPath == @"rctrl_renwnd32\AfxWndW")
				{
					if ((int)WindowsAPI.GetWindowLongCheckUnicode(lHandle, (int)OBDELIXWindowLongFlags.GWL_ID) == 109)
					{
						//может быть Journal или Notes или TaskBar
						if (Utils.FindAnyChildWindow(lHandle, "", "AfxWndW", false) != IntPtr.Zero)
							lType	=	OBDELIXIntRegionType.TodoBar;
						else if (Utils.FindAnyChildWindow(lHandle, "", "SysListView32", false) != IntPtr.Zero)
							lType	=	OBDELIXIntRegionType.Notes;
						else if (Utils.FindAnyChildWindow(lHandle, "", "NUIScrollbar", false) != IntPtr.Zero)
							lType	=	OBDELIXIntRegionType.Journal;
					}
				}
				else if (lPath == @"rctrl_renwnd32\Shell Embedding")
				{
					//скорее всего это область ReadingPane в WEBView
					lType	=	OBDELIXIntRegionType.WebView;
				}

				// The intercept is created on the first managed-path call, even when the type is
				// Unknown, and Dispose releases it.
				if (olIntercept == null)	olIntercept	=	new OBDELIXIntOlIntercept();

				if (lType != OBDELIXIntRegionType.Unknown)
				{
					IntPtr	mainExplorerWindow	=	IntPtr.Zero;
					
					IntPtr	lParent	=	WindowsAPI.GetParent(lHandle);
					// Climbs the parent chain until it reaches the desktop or zero; for handle → A
					// → B → desktop, mainExplorerWindow ends as B. A window with no parent leaves
					// it at zero, and then no update is sent.
					while (lParent != WindowsAPI.GetDesktopWindow() && (int)lParent > 0)
					{
						mainExplorerWindow	=	lParent;
						lParent				=	WindowsAPI.GetParent(mainExplorerWindow);
					}
				
					if	((int)mainExplorerWindow > 0) 
						olIntercept.UpdateParam(mainExplorerWindow, lType, ARegionPos, lHandle);
				}
			}					
		}
		#endregion
	}
	#endregion
}
