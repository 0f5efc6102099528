/*
 * Tracks whether any event raising marked with the lock option is still in progress.
 * RegionStateGuard holds one shared counter. OBDELIXEventRaising is a scope object for one raised
 * event: it opens a log indent and, when bit 1 of its options is set, increments the counter on
 * construction and decrements it in Dispose. Create it in a using block so that each Lock is
 * matched by one UnLock.
 */
#region Using

using System;

#endregion

namespace ObroVik.Extensions
{
    #region internal class RegionStateGuard

    internal class RegionStateGuard
    {
        /// <summary>
        /// One shared counter, created by the static initializer before the class is first used.
        /// </summary>
        static private RegionStateGuard instance = new RegionStateGuard();

        public static RegionStateGuard Instance
        {
            get { return instance; }
        }

        public void Lock()
        {
            lockCount++;
        }

        public void UnLock()
        {
            lockCount--;
        }

        /// <summary>
        /// True while Locks outnumber UnLocks. With two nested lock scopes the count is 2, and it
        /// reads false only after both are disposed.
        /// </summary>
        public bool IsLock
        {
            get { return lockCount > 0; }
        }

        private int lockCount = 0;
    }

    #endregion internal class RegionStateGuard

    #region internal class OBDELIXEventRaising : IDisposable

    internal class OBDELIXEventRaising : IDisposable
    {
        public OBDELIXEventRaising(string eventName, EventOptions options)
        {
            this.options = options;
            this.eventName = eventName;

            logIndent = new LogIndent("raise " + eventName, true);

            if (IsLockRegionState)
            {
                Log.AddMessage("RegionState Lock: " + eventName);
                RegionStateGuard.Instance.Lock();
            }
        }

        #region IDisposable Members

        public void Dispose()
        {
            if (logIndent != null)
            {
                logIndent.Dispose();
                logIndent = null;
            }
            if (IsLockRegionState)
            {
                RegionStateGuard.Instance.UnLock();
                Log.AddMessage("RegionState UnLock: " + eventName);
            }
        }
        #endregion

        private bool IsLockRegionState
        {
            // Only the lowest bit of the options decides locking, so any option value with bit 1
            // set locks.
            get { return 1==(((int)this.options) & 1); }
        }

        private EventOptions options = EventOptions.Unknown;
        private string eventName = string.Empty;
        LogIndent logIndent = null;
    }

    #endregion internal class OBDELIXEventRaising : IDisposable

}
