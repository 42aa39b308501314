/*
 * Base for engineering data objects: reports a fixed format version and lets derived classes
 * notify internal DataChanged subscribers with the name of a changed parameter.
 */
using System;

namespace MelmeNix.Runtime.Data
{
    public abstract class EngineeringDataBase
    {
        private const string VersionString = "1.0.0.0";

        public Version FormatVersion
        {
            get { return new Version(VersionString); }
        }

        internal event DataChangedEventHandler DataChanged;

        protected void OnDataChanged(string parameter)
        {
            DataChangedEventHandler handler = this.DataChanged;
            if (handler != null) handler(this, parameter);
        }
    }
}
