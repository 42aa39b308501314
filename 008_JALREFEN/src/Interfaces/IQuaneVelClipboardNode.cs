/*
 * A read-only view of one clipboard node: device details, a link to its catalogue entry,
 * persistent data, and links up and down a tree.
 */
using System;
using System.Drawing;
using System.Collections.ObjectModel;
using JALREFEN.Interfaces;
using JALREFEN.Enumerations;

namespace JALREFEN.Interfaces
{
    /// <summary>
    /// used for structured copy
    /// </summary>
    public interface IQuaneVelClipboardNode : JALREFEN.Interfaces.IQuaneVelDescriptor
    {
        String Address { get; }
        String Caption { get; }
        /// <summary>
        /// The only event here; no other property declares a change notification.
        /// </summary>
        event System.EventHandler<JALREFEN.EventArgs.QuaneVelEventBaseArgs> CaptionEvent;
        JALREFEN.Interfaces.IQuaneVelCatalogueNode CatalogueObject { get; }
        ReadOnlyCollection<JALREFEN.Interfaces.IQuaneVelClipboardNode> Children { get; }
        String Comment { get; }
        DateTime  CreationDate { get; }
        String DeviceName { get; }
        Icon Icon { get; }
        /// <summary>
        /// Parents is a collection rather than a single node, so the type allows a node to have
        /// more than one parent.
        /// </summary>
        ReadOnlyCollection<JALREFEN.Interfaces.IQuaneVelClipboardNode> Parents { get; }
        JALREFEN.Interfaces.IQuaneVelPersistentDataItem PersistentData { get; }
        String Tagname { get; }
        JALREFEN.Enumerations.QuaneVelEnumProjectNodeTyp NodeTyp { get; }
        bool Visible { get; }
    }
}
