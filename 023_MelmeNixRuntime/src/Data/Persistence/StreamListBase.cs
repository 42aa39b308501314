/*
 * Keeps a List<T> behind one lock object and adds stream persistence. Serialize writes the item
 * count and then each item through the derived SerializeItem. Deserialize reads the count, clears
 * the list and appends the items returned by DeserializeItem. Each mutation runs the OnAddItem or
 * OnRemoveItem hooks for the affected items inside the lock and raises Changed once its own lock
 * block ends; Loaded is raised only after a successful Deserialize. Because the lock is reentrant,
 * members call each other while holding it, so handlers fired from a nested call run with the
 * outer lock still held.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.IO;
using System.Runtime.Serialization;
using FdtExceptions = Fdt.Exceptions;

namespace MelmeNix.Runtime.Data.Persistence
{
    internal abstract class StreamListBase<T> : IList<T>, IStreamItem
    {
        protected StreamListBase()
        {
            _list = new List<T>();
            _listDataLock = new object();
        }

        public event Action Changed;
        public event Action Loaded;

        public void Serialize(IFormatter formatter, Stream stream)
        {
            lock (_listDataLock)
            {
                // The count and the items are read under one lock, so no other thread can change
                // the list between the count and the items written after it.
                int count = Count;
                formatter.Serialize(stream, count);
                for (int index = 0; index < count; index++)
                {
                    SerializeItem(formatter, stream, this[index]);
                }
            }
        }

        public void Deserialize(IFormatter formatter, Stream stream)
        {
            try
            {
                int count = (int)formatter.Deserialize(stream);
                lock (_listDataLock)
                {
                    // Clear and each Add raise Changed, so loading 3 items raises Changed 4 times
                    // before Loaded.
                    Clear();
                    for (int index = 0; index < count; index++)
                    {
                        T item = DeserializeItem(formatter, stream);
                        Add(item);
                    }
                }
            }
            catch (SerializationException exception)
            {
                // Only SerializationException is wrapped, with T and the binder type in the
                // message. Other exceptions pass unchanged, and Loaded is not raised in either
                // case.
                SerializationBinder binder = formatter.Binder;
                string binderName = binder != null ? binder.GetType().ToString() : "(null)";

                string message = string.Format(
                    System.Globalization.CultureInfo.InvariantCulture,
                    "Cannot deserialize StreamList. T is {0}, Binder is {1}", new object[] { typeof(T), binderName });

                throw new NotSupportedException(message, exception);
            }
            InvokeLoaded();
        }

        #region IStreamList<T> Implementation

        public void Add(T item)
        {
            lock (_listDataLock)
            {
                _list.Add(item);
                OnAddItem(item);
            }
            InvokeChanged();
        }

        public void AddRange(IEnumerable<T> items)
        {
            lock (_listDataLock)
            {
                // items is enumerated twice, once by List.AddRange and once for the hooks, so a
                // lazy sequence is evaluated twice.
                _list.AddRange(items);
                foreach (T item in items)
                {
                    OnAddItem(item);
                }
            }
            InvokeChanged();
        }

        public void CopyTo(T[] array, int arrayIndex)
        {
            lock (_listDataLock)
            {
                _list.CopyTo(array, arrayIndex);
            }
        }

        bool ICollection<T>.Remove(T itemToRemove)
        {
            bool result;
            lock (_listDataLock)
            {
                // The hook runs before the removal, whether or not the item is present; the return
                // value tells which.
                OnRemoveItem(itemToRemove);

                result = _list.Remove(itemToRemove);
            }
            InvokeChanged();
            return result;
        }

        public int Count
        {
            get
            {
                lock (_listDataLock)
                {
                    return _list.Count;
                }
            }
        }

        public bool IsReadOnly
        {
            get
            {
                lock (_listDataLock)
                {
                    // List<T> reports false here, so the wrapper is always writable.
                    return ((ICollection<T>)_list).IsReadOnly;
                }
            }
        }

        public void Remove(T item)
        {
            lock (_listDataLock)
            {
                OnRemoveItem(item);

                _list.Remove(item);
            }
            InvokeChanged();
        }

        public int IndexOf(T item)
        {
            lock (_listDataLock)
            {
                return _list.IndexOf(item);
            }
        }

        [SuppressMessage("Microsoft.Usage", "CA2214:DoNotCallOverridableMethodsInConstructors")]
        public void Insert(int index, T item)
        {
            lock (_listDataLock)
            {
                _list.Insert(index, item);
                OnAddItem(item);
            }
            InvokeChanged();
        }

        public void RemoveAt(int index)
        {
            lock (_listDataLock)
            {
                // An out of range index throws on this read, before the hook or the removal runs.
                OnRemoveItem(_list[index]);

                _list.RemoveAt(index);
            }
            InvokeChanged();
        }

        public T this[int index]
        {
            [SuppressMessage("Microsoft.Design", "CA1062:Validate arguments of public methods")]
            [SuppressMessage("Microsoft.Usage", "CA2214:DoNotCallOverridableMethodsInConstructors")]
            get
            {
                lock (_listDataLock)
                {
                    return _list[index];
                }
            }

            [SuppressMessage("Microsoft.Design", "CA1062:Validate arguments of public methods")]
            [SuppressMessage("Microsoft.Usage", "CA2214:DoNotCallOverridableMethodsInConstructors")]
            set
            {
                lock (_listDataLock)
                {
                    // The old item gets the removal hook and the new one the add hook, in that
                    // order, before Changed.
                    OnRemoveItem(_list[index]);
                    _list[index] = value;
                    OnAddItem(_list[index]);
                }
                InvokeChanged();
            }
        }

        [SuppressMessage("Microsoft.Design", "CA1062:Validate arguments of public methods")]
        [SuppressMessage("Microsoft.Usage", "CA2214:DoNotCallOverridableMethodsInConstructors")]
        public void Clear()
        {
            lock (_listDataLock)
            {
                // Every item gets the removal hook before the list is emptied. Changed is raised
                // even when the list was already empty.
                foreach (T item in _list)
                {
                    OnRemoveItem(item);
                }
                _list.Clear();
            }
            InvokeChanged();
        }

        public bool Contains(T item)
        {
            lock (_listDataLock)
            {
                return _list.Contains(item);
            }
        }

        [SuppressMessage("Microsoft.Design", "CA1033:InterfaceMethodsShouldBeCallableByChildTypes")]
        [SuppressMessage("Microsoft.Design", "CA1003:UseGenericEventHandlerInstances")]
        public IEnumerator<T> GetEnumerator()
        {
            lock (_listDataLock)
            {
                // Enumeration runs over a copy made under the lock, so it holds no lock and does
                // not see later changes.
                return new List<T>(_list).GetEnumerator();
            }
        }

        [SuppressMessage("Microsoft.Design", "CA1033:InterfaceMethodsShouldBeCallableByChildTypes")]
        [SuppressMessage("Microsoft.Design", "CA1003:UseGenericEventHandlerInstances")]
        IEnumerator IEnumerable.GetEnumerator()
        {
            lock (_listDataLock)
            {
                return new List<T>(_list).GetEnumerator();
            }
        }

        #endregion

        [SuppressMessage("Microsoft.Performance", "CA1804:RemoveUnusedLocals")]
        [SuppressMessage("Microsoft.Usage", "CA2214:DoNotCallOverridableMethodsInConstructors")]
        public void ReplaceItems(IEnumerable<T> items)
        {
            lock (_listDataLock)
            {
                // Clear and AddRange share this outer lock, so no other thread sees the empty list
                // in between. Changed fires once for Clear and once more if items is not null.
                Clear();
                if (items != null)
                {
                    AddRange(items);
                }
            }
        }

        /// <summary>
        /// Writes one item. Serialize calls it once per item after the count.
        /// </summary>
        protected abstract void SerializeItem(IFormatter formatter, Stream stream, T item);

        /// <summary>
        /// Reads one item. It must consume exactly what SerializeItem wrote, so the next item
        /// starts where expected.
        /// </summary>
        protected abstract T DeserializeItem(IFormatter formatter, Stream stream);
        #region Event Performer
        /// <summary>
        /// Hooks called inside the lock for every added and removed item. The base does nothing.
        /// </summary>
        [SuppressMessage("Microsoft.Usage", "CA2214:DoNotCallOverridableMethodsInConstructors")]
        protected virtual void OnAddItem(T item)
        {
            // Do nothing.
        }

        [SuppressMessage("Microsoft.Usage", "CA2214:DoNotCallOverridableMethodsInConstructors")]
        protected virtual void OnRemoveItem(T item)
        {
            // Do nothing.
        }

        protected void InvokeChanged()
        {
            Action handler = Changed;
            if (handler != null)
            {
                handler.Invoke();
            }
        }

        private void InvokeLoaded()
        {
            Action handler = Loaded;
            if (handler != null)
            {
                handler.Invoke();
            }
        }
        #endregion
        #region Private Members
        private readonly List<T> _list;
        /// <summary>
        /// Guards every read and write of _list.
        /// </summary>
        private readonly object _listDataLock;
        #endregion
    }
}
