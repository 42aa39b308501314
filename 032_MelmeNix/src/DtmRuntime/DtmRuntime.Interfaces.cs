#pragma warning disable

namespace MelmeNix.DtmRuntime
{
    using System;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    
    
    /// <summary>
    /// Arguments for the <see cref="IDtmContainer.ActiveStateChanged" /> event
    /// </summary>
    public class ActiveStateChangedArguments
    {
        private string dtmId;
        
        private bool isActive;

        /// <summary>
        /// Creates a new instance of the <see cref="ActiveStateChangedArguments"/> class
        /// </summary>
        public ActiveStateChangedArguments()
        {
        }
        
        /// <summary>
        /// The system tag of the DTM the event describes
        /// </summary>
        public string DtmId
        {
            get
            {
                return this.dtmId;
            }
            set
            {
                this.dtmId = value;
            }
        }
        
        /// <summary>
        /// The active state of the DTM
        /// </summary>
        public bool IsActive
        {
            get
            {
                return this.isActive;
            }
            set
            {
                this.isActive = value;
            }
        }
    }
    
    /// <summary>
    /// Describes a change in the available child DTMs
    /// </summary>
    public class ChildDtmEventArguments
    {
        /// <summary>
        /// Fields are readonly, so an instance stays fixed after construction and can be shared
        /// among handlers.
        /// </summary>
        private readonly ChildDtmEventTypes type;
        
        private readonly System.Guid childDtmSystemTag;
        
        /// <summary>
        /// Stays Guid.Empty unless the four-argument constructor is used, so consumers cannot tell
        /// "no protocol given" apart from an empty id.
        /// </summary>
        private readonly System.Guid protocolId;
        
        /// <summary>
        /// Stays null when the two-argument constructor is used; the array is stored by reference
        /// and not copied, so later changes by the caller show through.
        /// </summary>
        private readonly string[] changedItems;
        
        /// <summary>
        /// Creates a new instance of the <see cref="ChildDtmEventArguments"/> class.
        /// </summary>
        /// <param name="type">Type of the event</param>
        /// <param name="childDtmSystemTag">The system tag of the added/removed DTM</param>
        public ChildDtmEventArguments(ChildDtmEventTypes type, System.Guid childDtmSystemTag)
        {
            this.type = type;
            this.childDtmSystemTag = childDtmSystemTag;
        }

        /// <summary>
        /// Creates a new instance of the <see cref="ChildDtmEventArguments"/> class.
        /// </summary>
        /// <param name="type">Type of the event</param>
        /// <param name="childDtmSystemTag">The system tag of the added/removed DTM</param>
        /// <param name="changedItems">if single modification the id of the changed item else array containing all ids that have changed</param>
        public ChildDtmEventArguments(ChildDtmEventTypes type, System.Guid childDtmSystemTag, string[] changedItems) : this (type, childDtmSystemTag)
        {
            this.changedItems = changedItems;
        }

        /// <summary>
        /// Creates a new instance of the <see cref="ChildDtmEventArguments"/> class with added parameter for the protocol ID
        /// </summary>
        /// <param name="type">Type of the event</param>
        /// <param name="childDtmSystemTag">The system tag of the added/removed DTM</param>
        /// <param name="changedItems">if single modification the id of the changed item else array containing all ids that have changed</param>
        /// <param name="protocolId">the explicit protocol ID of the child dtm</param>
        public ChildDtmEventArguments(ChildDtmEventTypes type, System.Guid childDtmSystemTag, string[] changedItems, System.Guid protocolId) : this(type, childDtmSystemTag, changedItems)
        {
            this.protocolId = protocolId;
        }
        
        /// <summary>
        /// The type of the event (added/removed)
        /// </summary>
        public ChildDtmEventTypes Type
        {
            get
            {
                return this.type;
            }
        }
        
        /// <summary>
        /// The system tag of the added/removed DTM
        /// </summary>
        public System.Guid ChildDtmSystemTag
        {
            get
            {
                return this.childDtmSystemTag;
            }
        }
        
        /// <summary>
        /// the explicit protocol ID of the child dtm
        /// </summary>
        public System.Guid ProtocolId
        {
            get
            {
                return this.protocolId;
            }
        }

        /// <summary>
        /// The ids of the changed child dtms, equals null if this event describes an add or remove event
        /// </summary>
        public string[] ChangedItems
        {
            get
            {
                return this.changedItems;
            }
        }
        
		/// <summary>
        /// Returns the type and ChildDtmSystemTag in this format: i.e. "Added: { 76E3AE8C-CA1D-419F-97F8-C95DF40ABD38 }".
        /// </summary>
        public override string ToString()
        {
            // The invariant culture keeps the text the same on every machine, whatever the
            // regional settings.
            return string.Format(System.Globalization.CultureInfo.InvariantCulture, "{0}: {1}", Type, MelmeNix.Runtime.GuidConverter.GuidToString(ChildDtmSystemTag));
        }
    }
}

namespace MelmeNix.DtmRuntime.Data
{
    using System;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    
    
    /// <summary>
    /// A String List
    /// </summary>
    public class NodeIdList
    {

        /// <summary>
        /// The list passed in is used directly and not copied, so changes made here show in the
        /// caller's list and the reverse.
        /// </summary>
        private readonly IList<string> internalList;

        public NodeIdList(IList<string> internalList)
        {
            this.internalList = internalList;
        }
        
        /// <summary>
        /// Adds an id to the list
        /// </summary>
        /// <param name="id">The id of the node</param>
        public void Add(string id)
        {
            this.internalList.Add(id);
        }

        /// <summary>
        /// Inserts an id into the list
        /// </summary>
        /// <param name="id">The id of the node to insert</param>
        /// <param name="predecessor">The node in list after which the given node is inserted (or null to insert the node at the beginning of the list)</param>
        public void Insert(string id, string predecessor)
        {
            // Null and empty both mean "insert at the start". If the predecessor is missing,
            // IndexOf gives -1 and the sum gives 0, so an unknown predecessor also inserts at the
            // beginning and throws nothing.
            int p = predecessor == null || predecessor == "" ? 0 : this.internalList.IndexOf(predecessor) + 1;
            // The list may hold duplicates; Add and Insert never check whether the id is already
            // present.
            this.internalList.Insert(p, id);
        }
        
        /// <summary>
        /// Removes an id from the list
        /// </summary>
        /// <param name="id">Node id to remove</param>
        public void Remove(string id)
        {
            // Removes only the first match and does nothing if the id is absent.
            this.internalList.Remove(id);
        }

        /// <summary>
        /// Finds the index of a specific node id.
        /// </summary>
        /// <param name="id">The node id to search for.</param>
        public int IndexOf(string id) {
            return this.internalList.IndexOf(id);
        }
        
        /// <summary>
        /// Moves a node to a different position.
        /// </summary>
        /// <param name="id">The id of the node to move.</param>
        /// <param name="predecessor">The node in list after which the given node is moved to (or null to move the node to the beginning of the list)</param>
        public void Reposition(string id, string predecessor) {
            // The remove must come before the insert so the predecessor's index is worked out
            // without the moved id. For example, in [a, b, c], moving a after b leaves [b, c], so
            // index 1 gives [b, a, c]. An id that was not in the list is simply added.
            this.internalList.Remove(id);
            // If id equals predecessor, the predecessor is already gone, so the node goes to the
            // start.
            Insert(id, predecessor);
        }

        /// <summary>
        /// Creates a deep copy of this list.
        /// </summary>
        public ReadOnlyCollection<string> Clone() {
            // Copies the string references into a new list; strings are immutable, so the copy
            // behaves as independent. The result is a read-only snapshot that later edits do not
            // affect.
            List<string> list = new List<string>(this.internalList);
            return list.AsReadOnly();
        }
    }
}
