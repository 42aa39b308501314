using MelmeNix.Runtime;
using System;
using System.Collections.Generic;


namespace MelmeNix.Runtime
{
   /// <summary>
   /// Represents a read-only collection of the <see cref="ICommChannelProxy"/> entities.
   /// </summary>
   public interface ICommChannelProxyList : System.Collections.IEnumerable
    {
       /// <summary>
      /// Get this object by its identifier.
      /// </summary>
      /// <param name="channelId">Identifies a Communication Channel DTM.</param>
      /// <returns>DTM object found by its identifier.</returns>
      ICommChannelProxy this[string channelId] { get; }

      /// <summary>
      /// Get this object by its index.
      /// </summary>
      /// <param name="index">Position in the collection.</param>
      /// <returns>DTM object found by its index.</returns>
      ICommChannelProxy this[Int32 index] { get; }

      /// <summary>
      /// Returns the number of list members.
      /// </summary>
      /// <returns>Number of items in the list.</returns>
      int Count();
   }
}
