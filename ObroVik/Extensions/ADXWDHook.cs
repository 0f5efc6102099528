/*
 * Three hooks share one ADXWDHook parent. The message hook watches focus messages and records in
 * parent.ActiveFormHandle the form that Utils.IsObdelixFormHandle finds for the focused window. It
 * also keeps parent.MenuActive up to date, using different messages for 2007/2010 hosts and for
 * 2000–2003 hosts. The keyboard hook reads the form handle through FormHandle. It decides whether
 * a keystroke goes to PreProcessCustomKey and whether it is swallowed. The return hook acts on the
 * host's answer to WM_MOUSEACTIVATE: when that answer is MA_ACTIVATEANDEAT, it posts a fresh
 * left-button-down so the discarded activating click still arrives. ADXWDHook creates and disposes
 * all three.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Runtime.InteropServices;

namespace ObroVik.Extensions
{
	internal class ADXWDKeyboardHook : OBDELIXKeyboardHook
	{
		private ADXWDHook fParent = null;
		protected override IntPtr FormHandle
		{
			get
			{
                // The first nonzero handle is cached. After that the parent is not consulted again
                // unless the setter stores IntPtr.Zero.
                if (fFormHandle != IntPtr.Zero) return fFormHandle;
				else
				{
					fFormHandle = fParent.ActiveFormHandle;
					return fFormHandle;
				}
			}
			set {fFormHandle = value;}
		}
		public ADXWDKeyboardHook(ADXWDHook parent): base()
		{
			fParent = parent;
		}
		protected override int CallbackFunction(int code, IntPtr wParam, IntPtr lParam)
		{
			try
			{
				// Reset on every call, so a swallow decision never carries over to the next
				// keystroke.
				lockMessage = false;
				if (code == WindowsAPI.HC_ACTION)
				{
					Keys ak = (Keys)(int)wParam;
					// Each modifier flag is true only while that modifier is held and the current
					// key is not the modifier itself. Pressing Ctrl alone gives ak = ControlKey,
					// so isCtrl stays false.
					bool isAlt =
						(AuditKeys[Keys.Menu].State == AuditKeyState.csPressed)
						&&
						(ak != Keys.Menu);
					bool isShift =
						(AuditKeys[Keys.ShiftKey].State == AuditKeyState.csPressed)
						&&
						(ak != Keys.ShiftKey);
					bool isCtrl =
						(AuditKeys[Keys.ControlKey].State == AuditKeyState.csPressed)
						&&
						(ak != Keys.ControlKey);
					bool isAltOnly = isAlt && !isShift && !isCtrl;
					// These keys go to the form: any key with a modifier, F1–F24, Delete, Insert,
					// or Alt-only with a key code from D0 (48) to Z (90). This only happens when a
					// form handle is known.
					bool isFxKeys = (ak >= Keys.F1 && ak <= Keys.F24) || (ak == Keys.Delete) || (ak == Keys.Insert);
					bool isKeyModifier = isAlt || isShift || isCtrl;
					bool isAlphaKeys = (ak >= Keys.D0 && ak <= Keys.Z) && isAltOnly;
					if ((isKeyModifier || isFxKeys || isAlphaKeys) && (FormHandle != IntPtr.Zero))
					{
						// The low 32 bits of lParam carry the keystroke flags. unchecked keeps the
						// cast from failing when bit 31 is set.
						lockMessage = PreProcessCustomKey((int)wParam, unchecked((int)lParam.ToInt64()), isAlt);
					}
					if (!lockMessage)
					{
						// Tab is offered to the form even when no form handle is known.
						if (ak == Keys.Tab)
						{
							lockMessage = PreProcessCustomKey((int)wParam, unchecked((int)lParam.ToInt64()), isAlt);
						}
					}
				}
				if (lockMessage)
				{
					// The next hook still runs, but with zeroed parameters. Returning 1 keeps the
					// key from reaching the target window.
					WindowsAPI.CallNextHookEx(HookHandle, code, IntPtr.Zero, IntPtr.Zero);
					return 1;
				}
				else
					return WindowsAPI.CallNextHookEx(HookHandle, code, wParam, lParam);
			}
			catch (Exception E)
			{
				string obdelixMessage = E.Message;
				Log.AddException(obdelixMessage, 
					String.Format("ADXWDKeyboardHook.CallbackFunction code = {0}, wParam = {1},  lParam = {2} \n{3}", code, wParam, lParam, E.StackTrace));
				// After an error the key passes through, and the next hook is not called for this
				// event.
				return 0;
			}
		}
	}

	internal class ADXWDMessageRetHook : OBDELIXMessageRetHook
	{
        private ADXWDHook fParent = null;
        public ADXWDMessageRetHook(ADXWDHook parent) :base() 
		{
            fParent = parent;
		}
        protected override int CallbackFunction(int code, IntPtr wParam, IntPtr lParam)
		{
			if (code == WindowsAPI.HC_ACTION)
			{
				// CWPRETSTRUCT carries the result the window procedure returned. This is what
				// allows the check on the WM_MOUSEACTIVATE answer.
				msg = (WindowsAPI.CWPRETSTRUCT)Marshal.PtrToStructure(lParam, typeof(WindowsAPI.CWPRETSTRUCT));
				switch (msg.message)
				{
                    case ADXWDHook.WM_MOUSEACTIVATE:
						if(msg.result == ADXWDHook.MA_ACTIVATEANDEAT)
						{
							Point ap = Control.MousePosition;
							WindowsAPI.RECT rect;
							WindowsAPI.GetWindowRect(msg.hWnd, out rect);
							// Turns the screen position into coordinates relative to the window
							// rectangle's top-left corner.
							ap.Offset(-rect.Left, -rect.Top);
							// X goes in the low word and Y in the high word. For example, x = 30
							// and y = 12 gives 30 + (12 << 16) = 786462.
							WindowsAPI.PostMessage(msg.hWnd, ADXWDHook.WM_LBUTTONDOWN, (IntPtr)ADXWDHook.MK_LBUTTON, (IntPtr)(ap.X + (ap.Y << 16)));
						}
						break;
				}
			}
            // Every message, handled or not, also goes through the base class callback.
            return base.CallbackFunction(code, wParam, lParam);
		}

	}

	internal class ADXWDMessageHook : OBDELIXMessageHook
	{
        private ADXWDHook fParent;
        protected IntPtr HostHandle = IntPtr.Zero;
		protected IntPtr ActiveControl = IntPtr.Zero;
		protected IntPtr ActiveFocus = IntPtr.Zero;
		protected IntPtr FormHandle = IntPtr.Zero;
		protected IntPtr LastFocus = IntPtr.Zero;
		private WindowsAPI.CWPSTRUCT msg = new WindowsAPI.CWPSTRUCT();
        public ADXWDMessageHook(ADXWDHook parent): base()
        {
            fParent = parent;
        }
        protected override int CallbackFunction(int code, IntPtr wParam, IntPtr lParam)
		{
			string ClassName;
			IntPtr Form = IntPtr.Zero;
			try
			{
				if (code == WindowsAPI.HC_ACTION)
				{					
					msg = (WindowsAPI.CWPSTRUCT) Marshal.PtrToStructure(lParam, typeof(WindowsAPI.CWPSTRUCT));
					switch (msg.message)
					{
						// The window gaining focus decides ActiveFormHandle. It becomes
						// IntPtr.Zero when that window belongs to no form.
						case ADXWDHook.WM_SETFOCUS:
							ActiveFocus = msg.hWnd;
							if (!Utils.IsObdelixFormHandle(ActiveFocus, ref Form))
								fParent.ActiveFormHandle = IntPtr.Zero;
							else fParent.ActiveFormHandle = Form;
							break;
						// For WM_KILLFOCUS, msg.wParam is the window receiving focus. On 2007/2010
						// hosts, focus leaving a NetUIHWND inside an NUIPane clears MenuActive and
						// gives focus back to the remembered form control. Focus moving into such
						// a window sets MenuActive and remembers the control that lost focus.
						case ADXWDHook.WM_KILLFOCUS:
							if(fParent.HostVersion == OBDELIXHostVersion.v2007 || fParent.HostVersion == OBDELIXHostVersion.v2010)
							{
								if(WindowsAPI.GetClassName(msg.hWnd) == "NetUIHWND")
								{
									ClassName = WindowsAPI.GetClassName(WindowsAPI.GetParent(msg.hWnd));
									if(ClassName == "NUIPane")
									{
										fParent.MenuActive = false;
										if(Utils.IsObdelixFormHandle(LastFocus, ref Form))
											WindowsAPI.SetFocus(LastFocus);
									}
								}
								else
								{
									if(WindowsAPI.GetClassName(msg.wParam) == "NetUIHWND")
									{
										ClassName = WindowsAPI.GetClassName(WindowsAPI.GetParent(msg.wParam));
										if(ClassName == "NUIPane")
										{
											fParent.MenuActive = true;
                                            LastFocus = msg.hWnd;
										}
                                    }
								}
							}
							// Runs for every host version. The form is taken from the window that
							// is about to receive focus.
							if (!Utils.IsObdelixFormHandle(msg.wParam, ref Form))
								fParent.ActiveFormHandle = IntPtr.Zero;
							else fParent.ActiveFormHandle = Form;
							break;
						case ADXWDHook.WM_SYSCOMMAND:
							if(fParent.HostVersion == OBDELIXHostVersion.v2000 || fParent.HostVersion == OBDELIXHostVersion.v2002|| fParent.HostVersion == OBDELIXHostVersion.v2003)
							{
								// Only a WM_SYSCOMMAND whose wParam equals 61696 sets the flag.
								// Other system commands leave it as it is.
								if ((int)msg.wParam == 61696)
									fParent.MenuActive = true;
							}
							break;
						case ADXWDHook.WM_ENTERIDLE:
							if(fParent.HostVersion == OBDELIXHostVersion.v2000 || fParent.HostVersion == OBDELIXHostVersion.v2002|| fParent.HostVersion == OBDELIXHostVersion.v2003)
							{
							// Only sets the flag, and only for an OpusApp window whose wParam
							// equals 2. Clearing happens on WM_CAPTURECHANGED.
							if(!fParent.MenuActive)
								if(WindowsAPI.GetClassName(msg.hWnd) == "OpusApp")
									if((int)msg.wParam == 2) fParent.MenuActive = true;
							}
							break;
                        case ADXWDHook.WM_CAPTURECHANGED:
							if(fParent.HostVersion == OBDELIXHostVersion.v2000 || fParent.HostVersion == OBDELIXHostVersion.v2002|| fParent.HostVersion == OBDELIXHostVersion.v2003) 
							{
							// msg.lParam is the window gaining capture. Zero means capture was
							// released by an MsoCommandBar, and that ends the menu state.
							if(fParent.MenuActive)
								if(WindowsAPI.GetClassName(msg.hWnd)=="MsoCommandBar")
									if(msg.lParam == IntPtr.Zero) 
									{
										fParent.MenuActive = false;
									}
							}
							break;
						default: break;
					}
				}
				// The hook chain continues for every message, whatever the switch did.
				return WindowsAPI.CallNextHookEx((int)HookHandle, code, wParam, lParam);
			}
			catch (Exception E)
			{
				string obdelixMessage = E.Message;
				Log.AddException(obdelixMessage, 
					String.Format("ADXWDMessageHook.CallbackFunction code = {0}, wParam = {1},  lParam = {2} \n{3}", code, wParam, lParam, E.StackTrace));
				return 0;
			}
		}
	}

	/// <summary>
	/// Owns the three hooks and the state they share. MenuActive is written and read by the message
	/// hook. ActiveFormHandle is written by the message hook and read by the keyboard hook.
	/// </summary>
	internal class ADXWDHook : OBDELIXCustomHostHook
	{
		private ADXWDKeyboardHook obdelixWdKeyboardHook;
		private ADXWDMessageHook obdelixWdMessageHook;
        private ADXWDMessageRetHook obdelixWdMessageRetHook;
		public OBDELIXHostVersion HostVersion {get {return fHostVersion;}}
		internal bool MenuActive = false;
		private OBDELIXHostVersion fHostVersion = OBDELIXHostVersion.vUnknown;
		#region Host Window Messages
		internal const int WM_SETFOCUS = 0x0007;			//7
		internal const int WM_KILLFOCUS = 0x0008;			//8
		internal const int WM_MOUSEACTIVATE = 0x0021;		//33
		internal const int WM_SYSCOMMAND = 0x0112;			//274
		internal const int WM_ENTERIDLE = 0x0121;			//289
		internal const int WM_LBUTTONDOWN = 0x0201;			//513
		internal const int WM_CAPTURECHANGED = 0x0215;		//533
		internal const int MK_LBUTTON = 0x0001;
		internal const int MA_ACTIVATEANDEAT = 2;
		#endregion Host Window Messages

		/// <summary>
		/// The message hooks are created before the keyboard hook. All three get this instance
		/// before any of them can call back.
		/// </summary>
		public ADXWDHook(int AHostVersion)
		{
			fHostVersion = (OBDELIXHostVersion)AHostVersion;

			obdelixWdMessageHook = new ADXWDMessageHook(this);
            obdelixWdMessageRetHook = new ADXWDMessageRetHook(this);
			obdelixWdKeyboardHook = new ADXWDKeyboardHook(this);
		}
		public void Dispose()
		{
			if (obdelixWdKeyboardHook != null)
				obdelixWdKeyboardHook.Dispose();
			if (obdelixWdMessageHook != null)
				obdelixWdMessageHook.Dispose();
			if (obdelixWdMessageRetHook != null)
				obdelixWdMessageRetHook.Dispose();
		}
	}
}
