/*
 * Wraps the host application's COM object, and the document, window and envelope objects reached
 * from it, reading their properties by late binding through Type.InvokeMember. The application
 * wrapper checks document and window counts before asking for the active one, returns new wrappers
 * for the active document or window, and derives a cached version enum from the Version string.
 * Static helpers take a raw COM object, so callers without a wrapper can make the same calls; most
 * of them log a warning and return null or 0 on failure instead of throwing. Each wrapper keeps
 * its object in the comObject field of COMObjectWrapper.
 */
using System;
using System.Runtime.InteropServices;
using System.Reflection;
using System.Globalization;

namespace ObroVik.WD
{
	#region WordApplicationWrapper
	internal class WordApplicationWrapper : ObroVik.Extensions.COMObjectWrapper
	{
		/// <summary>
		/// Cached result of WordVersion. vUnknown means no match has been found yet, so the version
		/// string is read again on each access until one is.
		/// </summary>
		private ObroVik.Extensions.OBDELIXWordVersion wordVersion = ObroVik.Extensions.OBDELIXWordVersion.vUnknown;

		public WordApplicationWrapper(object WordApplicationObject, bool NewRef, bool SelfReleasing)
			: base(WordApplicationObject, NewRef, SelfReleasing)
		{
		}

		public WordApplicationWrapper(object WordApplicationObject)
			: base(WordApplicationObject, false, false)
		{
		}

		public object Object { get { return comObject; } }

		/// <summary>
		/// Returns a new wrapper on each call, so the caller owns it and disposes it, as
		/// GetShowWindowsInTaskbarProperty does with a window. A null from GetActiveDocumentObj,
		/// for example after a logged failure, also yields null.
		/// </summary>
		public DocumentWrapper GetActiveDocument()
		{
			// With no documents open, the method returns null without reading ActiveDocument at
			// all.
			if (DocumensCount == 0)
				return null;

			object document = GetActiveDocumentObj(Object);
			try
			{
				if (document != null)
					return new DocumentWrapper(document, false, true);

				return null;
			}
			finally
			{
				// Clearing the local drops only this reference; the COM object stays held by the
				// returned wrapper.
				document = null;
			}
		}

		/// <summary>
		/// Reads ActiveDocument by name through late binding. Any exception, including a COM
		/// failure surfaced by InvokeMember, is logged as a warning and turned into null.
		/// </summary>
		public static object GetActiveDocumentObj(object WordApplicationObj)
		{
			try
			{
				return WordApplicationObj.GetType().InvokeMember("ActiveDocument", BindingFlags.GetProperty, null, WordApplicationObj, null);
			}
			catch (Exception exc)
			{
				Log.AddWarning("WordApplicationWrapper.ActiveDocument: " + exc.Message );
				return null;
			}
		}

		public WindowWrapper GetActiveWindow()
		{
			if (WindowsCount == 0)
				return null;

			object window = GetActiveWindowObj(Object);
			try
			{
				if (window != null)
					return new WindowWrapper(window, false, true);

				return null;
			}
			finally
			{
				window = null;
			}
		
		}

		public static object GetActiveWindowObj(object WordApplicationObj)
		{
			try
			{
				return WordApplicationObj.GetType().InvokeMember("ActiveWindow", BindingFlags.GetProperty, null, WordApplicationObj, null);
			}
			catch (Exception exc)
			{
				Log.AddWarning("WordApplicationWrapper.ActiveWindow: " + exc.Message );
				return null;
			}
		}

		/// <summary>
		/// Reads Windows, then its Count, converted to int; on any failure the count stays 0. The
		/// Windows collection is released in finally whether or not Count succeeded.
		/// </summary>
		public static int GetWindowsCount(object WordApplicationObj)
		{
			 object windows = null;
			  int windowsCount = 0;
			try
			{
				windows = WordApplicationObj.GetType().InvokeMember("Windows", BindingFlags.GetProperty, null, WordApplicationObj, null);
				if (windows != null)
					windowsCount	= Convert.ToInt32(windows.GetType().InvokeMember("Count", BindingFlags.GetProperty, null, windows, null));
			}
			catch (Exception exc)
			{
				Log.AddWarning("WordApplicationWrapper.ActiveWindow: " + exc.Message );
				
			}finally
			{
				if (windows != null)
				{
					Marshal.ReleaseComObject(windows);
					windows = null;
				}
			}
			return windowsCount;
		}

		/// <summary>
		/// Works like GetWindowsCount but on the Documents collection, which is released in
		/// finally.
		/// </summary>
		public static int GetDocumentsCount(object WordApplicationObj)
		{
			object documents = null;
			int documentsCount = 0;
			try
			{
				documents = WordApplicationObj.GetType().InvokeMember("Documents", BindingFlags.GetProperty, null, WordApplicationObj, null);
				if (documents != null)
					documentsCount	= Convert.ToInt32(documents.GetType().InvokeMember("Count", BindingFlags.GetProperty, null ,documents, null));
			}
			catch (Exception exc)
			{
				Log.AddWarning("WordApplicationWrapper.ActiveWindow: " + exc.Message );
			}
			finally
			{
				if (documents != null)
				{
					Marshal.ReleaseComObject(documents);
					documents = null;
				}
			}
			return documentsCount;
		}

		/// <summary>
		/// Not cached: each read makes fresh COM calls through GetWindowsCount.
		/// </summary>
		public int WindowsCount
		{
			get
			{
				return GetWindowsCount(Object);
			}
		}

		public int DocumensCount
		{
			get
			{
				return GetDocumentsCount(Object);
			}
		}

		public string Version
		{
			get
			{
				return GetVersion(Object);
			}
		}

		/// <summary>
		/// Unlike the other static helpers this one does not catch, so a failed COM call reaches
		/// the caller. The current UI culture is passed to InvokeMember.
		/// </summary>
		public static string GetVersion(object WordApplicationObj)
		{
			return Convert.ToString(WordApplicationObj.GetType().InvokeMember("Version", BindingFlags.GetProperty, null, WordApplicationObj, null, CultureInfo.CurrentUICulture)) ;
		}

		/// <summary>
		/// Returns false when there is no active window; the window wrapper serves only as that
		/// check and is disposed at once. For v2000 the result is true without asking the object.
		/// For v2002 through v2010 it reads ShowWindowsInTaskbar, logging and rethrowing on
		/// failure. Any other version throws, and reading WordVersion can itself throw when the
		/// version string matches none of the known numbers.
		/// </summary>
		public bool GetShowWindowsInTaskbarProperty() 
		{
			WindowWrapper window = GetActiveWindow();
			bool result;
			if (window != null)
			{
				window.Dispose();

				switch(WordVersion)
				{
					case ObroVik.Extensions.OBDELIXWordVersion.v2000:
						result = true;
						break;
					case ObroVik.Extensions.OBDELIXWordVersion.v2002:
					case ObroVik.Extensions.OBDELIXWordVersion.v2003:
					case ObroVik.Extensions.OBDELIXWordVersion.v2007:
					case ObroVik.Extensions.OBDELIXWordVersion.v2010:
						try
						{
							result = Convert.ToBoolean(Object.GetType().InvokeMember("ShowWindowsInTaskbar",
								  BindingFlags.GetProperty, null, Object, null));
						}
						catch ( Exception exc)
						{
							Log.AddWarning("GetShowWindowsInTaskbarProperty: "+ exc.Message);
							throw exc;
						}
                        break;
					default:
						throw new System.Exception("GetShowWindowsInTaskbarProperty: Unknown WordVersion.");
				}
			}
			else
				result = false;

			return result;
		}

		#region WordVersion
		/// <summary>
		/// The tests run in order from "9.0" to "14.0", and each match overwrites the previous one,
		/// so when several match, the last wins. Version is read afresh for every test, and each
		/// read is a COM call. An empty version string returns vUnknown without throwing; a
		/// non-empty string that matches nothing throws. Only a successful match is logged and
		/// cached.
		/// </summary>
		public ObroVik.Extensions.OBDELIXWordVersion WordVersion
		{
			get
			{
				if( wordVersion != ObroVik.Extensions.OBDELIXWordVersion.vUnknown)
					return wordVersion;

				if( Version.Length > 0)
				{
					if(Globals.IndexOfOBDELIXString(Version, "9.0") >= 0) 
						wordVersion = ObroVik.Extensions.OBDELIXWordVersion.v2000;
					if(Globals.IndexOfOBDELIXString(Version, "10.0") >= 0) 
						wordVersion = ObroVik.Extensions.OBDELIXWordVersion.v2002;
					if(Globals.IndexOfOBDELIXString(Version, "11.0") >= 0) 
						wordVersion = ObroVik.Extensions.OBDELIXWordVersion.v2003;
					if(Globals.IndexOfOBDELIXString(Version, "12.0") >= 0) 
						wordVersion = ObroVik.Extensions.OBDELIXWordVersion.v2007;
					if(Globals.IndexOfOBDELIXString(Version, "14.0") >= 0)
						wordVersion = ObroVik.Extensions.OBDELIXWordVersion.v2010;
					if(wordVersion == ObroVik.Extensions.OBDELIXWordVersion.vUnknown)
					{
						throw new System.Exception("PowerPoint version is not defined. SetWordVersion.");
					}
					Log.AddSystemInfo(string.Concat("Word version: ",System.Enum.GetName( typeof(ObroVik.Extensions.OBDELIXWordVersion), wordVersion)) );
				}
				return wordVersion;
			}
		}
		#endregion //WordVersion
	}
	#endregion //WordApplicationWrapper

	#region DocumentWrapper
	/// <summary>
	/// Owns a lazily created EnvelopeWrapper and disposes it as part of its own disposal.
	/// </summary>
	internal class DocumentWrapper : ObroVik.Extensions.COMObjectWrapper
	{
		private EnvelopeWrapper envelope = null;

		public DocumentWrapper(object DocumentObject, bool NewRef, bool SelfReleasing)
			: base(DocumentObject, NewRef, SelfReleasing)
		{
		}

		public override void Dispose()
		{
			// The envelope is disposed and cleared before base.Dispose, so the child object is
			// released ahead of the document it came from.
			if (envelope != null)
			{
				envelope.Dispose();
				envelope = null;
			}
			base.Dispose();
		}

		public string Name
		{
			get
			{
				return Convert.ToString(comObject.GetType().InvokeMember("Name", BindingFlags.GetProperty, null, comObject, null));
			}
		}
		public object Object { get { return comObject; } }
		/// <summary>
		/// Created on the first read and then kept. If GetEnvelopeObj returns null the field stays
		/// null, so the next read tries again.
		/// </summary>
		public EnvelopeWrapper Envelope{
			get 
			{ 
				if (envelope == null)
				{
					object envelopeObject = GetEnvelopeObj(Object);

					if (envelopeObject != null)
						envelope = new EnvelopeWrapper(envelopeObject, false, true);
				}
				return envelope; 
			}
		}

		/// <summary>
		/// A failure to read Envelope is logged as a warning and returned as null.
		/// </summary>
		public static object GetEnvelopeObj(object DocumentObj)
		{
			try
			{
				return DocumentObj.GetType().InvokeMember("Envelope", BindingFlags.GetProperty, null, DocumentObj, null);
			}
			catch (Exception exc)
			{
				Log.AddWarning("DocumentWrapper.GetEnvelopeObj: " + exc.Message);
				return null;
			}
		}
	}
	#endregion //DocumentWrapper

	#region WindowWrapper
	internal class WindowWrapper : ObroVik.Extensions.COMObjectWrapper
	{
		public WindowWrapper(object WindowObject, bool NewRef, bool SelfReleasing)
			: base(WindowObject, NewRef, SelfReleasing)
		{
		}

		public object Object { get { return comObject; } }

		public string Caption
		{
			get
			{
				return Convert.ToString(comObject.GetType().InvokeMember("Caption", BindingFlags.GetProperty, null, comObject,null));
			}
		}

		/// <summary>
		/// Both get and set use late binding on every access. The value is not cached, and failures
		/// are not caught here.
		/// </summary>
		public bool EnvelopeVisible
		{
			get
			{
				return Convert.ToBoolean(Object.GetType().InvokeMember("EnvelopeVisible", BindingFlags.GetProperty, null, Object, null));
			}
			set
			{
				Object.GetType().InvokeMember( "EnvelopeVisible", BindingFlags.SetProperty, null, Object, 
					new object[]{value});
			}
		}
	}
	#endregion //WindowWrapper

	#region EnvelopeWrapper
	/// <summary>
	/// Holds only the envelope COM object; DocumentWrapper creates it and disposes it.
	/// </summary>
	internal class EnvelopeWrapper : ObroVik.Extensions.COMObjectWrapper
	{
		public EnvelopeWrapper(object EnvelopeObject, bool NewRef, bool SelfReleasing)
			: base(EnvelopeObject, NewRef, SelfReleasing)
		{
		}

		public object Object { get { return comObject; } }
	}
	#endregion //EnvelopeWrapper
}
