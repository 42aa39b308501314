/*
 * Keeps DTM proxies in a list sorted by DTM id and lets callers read them by id, by position or by
 * enumeration; Add and Clear change it. Because it derives from MarshalByRefObject, callers in
 * other application domains get a reference to this instance rather than a copy.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using MelmeNix.Runtime.Resources;

namespace MelmeNix.Runtime.Fdt1Runtime.Project
{
    /// <summary>
    /// Represents a collection of DTM proxy instances out of the type IDTMProxy.
    /// </summary>
    internal sealed class DtmProxyCollection : MarshalByRefObject, IDTMProxyList, IEnumerable
    {
        #region Class Attributes

        /// <summary>
        /// The sorted list. Key: DtmId, Value: proxy instance
        /// </summary>
        private readonly SortedList<string, IDTMProxy> _proxies;

        #endregion

        #region Object Lifecycle

        public DtmProxyCollection()
        {
            _proxies = new SortedList<string, IDTMProxy>();
        }

        #endregion

        #region IDTMProxyList

        public IDTMProxy this[string dtmId]
        {
            get
            {
                if (dtmId == null)
                {
                    throw new ArgumentNullException("dtmId", RuntimeFrameResources.ArgumentNullExceptionInvalidDtmId);
                }

                // Checked first so that an unknown id throws ArgumentOutOfRangeException instead
                // of the KeyNotFoundException the SortedList indexer would throw.
                if (_proxies.ContainsKey(dtmId) == false)
                {
                    throw new ArgumentOutOfRangeException("dtmId");
                }

                return _proxies[dtmId];
            }
        }

        IDTMProxy IDTMProxyList.this[int index]
        {
            get
            {
                // Positions follow sorted key order, not insertion order: after adding "B" and
                // then "A", index 0 returns A's proxy.
                return _proxies.Values[index];
            }
        }

        public int Count()
        {
            return _proxies.Count;
        }

        #endregion

        #region IEnumerable

        public IEnumerator GetEnumerator()
        {
            // Yields only the proxies, without their ids, in key order.
            return _proxies.Values.GetEnumerator();
        }

        #endregion

        #region Changing the collection

        public void Add(string dtmId, IDTMProxy proxy)
        {
            // A duplicate id throws ArgumentException and a null id throws ArgumentNullException,
            // so each id maps to one proxy.
            _proxies.Add(dtmId, proxy);
        }

        public void Clear()
        {
            _proxies.Clear();
        }

        #endregion
    }
}
