/*
 * Two plain value types: a rectangle given by its four edges, and a pair of normal and collapsed
 * splitter depths, each filled by its constructor.
 */
using System;
using System.Runtime.InteropServices;

namespace ObroVik.Extensions
{
	#region Structs

	/// <summary>
	/// Sequential layout keeps the four Int32 fields in declaration order when the struct is
	/// marshaled.
	/// </summary>
	[StructLayout(LayoutKind.Sequential, CharSet = CharSet.Auto)]
	internal struct OBDELIXRect
	{
		internal Int32 Left;
		internal Int32 Top;
		internal Int32 Right;
		internal Int32 Bottom;

		internal OBDELIXRect(Int32 left, Int32 top, Int32 right, Int32 bottom)
		{
			this.Left = left;
			this.Top = top;
			this.Right = right;
			this.Bottom = bottom;
		}
	}

	[StructLayout(LayoutKind.Sequential, CharSet = CharSet.Auto)]
	internal struct ObdelixSplitterDepth
	{
		internal Int32 Normal;
		internal Int32 Collapsed;

		internal ObdelixSplitterDepth(Int32 normal, Int32 collapsed)
		{
			this.Normal = normal;
			this.Collapsed = collapsed;
		}
	}

	#endregion
}
