/*
 * Copies ObdelixFormParam, ObdelixDragItemParams and WINDOWPOS values between managed code and
 * unmanaged memory. Arrays are laid out contiguously, with element pos at the base address plus
 * pos times the marshaled size. The NewPtr methods allocate with AllocHGlobal and fill the block
 * through the matching Save method. The caller owns each block and releases it with FreeHGlobal.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace ObroVik.Extensions
{
	#region ObdelixMarshal

	internal class ObdelixMarshal
	{
		public const Int32 PointerSize = 0;
		// ObdelixFormParam
		public static ObdelixFormParam PtrToObdelixFormParam(IntPtr ptr)
		{
			return (ObdelixFormParam)Marshal.PtrToStructure(ptr, typeof(ObdelixFormParam));
		}

		/// <summary>
		/// Reads count consecutive structures; any failure is logged as a warning and rethrown.
		/// </summary>
		public static ObdelixFormParam[] PtrToObdelixFormParamArray(IntPtr ptrArray, Int32 count)
		{
			try
			{
				ObdelixFormParam[] Params = new ObdelixFormParam[count];
				Int32 size = Marshal.SizeOf(typeof(ObdelixFormParam));
				// The base address is widened to Int64 so 64-bit pointers keep their value through
				// the offset arithmetic. With an element size of 40 bytes, element 3 starts at
				// byte 120.
				Int64 basePtr = (Int64)ptrArray;
				IntPtr ptrCurrent;

				for (Int32 pos = 0; pos < count; pos++)
				{
					ptrCurrent = (IntPtr)(basePtr + pos * size);
					Params[pos] = PtrToObdelixFormParam(ptrCurrent);
				}
				return Params;
			}
			catch (Exception err)
			{
				Log.AddWarning("PtrToObdelixFormParamArray: " + err.Message);
				throw err;
			}
		}

		/// <summary>
		/// Same read, but it fills the caller's list after clearing it. After a failure the list
		/// holds only the elements read so far.
		/// </summary>
		public static void PtrToObdelixFormParamArray(IntPtr ptrArray, Int32 count, ref ArrayList formParams)
		{
			try
			{
				formParams.Clear();
				Int32 size = Marshal.SizeOf(typeof(ObdelixFormParam));
				Int64 basePtr = (Int64)ptrArray;
				IntPtr ptrCurrent;
				ObdelixFormParam Param;

				for (Int32 pos = 0; pos < count; pos++)
				{
					ptrCurrent = (IntPtr)(basePtr + pos * size);
					Param = PtrToObdelixFormParam(ptrCurrent);
					formParams.Add(Param);
				}
			}
			catch (Exception err)
			{
				Log.AddException(err.Message, "IntPtrMarshal.PtrToObdelixFormParamArray");
				throw err;
			}
		}

		/// <summary>
		/// Writes every array element into a block that must already hold array.Length structures.
		/// Unlike the single-struct overload, it does not check for a zero pointer.
		/// </summary>
		public static void SaveToExistsPtr(ObdelixFormParam[] array, IntPtr ptrArray)
		{
			ObdelixFormParam Param;
			IntPtr ptr;
			Int32 size = Marshal.SizeOf(typeof(ObdelixFormParam));
			Int64 basePtr = (Int64)ptrArray;
			for (Int32 pos = 0; pos < array.Length; pos++)
			{
				ptr = (IntPtr)(basePtr + pos * size);
				Param = array[pos];
				Marshal.StructureToPtr(Param, ptr, false);
			}
		}

		public static void SaveObdelixDragItemsArrayToExistsPtr(ArrayList array, IntPtr ptrArray)
		{
			IntPtr curPtr;
			Int32 size = Marshal.SizeOf(typeof(ObdelixDragItemParams));
			Int64 basePtr = (Int64)ptrArray;
			for (Int32 pos = 0; pos < array.Count; pos++)
			{
				curPtr = (IntPtr)(basePtr + pos * size);
				Marshal.StructureToPtr((ObdelixDragItemParams)array[pos], curPtr, false);
			}
		}

		public static IntPtr NewPtrForObdelixDragItems(ArrayList array)
		{
			IntPtr ptr = Marshal.AllocHGlobal(array.Count * Marshal.SizeOf(typeof(ObdelixDragItemParams)));
			SaveObdelixDragItemsArrayToExistsPtr(array, ptr);
			return ptr;
		}
		/// <summary>
		/// Each list item must be an ObdelixContainerForm; its Param field is what gets written.
		/// </summary>
		public static void SaveObdelixFormParamArrayToExistsPtr(ArrayList array, IntPtr ptrArray)
		{
			ObdelixContainerForm Param;
			IntPtr ptr;
			Int32 size = Marshal.SizeOf(typeof(ObdelixFormParam));
			Int64 basePtr = (Int64)ptrArray;
			for (Int32 pos = 0; pos < array.Count; pos++)
			{
				ptr = (IntPtr)(basePtr + pos * size);
				Param = (ObdelixContainerForm)array[pos];
				Marshal.StructureToPtr(Param.Param, ptr, false);
			}
		}

		public static IntPtr NewPtrForObdelixFormParamArray(ArrayList array)
		{
			IntPtr ptr = Marshal.AllocHGlobal(array.Count * Marshal.SizeOf(typeof(ObdelixFormParam)));
			SaveObdelixFormParamArrayToExistsPtr(array, ptr);
			return ptr;
		}

		public static IntPtr NewPtr(ObdelixFormParam[] array)
		{
			IntPtr ptr = Marshal.AllocHGlobal(array.Length * Marshal.SizeOf(typeof(ObdelixFormParam)));
			SaveToExistsPtr(array, ptr);
			return ptr;
		}

		public static IntPtr NewPtr(ObdelixFormParam theStruct)
		{
			IntPtr ptr = Marshal.AllocHGlobal(Marshal.SizeOf(typeof(ObdelixFormParam)));
			SaveToExistsPtr(theStruct, ptr);
			return ptr;
		}

		/// <summary>
		/// A zero pointer is skipped silently.
		/// </summary>
		public static void SaveToExistsPtr(ObdelixFormParam theStruct, IntPtr ptr)
		{
			if (ptr != IntPtr.Zero)
			{
				// Because fDeleteOld is false, whatever the block held before is overwritten
				// without being released.
				Marshal.StructureToPtr(theStruct, ptr, false);
			}
		}

		// WINDOWPOS
		public static WindowsAPI.WINDOWPOS PtrToWINDOWPOS(IntPtr ptr)
		{
			return (WindowsAPI.WINDOWPOS)Marshal.PtrToStructure(ptr, typeof(WindowsAPI.WINDOWPOS));
		}

		public static void SaveToExistsPtr(WindowsAPI.WINDOWPOS theStruct, IntPtr ptr)
		{
			if (ptr != IntPtr.Zero)
			{
				Marshal.StructureToPtr(theStruct, ptr, false);
			}
		}

		public static IntPtr NewPtr(WindowsAPI.WINDOWPOS theStruct)
		{
			IntPtr ptr = Marshal.AllocHGlobal(Marshal.SizeOf(typeof(WindowsAPI.WINDOWPOS)));
			Marshal.StructureToPtr(theStruct, ptr, false);
			return ptr;
		}

	}
	#endregion

}
