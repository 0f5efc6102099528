/*
 * Tracks the size and docking state of one region of an OBDELIXForm and keeps them in step with
 * the host application window and the registry. Initialize reads the parameters through a window
 * message and falls back to the registry; Store writes them back, with size under
 * ObdelixRegistryKey and state under ObdelixLocalRegistryKey. Setting State either sends it to the
 * application window or, for an injected form, shows or hides the form itself.
 */
using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using Microsoft.Win32;

namespace ObroVik.Extensions
{
	internal class ObdelixFormRegion 
	{
		private OBDELIXForm Owner;
		private int fSize;
		internal ObdelixInternalRegionState fState;

		private ObdelixRegionParam _obdelixRegionParam;
		public ObdelixFormRegion(OBDELIXForm AOwner):base()
		{
			Owner = AOwner;
			fSize = 0;
			fState = ObdelixInternalRegionState.ssUnknown;
			_obdelixRegionParam = new ObdelixRegionParam();
		}

		public int Size
		{
			get {
				return fSize;
			}
			set{
				if (value != fSize)
					fSize = value;
			}
		}

		public ObdelixInternalRegionState State
		{
			get {
				return fState;
			}
			set {
				Owner.ReleaseFloating();
				ObdelixInternalRegionState oldState = fState;
				fState = value;
				// While the owner is not visible only the field changes; nothing is sent, shown or
				// hidden.
				if (Owner.Visible)
				{
					try
					{
						if (!Owner.Injected)
						{
							ObdelixRegionParam obdelixRegion = new ObdelixRegionParam();
							// Only the state is carried by this message; the size slot holds -1
							// rather than fSize.
							obdelixRegion.Size = -1;
							obdelixRegion.State = fState;
							SetRegionParam(Owner.AppWindow.Handle, obdelixRegion, Owner.ObdelixLayout);
						}
						else
						{
							switch (value)
							{
								case ObdelixInternalRegionState.ssNormal:
									Owner.ShowOnTop();
									break;
								case ObdelixInternalRegionState.ssHidden:
									Owner.HideOfTop();
									break;
								// Minimizing toggles on the previous state: from ssNormal the form
								// is hidden, from any other state it is shown, so going from
								// ssHidden to ssMinimized brings it back.
								case ObdelixInternalRegionState.ssMinimized:
									if (oldState == ObdelixInternalRegionState.ssNormal)
										Owner.HideOfTop();
									else
										Owner.ShowOnTop();
									break;
							}
							Owner.AppWindow.ObdelixRefresh();
						}
					}
					catch(Exception Ex)
					{
						Log.AddException(Ex.Message, GetType().Name + ".SetState ");
						// The failure is logged and then thrown again, so callers of the setter
						// still see it.
						throw Ex;
					}
				}
			}
		}

		public void Initialize()
		{
			// Client layouts are always normal with size 0 and never touch the window message or
			// the registry.
			if (Owner.ObdelixLayout == OBDELIXWindowLayout.Client || Owner.IsClientLayout)
			{
				fState = ObdelixInternalRegionState.ssNormal;
				fSize = 0;
				return;
			}
			//----- For .NET version -------------------
			if (fState == ObdelixInternalRegionState.ssUnknown)
				_obdelixRegionParam.State = Owner.GetDefaultRegionState();
			// The user size only seeds the value; a successful message or a stored registry value
			// replaces it.
			Owner.GetUserSize(ref _obdelixRegionParam.Size);

			// The registry is read only when the handle is zero or the window does not answer with
			// msgResult; registry values that are absent leave the seeded fields as they are.
			if (!GetRegionParam(Owner.fAppWindow.Handle, ref _obdelixRegionParam, Owner.fObdelixLayout))
					RegistryLoad(ref _obdelixRegionParam);
			fState = _obdelixRegionParam.State;
			// Keeps the two low bits of the loaded state, so a stored 6 becomes 2.
			int intState = (int)fState & 0x0003;
			fState = (ObdelixInternalRegionState)intState;
			//------------------------------------------
			if (Owner.NeededRegionState != ObdelixInternalRegionState.ssUnknown)
			{
				//forces injected popping-up controls to be floatable by ESC in the internal editor
				fState = Owner.NeededRegionState;
				// Cleared so the requested state applies to one Initialize only.
				Owner.NeededRegionState = ObdelixInternalRegionState.ssUnknown;
			}
			fSize = _obdelixRegionParam.Size;

			// The mask above already limits the loaded value, so this catches a NeededRegionState
			// above 3.
			if ((int)fState > 0x0003) //it must be not more 0x0003 at any case
				fState = ObdelixInternalRegionState.ssNormal;
		}

		public void UpdateParam()
		{
			Owner.GetUserSize(ref fSize);
		}

		public void Store(int ASize, ObdelixInternalRegionState AState)
		{			
			if (Owner.ObdelixLayout == OBDELIXWindowLayout.Client || Owner.IsClientLayout)
				return;

			_obdelixRegionParam.Size = ASize;
			_obdelixRegionParam.State = AState;
			RegistrySave(_obdelixRegionParam);
		}

		internal void RegistryLoad(ref ObdelixRegionParam ARegion)
		{
			RegistryKey sub = null;
			RegistryKey localsub = null;
			object value = null;
			try
			{
				string lKey = Owner.ObdelixLayoutKey();
				sub = Owner.ObdelixRegistryKey();
				localsub = Owner.ObdelixLocalRegistryKey();
				if (sub != null)
				{
					value = sub.GetValue(lKey + OBDELIXForm.SizeKeyValue, null);
					if (value != null) 
						ARegion.Size = (int)value;
				}
				if (localsub != null)
				{
					value = localsub.GetValue(lKey + OBDELIXForm.StateKeyValue, null);
					if (value != null) 
					{
						// The value is cast straight from the registry object; a value of another
						// type throws, and the exception leaves RegistryLoad only after both keys
						// are closed in the finally block.
						ARegion.State = (ObdelixInternalRegionState)value;
						//docking button should overrides hide too
						if (!Owner.FSplitButtonVisible)
							if (ARegion.State == ObdelixInternalRegionState.ssHidden)
								ARegion.State = ObdelixInternalRegionState.ssMinimized;
					}
				}
			}
			finally
			{
				if (sub != null) sub.Close();
				if (localsub != null) localsub.Close();
			}
		}
		
		private bool RegistrySave(ObdelixRegionParam ARegion)
		{
			RegistryKey sub = null;
			RegistryKey localsub = null;
			bool rt = false;
			try
			{
				string lKey = Owner.ObdelixLayoutKey();
				sub = Owner.ObdelixRegistryKey();
				localsub = Owner.ObdelixLocalRegistryKey();
				if (sub != null)
				{
					sub.SetValue(lKey + OBDELIXForm.SizeKeyValue, ARegion.Size);
					rt = true;
				}
				if (localsub != null)
				{
					localsub.SetValue(lKey  + OBDELIXForm.StateKeyValue, (int)ARegion.State);
					rt = true;
				}
			}
			finally
			{
				if (sub != null)
				{
					sub.Close();
				}
				if(localsub != null)
				{
					localsub.Close();
				}
			}
			return rt;
		}

		internal static bool GetRegionParam(IntPtr RegionHandle, ref ObdelixRegionParam param, OBDELIXWindowLayout layout)
		{
			bool rslt = false;
			if (RegionHandle != IntPtr.Zero)
			{
				// The buffer is sized for the struct, read back only when the window answers
				// msgResult, and freed even if the call throws.
				IntPtr wp = Marshal.AllocHGlobal(Marshal.SizeOf(param));
				try
				{
					if ((int)SubclassMessages.msgGetRegionParam.SendMessage(RegionHandle, wp, (IntPtr)(int)layout) == OBDELIXWindowMessage.msgResult)
					{
						param = (ObdelixRegionParam)Marshal.PtrToStructure(wp, typeof(ObdelixRegionParam));
						rslt = true;
					}
					
				}
				finally
				{
					Marshal.FreeHGlobal(wp);
				}
			}
			return rslt;
		}

		internal static bool SetRegionParam(IntPtr RegionHandle, ObdelixRegionParam param, OBDELIXWindowLayout layout)
		{
			bool rslt = false;
			if (RegionHandle != IntPtr.Zero)
			{
				IntPtr wp = Marshal.AllocHGlobal(Marshal.SizeOf(param));
				try
				{
					Marshal.StructureToPtr(param, wp, false);
					if ((int)SubclassMessages.msgSetRegionParam.SendMessage(RegionHandle, wp, (IntPtr)(int)layout) == OBDELIXWindowMessage.msgResult)
						rslt = true;
				}
				finally
				{
					Marshal.FreeHGlobal(wp);
				}
			}
			return rslt;
		}
	}
}
