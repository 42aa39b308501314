using System;

namespace MelmeNix.Runtime.Callbacks
{
    /// <summary>
    /// Events of a database record of the caller's <see cref="IDBAdapter2"/>: the record was locked or unlocked
    /// (by whom) or its data changed. The adapter raises them through the On... methods.
    /// </summary>
    public class DBRecordEvents2 : MarshalByRefObject
    {
        public delegate void DbRecordLockEventHandler(object sender, UserInformation userInformation);

        public delegate void DbRecordDataChangedEventHandler(string partId);

        public event DbRecordLockEventHandler Locked;

        public event DbRecordLockEventHandler Unlocked;

        public event DbRecordDataChangedEventHandler DataChanged;

        public void OnLocked(object sender, UserInformation userInformation)
        {
            var handler = Locked;
            if (handler != null)
            {
                handler(sender, userInformation);
            }
        }

        public void OnUnlocked(object sender, UserInformation userInformation)
        {
            var handler = Unlocked;
            if (handler != null)
            {
                handler(sender, userInformation);
            }
        }

        public void OnDataChanged(string partId)
        {
            var handler = DataChanged;
            if (handler != null)
            {
                handler(partId);
            }
        }

        public override object InitializeLifetimeService()
        {
            return null;
        }
    }
}
