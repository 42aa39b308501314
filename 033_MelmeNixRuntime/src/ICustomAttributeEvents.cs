namespace MelmeNix.Runtime
{
    /// <summary>
    /// Represents events, used by a DTM to notify the host on custom attribute changes.
    /// </summary>
    public interface ICustomAttributeEvents
    {
        /// <summary>
        /// Occurs when the custom attribute is changed.
        /// </summary>
        event CustomAttributeChangedEventHandler AttributeChanged;

        /// <summary>
        /// Occurs when DTM adds a new custom attribute.
        /// </summary>
        event CustomAttributeAddedEventHandler AttributeAdded;

        /// <summary>
        /// Occurs when DTM removes custom attribute.
        /// </summary>
        event CustomAttributeRemovedEventHandler AttributeRemoved;
   }
}
