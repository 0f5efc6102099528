using System;
using System.Drawing;

namespace ObroVik.Extensions
{
	internal static class PictureHelper
	{
		/// <summary>Gives a GDI bitmap handle of the picture; the receiver owns (and deletes) it.</summary>
		internal static void GetPicturePointer(Bitmap picture, ref IntPtr handle)
		{
			handle = picture.GetHbitmap();
		}
	}
}
