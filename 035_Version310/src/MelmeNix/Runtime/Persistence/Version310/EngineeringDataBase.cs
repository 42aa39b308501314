/*
 * Abstract base for engineering data that reports a fixed persistence format version.
 */
using System;
using Fdt.Dtm;
using MelmeNix.Runtime.Persistence.Version310.TypeInfoProviders;
using RuntimeFrame.Interfaces;

namespace MelmeNix.Runtime.Persistence.Version310
{
    public abstract class EngineeringDataBase
    {
        #region version

        protected EngineeringDataBase()
        {}

        public Version FormatVersion { get { return new Version(3, 0, 0, 0); } }
        #endregion

        protected void OnDataChanged(string parameter)
        {
            
        }
    }
}
