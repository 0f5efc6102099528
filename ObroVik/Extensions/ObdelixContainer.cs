using System;
using System.Collections;
using System.Drawing;
using System.Runtime.InteropServices;

namespace ObroVik.Extensions
{
	/// <summary>The forms (ObdelixContainerForm: param and glyph) that share one region of the host window.</summary>
	internal class ObdelixContainer : ArrayList
	{
		private OBDELIXForm fOwner;

		internal ObdelixContainer(OBDELIXForm owner)
		{
			fOwner = owner;
		}

		internal OBDELIXForm Owner
		{
			get { return fOwner; }
		}

		internal int GetIndex(IntPtr formHandle)
		{
			for (int i = 0; i < Count; i++)
				if (((ObdelixContainerForm)this[i]).Param.FormHandle == formHandle)
					return i;
			return -1;
		}

		internal int GetIndex(ObdelixFormParam param)
		{
			return GetIndex(param.FormHandle);
		}

		internal void AddForm(ObdelixFormParam param)
		{
			if (GetIndex(param) >= 0)
				return;
			ObdelixContainerForm containerForm = new ObdelixContainerForm();
			containerForm.Param = param;
			containerForm.Glyph = GetGlyph(param.FormHandle);
			Add(containerForm);
		}

		internal void DeleteForm(ObdelixFormParam param)
		{
			int index = GetIndex(param);
			if (index >= 0)
				RemoveAt(index);
		}

		internal void ClearListForm()
		{
			Clear();
		}

		/// <summary>Hides every form of the region (ObdelixCommand.obdelixHideForm).</summary>
		internal void HideAllForm()
		{
			foreach (ObdelixContainerForm containerForm in ToArray())
				WindowsAPI.SendMessage(containerForm.Param.FormHandle, (int)SubclassMessages.msgObdelixCommand,
					(IntPtr)(int)ObdelixCommand.obdelixHideForm, IntPtr.Zero);
		}

		/// <summary>Takes over the list of forms another container sent (an array of ObdelixFormParam).</summary>
		internal void MoveList(IntPtr list, int count)
		{
			Clear();
			foreach (ObdelixFormParam param in ObdelixMarshal.PtrToObdelixFormParamArray(list, count))
				AddForm(param);
		}

		/// <summary>Replaces the param of the form that lParam (an ObdelixFormParam) names.</summary>
		internal void UpdateParam(IntPtr lParam)
		{
			ObdelixFormParam param = ObdelixMarshal.PtrToObdelixFormParam(lParam);
			int index = GetIndex(param);
			if (index >= 0)
			{
				ObdelixContainerForm containerForm = (ObdelixContainerForm)this[index];
				containerForm.Param = param;
				this[index] = containerForm;
			}
		}

		internal bool ExistClientLayout()
		{
			foreach (ObdelixContainerForm containerForm in this)
				if (containerForm.Param.Layout == OBDELIXWindowLayout.Client)
					return true;
			return false;
		}

		internal void Dispose()
		{
			Clear();
			fOwner = null;
		}

		/// <summary>Asks the form for its icon (msgGetPicture gives a GDI bitmap handle).</summary>
		private static Image GetGlyph(IntPtr formHandle)
		{
			IntPtr ptr = Marshal.AllocHGlobal(IntPtr.Size);
			try
			{
				if ((int)WindowsAPI.SendMessage(formHandle, (int)SubclassMessages.msgGetPicture, IntPtr.Zero, ptr) != WindowsAPI.SUCCESSCODE)
					return null;
				IntPtr hBitmap = Marshal.ReadIntPtr(ptr);
				Image glyph = Image.FromHbitmap(hBitmap);
				WindowsAPI.DeleteObject(hBitmap);
				return glyph;
			}
			finally
			{
				Marshal.FreeHGlobal(ptr);
			}
		}
	}
}
