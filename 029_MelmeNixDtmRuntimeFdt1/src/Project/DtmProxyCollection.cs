/*
 * Holds DTM proxies in a SortedList keyed by string id, so enumeration and positional access both
 * follow the sorted key order.
 */
namespace MelmeNix.DtmRuntime.Fdt1.Project
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using MelmeNix.Runtime;
    using MelmeNix.DtmRuntime.Fdt1.Resources;

    internal sealed class DtmProxyCollection : IEnumerable, IDTMProxyList
    {
        private readonly SortedList<string, IDTMProxy> _dtmList;

        public DtmProxyCollection()
        {
            _dtmList = new SortedList<string, IDTMProxy>();
        }

        public IDTMProxy this[string dtmId]
        {
            get
            {
                if (dtmId == null)
                {
                    // A null id and an unknown id fail with different exceptions. An unknown id
                    // gives ArgumentOutOfRangeException rather than KeyNotFoundException.
                    throw new ArgumentNullException("dtmId", RuntimeFrameResources.ArgumentNullExceptionInvalidDtmId);
                }
                if (!_dtmList.ContainsKey(dtmId))
                {
                    throw new ArgumentOutOfRangeException("dtmId");
                }

                return _dtmList[dtmId];
            }
        }

        IDTMProxy IDTMProxyList.this[int index]
        {
            // Index into the values in key order. For example, after adding "b" and then "a",
            // index 0 returns the proxy for "a".
            get { return _dtmList.Values[index]; }
        }

        public int Count()
        {
            return _dtmList.Count;
        }

        public IEnumerator GetEnumerator()
        {
            return _dtmList.Values.GetEnumerator();
        }

        public void Add(string key, IDTMProxy dtm)
        {
            // SortedList.Add throws ArgumentException for a duplicate key or ArgumentNullException
            // for a null key.
            _dtmList.Add(key, dtm);
        }

        public void Clear()
        {
            _dtmList.Clear();
        }
    }
}
