/*
 * Hooks keyboard and window messages for a host whose windows have the classes XLMAIN, XLDESK and
 * EXCEL6/EXCEL7. The keyboard hook refreshes parent.ActiveFormHandle from the focused window on
 * every keystroke. It sends the key to the form, to a browser control or to the host, based on
 * GetKeyFilterAction. The message hook tracks window activation, menu state, IME composition and
 * focus. It raises BeforeCellEdit and AfterCellEdit in pairs through the fEditMode flag. ADXXLHook
 * holds the shared state and events, and builds and disposes both hooks.
 */
using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;

namespace ObroVik.Extensions
{
	internal class ADXXLKeyboardHook:OBDELIXKeyboardHook
	{
		private ADXXLHook fParent = null;
		protected override IntPtr FormHandle
		{
			get
			{
				// Always rereads the parent, so FormHandle follows the focus update made at the
				// start of each callback.
				fFormHandle = fParent.ActiveFormHandle;
				return fFormHandle;
			}
			set {fFormHandle = value;}
		}
		/// <summary>
		/// With Alt as the only modifier, these keys skip pre-processing and go straight to
		/// ProcessKeyAction.
		/// </summary>
		internal Keys[] SearchArrow = new Keys[] {Keys.Left, Keys.Right, Keys.Up, Keys.Down};
		public ADXXLKeyboardHook(IntPtr ObdelixHostHandle, ADXXLHook parent): base()
		{
			fParent = parent;
			HostHandle = ObdelixHostHandle;
		}
        public override void Dispose()
        {
            base.Dispose();
        }
		protected override int CallbackFunction(int code, IntPtr wParam, IntPtr lParam)
		{
			try
			{
				lockMessage = false;
				// SendToObdelixForm is the default. Keys that never reach GetKeyFilterAction still
				// take the first case of the switch below.
				keyFilterAction = OBDELIXKeyFilterAction.SendToObdelixForm;
				if (code == WindowsAPI.HC_ACTION)
				{
					Keys ak = (Keys)(int)wParam;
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
					bool isFxKeys = (ak >= Keys.F1 && ak <= Keys.F24) || (ak == Keys.Delete) || (ak == Keys.Insert);
					bool isKeyModifier = isAlt || isShift || isCtrl;
					bool isAlphaKeys = (ak >= Keys.D0 && ak <= Keys.Z) && isAltOnly;
					IntPtr tempForm = IntPtr.Zero;
					// The form is found again from the focused window on every keystroke, not only
					// on focus messages.
					bool isForm = Utils.IsObdelixFormHandle(WindowsAPI.GetFocus(), ref tempForm);
					if(isForm == false)
						fParent.ActiveFormHandle = IntPtr.Zero;
					else fParent.ActiveFormHandle = tempForm;
					// While a host menu is active, every key passes through untouched.
					if (!fParent.MenuActive)
					{
						// Skips the Alt key itself while it is held down, so pressing Alt alone
						// never reaches the form.
						if ((ak != Keys.Menu) || (AuditKeys[Keys.Menu].State != AuditKeyState.csPressed))
						{
							if ((isKeyModifier || isFxKeys) && (FormHandle != IntPtr.Zero))
							{
								if (Array.IndexOf(SearchArrow, ak) >= 0 && isAltOnly)
									lockMessage = ProcessKeyAction((int)wParam, unchecked((int)lParam.ToInt64()));
								else
									lockMessage = PreProcessCustomKey((int)wParam, unchecked((int)lParam.ToInt64()), isAlt);
							}
							// If the key was already consumed, or is an Alt-only letter or digit,
							// no routing happens. In the second case the key was offered to
							// PreProcessCustomKey but not taken.
							if (!lockMessage && !isAlphaKeys)
							{
								// Without a modifier or function key, or without a form,
								// obdelixKeyEvent is not filled and the default action stays.
								if ((isKeyModifier || isFxKeys) && (FormHandle != IntPtr.Zero))
								{
									obdelixKeyEvent.Alt = isAlt;
									obdelixKeyEvent.Control = isCtrl;
									obdelixKeyEvent.Shift = isShift;
									obdelixKeyEvent.KeyCode = ak;
									obdelixKeyEvent.State = AuditKeys[ak].State;
									obdelixKeyEvent.KeyValue = unchecked((int)lParam.ToInt64());
									keyFilterAction = GetKeyFilterAction();
								}

								switch (keyFilterAction)
								{
									case OBDELIXKeyFilterAction.SendToObdelixForm:
										// In a browser control, Delete and Tab are pre-processed.
										// Clipboard keys are also pre-processed, but their result
										// is ignored. Any other key goes to ProcessKeyAction.
										// Afterwards the key is swallowed exactly when a form
										// handle is known.
										if (Utils.IsWebBrowser(WindowsAPI.GetFocus()))
										{
											if (ak == Keys.Delete || ak == Keys.Tab)
											{
												lockMessage = PreProcessCustomKey((int)wParam, unchecked((int)lParam.ToInt64()), isAlt);
											}
											else
											{
												// && binds tighter than ||. This matches Ctrl+C/V/X,
												// or Insert with Ctrl or Shift.
												if ((ak == Keys.C || ak == Keys.V || ak == Keys.X) && isCtrl || (ak == Keys.Insert) && (isCtrl || isShift))
												{
													PreProcessCustomKey((int)wParam, unchecked((int)lParam.ToInt64()), isAlt);
												}
												else
													ProcessKeyAction((int)wParam, unchecked((int)lParam.ToInt64()));
											}
											lockMessage = (FormHandle != IntPtr.Zero) ? true : false;
										}
										else
										{
											if (ak == Keys.Tab)
											{
												lockMessage = PreProcessCustomKey((int)wParam, unchecked((int)lParam.ToInt64()), isAlt);
											}
											else if (ak != Keys.ControlKey && ak != Keys.ShiftKey)
												lockMessage = ProcessKeyAction((int)wParam, unchecked((int)lParam.ToInt64()));
										}
										break;
									case OBDELIXKeyFilterAction.SendToHostApplication:
										// Focus moves to the host only on the press. lockMessage
										// stays false, so the key itself also passes on.
										if (AuditKeys[ak].State == AuditKeyState.csPressed)
											WindowsAPI.SetFocus(HostHandle);
										break;
								}
							}
						}
					}
				}
				if (lockMessage)
				{
					WindowsAPI.CallNextHookEx(HookHandle, code, IntPtr.Zero, IntPtr.Zero);
					return 1;
				}
				else
				{
					return WindowsAPI.CallNextHookEx(HookHandle, code, wParam, lParam);
				}
			}
			catch (Exception E)
			{
				string obdelixMessage = E.Message;
				Log.AddException(obdelixMessage, 
					String.Format("ADXXLKeyboardHook.CallbackFunction code = {0}, wParam = {1},  lParam = {2} \n{3}", code, wParam, lParam, E.StackTrace));
				// Exceptions are logged, and the key is released without calling the next hook.
				return 0;
			}
		}
	}

	internal class ADXXLMessageHook : OBDELIXMessageHook
	{
        private ADXXLHook fParent;
        protected IntPtr HostHandle = IntPtr.Zero;
        protected IntPtr ActiveControl = IntPtr.Zero;
        /// <summary>
        /// Set when BeforeCellEdit fires and cleared when AfterCellEdit fires. Each edit raises at
        /// most one event of each kind, and an After event only follows a Before.
        /// </summary>
        bool fEditMode = false;
        protected IntPtr ActiveFocus = IntPtr.Zero;
        protected IntPtr FormHandle = IntPtr.Zero;
        protected IntPtr LastFocus = IntPtr.Zero;
        private WindowsAPI.CWPSTRUCT msg = new WindowsAPI.CWPSTRUCT();
        public ADXXLMessageHook(IntPtr ObdelixHostHandle, ADXXLHook parent): base()
		{
			HostHandle = ObdelixHostHandle;
			fParent = parent;
		}
		protected override int CallbackFunction(int code, IntPtr wParam, IntPtr lParam)
		{
			try
			{
                string sClassName = "";
                IntPtr Form = IntPtr.Zero;
                if (code == WindowsAPI.HC_ACTION)
				{
					msg = (WindowsAPI.CWPSTRUCT) Marshal.PtrToStructure(lParam, typeof(WindowsAPI.CWPSTRUCT));
					switch (msg.message)
					{
                        case ADXXLHook.WM_ACTIVATE:
                            if (WindowsAPI.GetClassName(msg.hWnd) == "XLMAIN")
                            {
                                // The low word of wParam is the activation state and the high word
                                // is the minimized flag. For example, 0x00000001 gives nLo = 1 and
                                // nHi = 0, so the focus command is posted. 0x00010001 gives nHi =
                                // 1, so the active form is remembered instead.
                                int nLo = ((int)msg.wParam) & 0xFFFF;
                                int nHi = ((int)msg.wParam) >> 16;
                                if (nLo != 0 && nHi == 0)
                                {
                                    if (ActiveControl != IntPtr.Zero)
                                    {
                                        // The focus request is posted, not sent, so it runs after
                                        // activation finishes. ActiveControl is then cleared, so
                                        // the request goes out only once per remembered form.
                                        WindowsAPI.PostMessage(ActiveControl, (int)SubclassMessages.msgObdelixCommand, (IntPtr)(int)ObdelixCommand.obdelixSetFocus, IntPtr.Zero);
                                        ActiveControl = IntPtr.Zero;
                                    }
                                }
                                else
                                {
                                    // IsObdelixFormHandle writes the form into the FormHandle
                                    // field through ref. That value is then remembered for the
                                    // next activation.
                                    if (Utils.IsObdelixFormHandle(ActiveFocus, ref FormHandle))
                                        ActiveControl = FormHandle;
                                }
                            }
                            break;
						case ADXXLHook.WM_CAPTURECHANGED:
							if (fParent.HostVersion == OBDELIXHostVersion.v2000 || fParent.HostVersion == OBDELIXHostVersion.v2002 || fParent.HostVersion == OBDELIXHostVersion.v2003)
							{
								if (fParent.MenuActive)
								{
									// msg.lParam is the window gaining capture. Zero from a
									// command bar or its popup ends the menu state.
									if (msg.lParam == IntPtr.Zero)
									{
										sClassName = WindowsAPI.GetClassName(msg.hWnd);
										if (sClassName == "MsoCommandBar" || sClassName == "MsoCommandBarPopup")
											fParent.MenuActive = false;
									}
								}
							}
							break;
						case ADXXLHook.WM_ENTERIDLE:
							if (fParent.HostVersion == OBDELIXHostVersion.v2000 || fParent.HostVersion == OBDELIXHostVersion.v2002 || fParent.HostVersion == OBDELIXHostVersion.v2003)
							{
								if (!fParent.MenuActive)
									if (WindowsAPI.GetClassName(msg.hWnd) == "XLMAIN")
										if (((int)msg.wParam) == 2)
											fParent.MenuActive = true;
							}
							break;
						case ADXXLHook.WM_PARENTNOTIFY:
							// Casting to short keeps the low word of wParam, which holds the child
							// event code, and drops the high word.
							short eventCode = (short)(int)msg.wParam;
							if (eventCode == ADXXLHook.WM_LBUTTONDOWN || eventCode == ADXXLHook.WM_RBUTTONDOWN || eventCode == ADXXLHook.WM_MBUTTONDOWN)
							{
								// A mouse click on the XLDESK area while a form has focus sends
								// focus back to the host window, but only if that window is
								// visible.
								if (fParent.ActiveFormHandle != IntPtr.Zero)
								{
									if (WindowsAPI.GetClassName(msg.hWnd) == "XLDESK")
									{
										if (WindowsAPI.IsWindowVisible(HostHandle))
											WindowsAPI.SetFocus(HostHandle);
									}
								}
							}
							break;
						case ADXXLHook.WM_SYSCOMMAND:
							if (fParent.HostVersion == OBDELIXHostVersion.v2000 || fParent.HostVersion == OBDELIXHostVersion.v2002 || fParent.HostVersion == OBDELIXHostVersion.v2003)
							{
								// Only a wParam equal to 61696 sets the flag.
								if (((int)msg.wParam) == 61696)
									fParent.MenuActive = true;
							}
							break;
						case ADXXLHook.WM_IME_STARTCOMPOSITION:
							// These two messages mark the start and end of IME composition in a
							// flag on the parent, kept across calls.
							fParent.IsIMEComposition = true;
							break;
						case ADXXLHook.WM_IME_ENDCOMPOSITION:
							fParent.IsIMEComposition = false;
							break;
						case ADXXLHook.WM_SETFOCUS:
							ActiveFocus = msg.hWnd;
							if (!Utils.IsObdelixFormHandle(ActiveFocus, ref Form))
								fParent.ActiveFormHandle = IntPtr.Zero;
							else fParent.ActiveFormHandle = Form;
							sClassName = WindowsAPI.GetClassName(msg.hWnd);
							if(!fEditMode)
							{
								// For WM_SETFOCUS, msg.wParam is the window losing focus. An edit
								// starts when focus moves from EXCEL7 to EXCEL6, or onto any
								// window of class "EXCEL<".
								if((WindowsAPI.GetClassName(msg.wParam) == "EXCEL7" && sClassName == "EXCEL6")
									||(sClassName == "EXCEL<"))
								{
									fParent.DoBeforeCellEdit();
									fEditMode = true;
								}
							}
							break;
						case ADXXLHook.WM_KILLFOCUS:
							// On 2007/2010 hosts, focus leaving a NetUIHWND under an NUIPane
							// clears MenuActive. It then restores focus to the remembered form
							// control if that control is still visible. Focus entering such a
							// window sets MenuActive and remembers the control that lost focus.
							if(fParent.HostVersion == OBDELIXHostVersion.v2007 || fParent.HostVersion == OBDELIXHostVersion.v2010)
							{
								if(WindowsAPI.GetClassName(msg.hWnd) == "NetUIHWND")
								{
									sClassName = WindowsAPI.GetClassName(WindowsAPI.GetParent(msg.hWnd));
									if(sClassName == "NUIPane")
									{
										fParent.MenuActive = false;
										if(Utils.IsObdelixFormHandle(LastFocus, ref Form))
											if(WindowsAPI.IsWindowVisible(LastFocus))
												WindowsAPI.SetFocus(LastFocus);
									}
								}
								else
								{
									if(WindowsAPI.GetClassName(msg.wParam) == "NetUIHWND")
									{
										sClassName = WindowsAPI.GetClassName(WindowsAPI.GetParent(msg.wParam));
										if(sClassName == "NUIPane")
										{
											fParent.MenuActive = true;
											LastFocus = msg.hWnd;
										}
									}
								}
							}
							if (!Utils.IsObdelixFormHandle(msg.wParam, ref Form))
								fParent.ActiveFormHandle = IntPtr.Zero;
							else fParent.ActiveFormHandle = Form;
							// Here msg.wParam is the window receiving focus. The edit ends when
							// focus goes to EXCEL7 from EXCEL6 or "EXCEL<". This mirrors the start
							// condition used on WM_SETFOCUS.
							string sClassNameW = WindowsAPI.GetClassName(msg.wParam);
							sClassName = WindowsAPI.GetClassName(msg.hWnd);
							if(fEditMode)
							{
								if(sClassNameW == "EXCEL7" && (sClassName =="EXCEL6" || sClassName == "EXCEL<"))
								{
									fParent.DoAfterCellEdit();
									fEditMode = false;
								}
							}
							break;
						default: break;
					}
				}
				// The chain continues for every message, and the next hook's result is returned.
				return WindowsAPI.CallNextHookEx((int)HookHandle, code, wParam, lParam);
			}
			catch (Exception E)
			{
				string obdelixMessage = E.Message;
				Log.AddException(obdelixMessage, 
					String.Format("ADXXLMessageHook.CallbackFunction code = {0}, wParam = {1},  lParam = {2} \n{3}", code, wParam, lParam, E.StackTrace));
				return 0;
			}
		}
	}

	internal class ADXXLHook : OBDELIXCustomHostHook
	{
		private ADXXLKeyboardHook obdelixXlKeyboardHook;
		private ADXXLMessageHook obdelixXlMessageHook;
		internal bool MenuActive = false;
		private OBDELIXHostVersion fHostVersion = OBDELIXHostVersion.vUnknown;
		public OBDELIXHostVersion HostVersion {get {return fHostVersion;}}
		/// <summary>
		/// Both events are raised without arguments, on the thread that runs the message hook.
		/// </summary>
		public event ObdelixXLCellEventHandler BeforeCellEdit;
		public event ObdelixXLCellEventHandler AfterCellEdit;
		#region Host Window Messages
		internal const int WM_ACTIVATE = 0x0006;				//6
		internal const int WM_SETFOCUS = 0x0007;				//7
		internal const int WM_KILLFOCUS = 0x0008;				//8
		internal const int WM_IME_STARTCOMPOSITION = 0x010D;	//269
		internal const int WM_IME_ENDCOMPOSITION = 0x010E;		//270
		internal const int WM_SYSCOMMAND = 0x0112;				//274
		internal const int WM_ENTERIDLE = 0x0121;				//289
		internal const int WM_LBUTTONDOWN = 0x0201;				//513
		internal const int WM_RBUTTONDOWN = 0x0204;				//516
		internal const int WM_MBUTTONDOWN = 0x0207;				//519
		internal const int WM_PARENTNOTIFY = 0x0210;			//528
		internal const int WM_CAPTURECHANGED = 0x0215;			//533
		#endregion Host Window Messages
		
		/// <summary>
		/// Does nothing when no handler is attached.
		/// </summary>
		internal void DoBeforeCellEdit()
		{
			if(BeforeCellEdit != null)
				BeforeCellEdit();
		}
		internal void DoAfterCellEdit()
		{
			if(AfterCellEdit != null)
				AfterCellEdit();
		}
		/// <summary>
		/// The same host handle goes to both hooks. The keyboard hook uses it to return focus for
		/// SendToHostApplication keys. The message hook uses it after clicks on XLDESK.
		/// </summary>
		public ADXXLHook(int AHostVersion, IntPtr AHostHandle): base()
		{
			fHostVersion = (OBDELIXHostVersion) AHostVersion;
			obdelixXlMessageHook = new ADXXLMessageHook(AHostHandle, this);
			obdelixXlKeyboardHook = new ADXXLKeyboardHook(AHostHandle, this);
		}
		/// <summary>
		/// Only the hooks are disposed here. Subscribers to the cell-edit events stay attached.
		/// </summary>
		public void Dispose()
		{
			if(obdelixXlKeyboardHook != null)
			{
				obdelixXlKeyboardHook.Dispose();
			}
			if(obdelixXlMessageHook != null)
			{
				obdelixXlMessageHook.Dispose();
			}
		}
	}
}
