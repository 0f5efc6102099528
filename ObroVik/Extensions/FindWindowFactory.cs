using System;

namespace ObroVik.Extensions
{
	// Factory to create specific class for finding the window
  // Usage: set Singleton to an instance of the object that implements the
  // specific logic to find the object

	internal class FindWindowFactory : IDisposable
  {
    private  static FindWindowFactory singleton = null;

		public static IntPtr Find(ObdelixItemType ItemType, IntPtr HostHandle, FindWindowCondition condition)
    {
			using (FindWindowObject findWindow = CreateFindWindowObject(ItemType))
			{
				return findWindow.Find(HostHandle, condition);
			}
    }

		public static FindWindowObject CreateFindWindowObject(ObdelixItemType ItemType)
    {
      if (singleton != null)
			{
				return singleton.CreateSpecificFindWindowObject(ItemType);
			}
      else
			{
				throw new Exception("FindWindowFactory.GetFindWindowObject: Singleton is null.");
			}
    }

		public virtual FindWindowObject CreateSpecificFindWindowObject(ObdelixItemType ItemType)
    {
      return null;
    }

    public static FindWindowFactory Singleton
    {
      set
      {
        if (singleton != null)
				{
					throw new Exception("The FindWindowFactory singleton already exists.");
				}
        singleton = value;
      }
      get
      {
        return singleton;
      }
    }

    public static void DisposeSingleton()
    {
      if (singleton != null)
      {
        singleton.Dispose();
        singleton = null;
      }
    }
    
    public virtual void Dispose()
		{
		}
  }
}
