using System;
using System.Collections;
using System.Collections.Generic;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>
    /// self sorting collection class for module proxies
    /// </summary>
    internal sealed class ModuleProxyCollection : IEnumerable, IModuleProxyList
    {
        #region members
        /// <summary>
        /// A SortedList keeps entries in ordinal key order, so position indexing and enumeration
        /// follow the order of the language keys, not the order of insertion.
        /// </summary>
        private readonly SortedList<string, IModuleProxy> _availableGatewaysList;
        #endregion

        #region constructor

        /// <summary>
        /// Default Constructor; invokes a sorted list
        /// </summary>
        public ModuleProxyCollection()
        {
            _availableGatewaysList = new SortedList<string, IModuleProxy>();
        }
        #endregion

        #region public methods
        /// <summary>
        /// indexer to access specific module proxy; only getter available!
        /// </summary>
        public IModuleProxy this[ string language ]
        {
            get
            {
                if (language == null)
                {
                    // The parameter name reported is "keyLanguage", not "language".
                    throw new ArgumentNullException("keyLanguage");
                }
                if (!_availableGatewaysList.ContainsKey(language))
                {
                    throw new ArgumentOutOfRangeException("keyLanguage");
                }
                return _availableGatewaysList[ language ];
            }
        }

        /// <summary>
        /// indexer to access specific module proxy by position
        /// </summary>
        public IModuleProxy this[ int index]
        {
            get
            {
                // Out-of-range positions throw ArgumentOutOfRangeException from SortedList.
                return _availableGatewaysList.Values[index];
            }
        }

        /// <summary>
        /// actual count
        /// </summary>
        public int Count()
        {
            return _availableGatewaysList.Count;
        }

        /// <summary>
        /// returns the enumerator for the underlying values
        /// </summary>
        public IEnumerator GetEnumerator()
        {
           return _availableGatewaysList.Values.GetEnumerator();
        }

        /// <summary>
        /// adds a new value to the collection
        /// </summary>
        public void Add(string language, IModuleProxy proxy)
        {
            // A duplicate language throws ArgumentException and a null language throws
            // ArgumentNullException, both from SortedList.
            _availableGatewaysList.Add(language, proxy);
        }

        /// <summary>
        /// clears all values.
        /// </summary>
        public void Clear()
        {
            _availableGatewaysList.Clear();
        }
        #endregion
    }
}
