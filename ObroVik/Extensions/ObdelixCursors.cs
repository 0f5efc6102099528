/*
 * Lazily loads two drag cursors from icon resources embedded in the executing assembly and caches
 * each in a static field, so every later read of a property returns the same Cursor object, and
 * disposing it would affect all callers.
 */
using System.Reflection;
using System.IO;
using System.Windows.Forms;

namespace ObroVik.Extensions
{
	internal class ObdelixCursors
	{
		// cursor's singletons cache 
		private static Cursor dragValid = null;
		private static Cursor dragInvalid = null;

    public ObdelixCursors()
    {
    }

    public static Cursor DragValid
    {
      get 
      {
				if (dragValid != null)
					return dragValid;

				Assembly assemb = Assembly.GetExecutingAssembly();

				// create cursor instance just from cursor file
				Stream stream = assemb.GetManifestResourceStream(Utils.GetResourcePath() + ".OBDELIXDragValid.ico");

				// The manifest resource name is the dotted path from Utils.GetResourcePath
				// followed by the icon file name; the cursor is kept for all later reads.
				dragValid = new Cursor(stream);

				return dragValid;
      }
    }

    public static Cursor DragInvalid 
    {
      get 
      {
				if (dragInvalid != null)
					return dragInvalid;

				Assembly assemb = Assembly.GetExecutingAssembly();

				// create cursor instance just from cursor file
				Stream stream = assemb.GetManifestResourceStream(Utils.GetResourcePath() + ".OBDELIXDragInvalid.ico");

				dragInvalid = new Cursor(stream);

				return dragInvalid;
      }
    }
  }
}
