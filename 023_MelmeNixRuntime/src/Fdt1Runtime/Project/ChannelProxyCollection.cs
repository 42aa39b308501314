namespace MelmeNix.Runtime.Fdt1Runtime.Project
{
	using System;
	using System.Collections;
	using System.Collections.Generic;
	using System.Linq;

	/// <summary>
	/// Class for generic channel collection.
	/// </summary>
	/// <typeparam name="T">Channel type.</typeparam>
	internal abstract class ChannelProxyCollection<T> : MarshalByRefObject, IEnumerable where T : IDisposable
	{
		/// <summary>
		/// Keys are channel IDs; Add throws on a duplicate ID, and the ID indexer throws when the
		/// ID is missing.
		/// </summary>
		private readonly Dictionary<string, T> _channelList;

		/// <summary>
		/// Initializes a new instance of the ChannelProxyCollection class
		/// </summary>
		internal ChannelProxyCollection()
		{
			this._channelList = new Dictionary<string, T>();
		}

		/// <summary>
		/// Gets the channel with the specified channel ID.
		/// </summary>
		/// <param name="channelId">Channel Id.</param>
		/// <returns>Returns channel indentied by channelId.</returns>
		internal T this[string channelId]
		{
			get
			{
				return this._channelList[channelId];
			}
		}

		/// <summary>
		/// Gets the channel at the specified index.
		/// </summary>
		/// <param name="index">index of channel.</param>
		/// <returns>Returns requested channel</returns>
		internal T this[int index]
		{
			get
			{
				// Position follows the dictionary's enumeration order, which is not guaranteed to
				// be insertion order, and lookup walks the values, so each call is linear.
				return this._channelList.Values.ElementAt(index);
			}
		}

		/// <summary>
		/// Returns an enumerator that iterates through a collection.
		/// </summary>
		/// <returns>Returns an IEnumerator object that can be used to iterate through the collection.</returns>
		public virtual IEnumerator GetEnumerator()
		{
			return this._channelList.Values.GetEnumerator();
		}

		/// <summary>
		/// Determines whether the collection contains the specified channel.
		/// </summary>
		/// <param name="channelId">Channel id of channel to check.</param>
		/// <returns>True if the collection contains channel identified by channelId.</returns>
		internal bool ContainsKey(string channelId)
		{
			bool result = this._channelList.ContainsKey(channelId);
			return result;
		}

		/// <summary>
		/// Removes the channel with the specified channel ID from the collection.
		/// </summary>
		/// <param name="channelId">Channel to remove.</param>
		internal void Remove(string channelId)
		{
			// The proxy is taken out before it is disposed, so a failing Dispose still leaves it
			// removed. A missing ID throws before anything changes.
			IDisposable channelProxy = this._channelList[channelId];
			this._channelList.Remove(channelId);
			channelProxy.Dispose();
		}

		/// <summary>
		/// Clears the collection.
		/// </summary>
		internal void Clear()
		{
			// Unlike Remove, Clear drops the channels without disposing them, so the caller keeps
			// that responsibility.
			this._channelList.Clear();
		}

		/// <summary>
		/// Returns the channel count.
		/// </summary>
		/// <returns>Returns the number of channels in the collection.</returns>
		internal int Count()
		{
			return this._channelList.Count;
		}

		/// <summary>
		/// Adds a channel to the collection.
		/// </summary>
		/// <param name="channelId">The channel ID.</param>
		/// <param name="channelProxy">The channel that is added.</param>
		internal void Add(string channelId, T channelProxy)
		{
			this._channelList.Add(channelId, channelProxy);
		}
	}
}
