/*
 * Owns a message hook and a keyboard hook, both built with this object as parent, and the state
 * they share. The message hook writes ActiveFormHandle and MenuActive, and the keyboard hook reads
 * ActiveFormHandle. Dispose releases the keyboard hook first, then the message hook.
 */
namespace ObroVik.Extensions
{
	/// <summary>
	/// Хук хоста
	/// </summary>
	internal class ADXPPHook : OBDELIXCustomHostHook
	{
		#region Поля
		private	ADXPPKeyboardHook		obdelixPPKeyboardHook;
		private	ADXPPMessageHook		obdelixPPMessageHook;
		#endregion

		#region Конструкторы и деструктор

		public OBDELIXHostVersion HostVersion
		{
			get
			{
				return fHostVersion;
			}
		}

		internal bool				MenuActive		=	false;

		private	OBDELIXHostVersion	fHostVersion	=	OBDELIXHostVersion.vUnknown;
		public ADXPPHook(int	AHostVersion)
		{
			// The int argument is cast directly to OBDELIXHostVersion. The message hook compares
			// this value against v2007 and v2010.
			fHostVersion		=	(OBDELIXHostVersion)AHostVersion;
			obdelixPPMessageHook	=	new ADXPPMessageHook(this);
			obdelixPPKeyboardHook	=	new ADXPPKeyboardHook(this);
		}
		#endregion

		#region Support routines
		public void	Dispose()
		{
			if (obdelixPPKeyboardHook != null)
			{
				obdelixPPKeyboardHook.Dispose();
			}
			if (obdelixPPMessageHook != null)
			{
				obdelixPPMessageHook.Dispose();
			}
		}
		#endregion

	}

}
