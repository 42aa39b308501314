using System;
using System.IO;
using System.Runtime.Serialization;
using MelmeNix.DtmRuntime.Data;
using MelmeNix.Runtime.BackwardCompatible;

namespace MelmeNix.Runtime.Persistence.Version400
{
    /// <summary>
    /// A list stored as part of engineering data that reports each change; items are written as single objects.
    /// </summary>
    internal sealed class TrackingChangeList<T> : StreamItemListBase<T>, ITrackingChangeList<T>
    {
        public void ReplaceItems(System.Collections.Generic.IEnumerable<T> items)
        {
            SetItems(items);
            RaiseChanged();
        }

        /// <summary>Replaces the first item that <paramref name="match"/> accepts, or adds the item.</summary>
        public void ReplaceOrAddItem(Predicate<T> match, T item)
        {
            for (int i = 0; i < Count; i++)
            {
                if (match(this[i]))
                {
                    this[i] = item;
                    RaiseChanged();
                    return;
                }
            }

            Add(item);
        }

        protected override void SerializeItem(IFormatter formatter, Stream serializationStream, T target)
        {
            new TypedObjectReader<T>(formatter, serializationStream).WriteItem(target);
        }

        protected override T DeserializeItem(IFormatter formatter, Stream serializationStream, TypeBindingPolicy typePolicy)
        {
            return new TypedObjectReader<T>(formatter, serializationStream).ReadItem(typePolicy);
        }
    }
}
