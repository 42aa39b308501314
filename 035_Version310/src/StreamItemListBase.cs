/*
 * Keeps a List<T> behind a single lock and streams it as an int count followed by the items, each
 * written and read by the subclass through SerializeItem and DeserializeItem. Every mutation calls
 * OnItemAdded or OnItemRemoved under the lock so subclasses can attach to items, then raises
 * Changed; loading a stream also raises Loaded once at the end. Monitor locks are reentrant, so
 * members that call other locked members, such as Serialize or SetItems, do not deadlock.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.Globalization;
using System.IO;
using System.Runtime.Serialization;
using MelmeNix.Runtime.BackwardCompatible;
using MelmeNix.Runtime.Persistence.Version310.StreamSerialization;

internal abstract class StreamItemListBase<T> : IStreamItem, IList<T> 
{
  private readonly List<T> backingList;
  private readonly object syncObj;

  protected abstract void SerializeItem(IFormatter formatter, Stream serializationStream, T target);

  protected abstract T DeserializeItem(IFormatter formatter, Stream serializationStream, TypeBindingPolicy typePolicy);
  
  protected StreamItemListBase()
  {
    this.backingList = new List<T>();
    this.syncObj = new object();
  }

  public event Action Changed;

  public event Action Loaded;
  
  /// <summary>
  /// Serialisiert das <c>IStreamItem</c> mit Hilfe des bereitgestellten <c>IFormatter</c> 
  /// in den <c>Stream</c>.
  /// </summary>
  public void Serialize(IFormatter formatter, Stream serializationStream)
  {
    // Count and the indexer lock again on syncObj; holding the lock for the whole loop keeps the
    // written count equal to the number of items that follow.
    lock (this.syncObj)
    {
      var count = this.Count;
      formatter.Serialize(serializationStream, count);

      for (int i = 0; i < count; i++)
      {
        this.SerializeItem(formatter, serializationStream, this[i]);
      }
    }
  }

  /// <summary>
  /// Deserialisiert das <c>IStreamItem</c> mit Hilfe des bereitgestellten <c>IFormatter</c> 
  /// aus dem <c>Stream</c>.
  /// </summary>
  public void Deserialize(IFormatter formatter, Stream serializationStream)
  {
    this.Deserialize(formatter, serializationStream, new TypeBindingPolicy());
  }

  /// <summary>
  /// Deserialisiert das <c>IStreamItem</c> mit Hilfe des bereitgestellten <c>IFormatter</c> 
  /// aus dem <c>Stream</c> und die <c>TypeBindingPolicy</c> definiert, wie Typ-, bzw. Assembly-
  /// Versionen gehandhabt werden sollen.
  /// </summary>
  /// <exception cref="NotSupportedException"> wird geworfen, wenn der <c>IFormatter</c> kein <c>serializationBinder</c> definiert hat
  /// oder die Typname innerhalb des <c>serializationBinder</c> nicht registriert wurden.
  /// </exception>
  public void Deserialize(IFormatter formatter, Stream serializationStream, TypeBindingPolicy typePolicy)
  {
    try
    {
      // The count is read before the lock is taken; a stored value that is not an int makes the
      // cast throw InvalidCastException.
      var count = (int)formatter.Deserialize(serializationStream);

      lock (this.syncObj)
      {
        // Changed fires once for the Clear and once per Add, so reading a count of 3 raises
        // Changed four times and Loaded once; these handlers run while the lock is held.
        this.Clear();

        for (int i = 0; i < count; i++)
        {
          var element = this.DeserializeItem(formatter, serializationStream, typePolicy);
          this.Add(element);
        }
      }
    }
    catch (SerializationException exc)
    {
      // Eine SerializationException wird geworfen, im Fall, dass z.B. im formatter.Deserialize
      // ein serializationBinder benutzt wird. 

      var name = formatter.Binder == null ? "null" : formatter.Binder.GetType().ToString();
      throw new NotSupportedException(
        String.Format(CultureInfo.InvariantCulture, StreamItemCollectionBaseAbstraction.SerializationNotSupportedExceptionMessageBinder, typeof(T), name),
        exc);
    }

    // Loaded is reached only when the whole list was read; a wrapped exception skips it.
    this.OnLoaded();
  }

  public void Add(T item)
  {
    lock (this.syncObj)
    {
      this.backingList.Add(item);

      this.OnItemAdded(item);
    }

    // Changed is raised outside the lock here, unlike calls made from Deserialize or SetItems,
    // which hold the lock around it.
    this.RaiseChanged();
  }

  public void AddRange(IEnumerable<T> collection)
  {
    lock (this.syncObj)
    {
      // Copying the collection first enumerates it only once, so the same items go into the list
      // and to OnItemAdded; a null collection throws from the List constructor.
      var items = new List<T>(collection);
      this.backingList.AddRange(items);

      foreach (var item in items)
      {
        this.OnItemAdded(item);
      }
    }

    this.RaiseChanged();
  }

  #region ICollection<T> Members

  public void CopyTo(T[] array, int arrayIndex)
  {
    lock (this.syncObj)
    {
      this.backingList.CopyTo(array, arrayIndex);
    }
  }
  #endregion

  #region ICollection<T> Members

  bool ICollection<T>.Remove(T item)
  {
      bool removeResult;

    lock (this.syncObj)
    {
      // OnItemRemoved runs before the removal is attempted, and Changed is raised whatever Remove
      // returns.
      this.OnItemRemoved(item);
      removeResult = this.backingList.Remove(item);
    }
      
    this.RaiseChanged();

    return removeResult;
  }

  #endregion

  #region ICollection<T> Members

  public int Count
  {
    get
    {
      lock (this.syncObj)
      {
        return this.backingList.Count;
      }
    }
  }

  #endregion

  #region ICollection<T> Members

  public bool IsReadOnly
  {
    get
    {
      lock (this.syncObj)
      {
        return ((ICollection<T>)this.backingList).IsReadOnly;
      }
    }
  }
  #endregion

  public void RemoveItem(T item)
  {
    lock (this.syncObj)
    {
      this.OnItemRemoved(item);
      // Only the first item equal to item is removed.
      this.backingList.Remove(item);
    }

    this.RaiseChanged();
  }

  #region IList<T> Members

  public int IndexOf(T item)
  {
    lock (this.syncObj)
    {
      return this.backingList.IndexOf(item);
    }
  }
  #endregion

  #region IList<T> Members

  public void Insert(int index, T item)
  {
    lock (this.syncObj)
    {
      this.backingList.Insert(index, item);
      this.OnItemAdded(item);
    }

    this.RaiseChanged();
  }
  #endregion

  #region IList<T> Members

  public void RemoveAt(int index)
  {
    lock (this.syncObj)
    {
      this.OnItemRemoved(this.backingList[index]);
      this.backingList.RemoveAt(index);
    }

    this.RaiseChanged();
  }
  #endregion

  #region IList<T> Members

  public T this[int index]
  {
    get
    {
      lock (this.syncObj)
      {
        return this.backingList[index];
      }
    }
    set
    {
      lock (this.syncObj)
      {
        // The old item gets OnItemRemoved and the new one OnItemAdded, so the subclass sees a
        // replacement as one removal plus one addition.
        this.OnItemRemoved(this.backingList[index]);
        this.backingList[index] = value;
        this.OnItemAdded(this.backingList[index]);
      }

      this.RaiseChanged();
    }
  }
  #endregion

  #region IEnumerable<T> Members

  public void Clear()
  {
    lock (this.syncObj)
    {
        foreach (var item in this.backingList)
        {
           this.OnItemRemoved(item);
        }
      
        this.backingList.Clear();
    }

    this.RaiseChanged();
  }

  public bool Contains(T item)
  {
    lock (this.syncObj)
    {
      return this.backingList.Contains(item);
    }
  }

  public System.Collections.Generic.IEnumerator<T> GetEnumerator()
  {
    lock (this.syncObj)
    {
      // The enumerator runs over a copy taken under the lock, so later changes neither show up in
      // it nor invalidate it, and no lock is held while the caller iterates.
      return new List<T>(this.backingList).GetEnumerator();
    }
  }
  #endregion

  #region IEnumerable Members

  IEnumerator IEnumerable.GetEnumerator()
  {
    lock (this.syncObj)
    {
      return new List<T>(this.backingList).GetEnumerator();
    }
  }

  #endregion

  public void SetItems(IEnumerable<T> from)
  {
    lock (this.syncObj)
    {
      // Clear and AddRange both raise Changed, so replacing the items raises it twice, or once
      // when from is null, which leaves the list empty.
      this.Clear();

      if (from != null)
      {
        this.AddRange(from);
      }
    }
  }

  protected virtual void OnItemAdded(T item) { }

  protected virtual void OnItemRemoved(T item) { }

  protected void RaiseChanged()
  {
    var handler = this.Changed;
    if (handler != null) handler();
  }

  private void OnLoaded()
  {
    var handler = this.Loaded;
    if (handler != null) handler();
  }
}
