using System;

#nullable enable

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Provides access to the custom attribute events within the devices DTM.
    /// </summary>
    public sealed class CustomAttributeEvents : BaseEvents, ICustomAttributeEvents
    {
        /// <summary>
        /// Raised when the value of a custom attribute has changed without adding or removing custom attributes.
        /// </summary>
        public event CustomAttributeChangedEventHandler? AttributeChanged;

        /// <summary>
        /// Raised when a custom attribute has been added.
        /// </summary>
        public event CustomAttributeAddedEventHandler? AttributeAdded;

        /// <summary>
        /// Raised when a custom attribute has been removed.
        /// </summary>
        public event CustomAttributeRemovedEventHandler? AttributeRemoved;

        public void OnAttributeChanged(object sender, string attributeName)
        {
            // The local copy keeps the null check and the call on the same delegate, even if
            // handlers are added or removed in between.
            var attributeChanged = AttributeChanged;
            if (attributeChanged is null) return;
                
            try
            {
                // If a handler throws, the handlers after it in the invocation list are not
                // called, and the caller never sees the exception.
                attributeChanged(sender, attributeName);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
        }

        public void OnAttributeAdded(object sender, string attributeName)
        {
            // Added and removed notices follow the same copy, check, call and log steps as the
            // change notice.
            var attributeAdded = AttributeAdded;
            if (attributeAdded is null) return;
                
            try
            {
                attributeAdded(sender, attributeName);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
        }

        public void OnAttributeRemoved(object sender, string attributeName)
        {
            var attributeRemoved = AttributeRemoved;
            if (attributeRemoved is null) return;
                
            try
            {
                attributeRemoved(sender, attributeName);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
        }
    }
}
