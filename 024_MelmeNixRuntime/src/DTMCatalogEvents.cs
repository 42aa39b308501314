using System;

#nullable enable

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Relays catalog notices to subscribers. Each raiser reads its event into a local and returns
    /// when nobody is subscribed. Anything a handler throws is logged, so a failing subscriber
    /// never breaks the catalog operation that raised the notice.
    /// </summary>
    public class DTMCatalogEvents : BaseEvents, IDtmCatalogEvents
    {
        /// <summary>
        /// Called when the dtm catalog is disposed
        /// </summary>
        public event DisposedEventHandler? Disposed;
        
        /// <summary>
        /// Called before the dtms are updated
        /// </summary>
        public event DTMCatalogBeforeUpdatedEventHandler? BeforeUpdated;

        /// <summary>
        /// Called when an operation is completed and the dtms have been updated
        /// </summary>
        public event DTMCatalogUpdatedEventHandler? Updated;

        /// <summary>
        /// Called when the dtm catalog has an availability change of DTMs
        /// </summary>
        public event DTMCatalogChangedEventHandler? Changed;

        /// <summary>
        /// Called when the catalog steps through the progress of updating the catalog
        /// </summary>
        public event ProgressEventHandler? Progress;

        /// <summary>
        /// Called when DTMs are enumerated
        /// </summary>
        public event DTMCatalogFoundDtmEventHandler? FoundDtm;

        /// <summary>
        /// Called when DTMs are enumerated and have been created.
        /// This can be used to query additional properties from the dtm
        /// </summary>
        public event DTMCatalogFoundDtmCreatedEventHandler? FoundDtmCreated;

        /// <summary>
        /// Called when DTMs are enumerated and have been created and have been loaded
        /// </summary>
        public event DTMCatalogFoundDtmLoadedEventHandler? FoundDtmLoaded;

        /// <summary>
        /// Called when a DTM has a problem updating itself
        /// </summary>
        public event DTMErrorEventHandler? DtmError;
        
        public void OnDisposed(object sender)
        {
            // The local copy means the null test and the call see the same delegate, even if a
            // handler detaches on another thread in between.
            var disposed = Disposed;
            if (disposed is null) return;
                
            try
            {
                // An exception ends the invocation list, so handlers attached after the one that
                // threw are skipped for this notice.
                disposed(sender);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
        }
        
        public void OnUpdated(object sender, string resultMessage)
        {
            var updated = Updated;
            if (updated is null) return;
                
            try
            {
                updated(sender, resultMessage);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
        }

        public void OnBeforeUpdated(object sender, FoundDtmDeviceTypesEventArgs args)
        {
            var beforeUpdated = BeforeUpdated;
            if (beforeUpdated is null) return;
                
            try
            {
                beforeUpdated(sender, args);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
        }

        /// <summary>
        /// Called when a new dtm is found
        /// </summary>
        public void OnFoundDtm(object sender, FoundDtmEventArgs args)
        {
            var foundDtm = FoundDtm;
            if (foundDtm is null) return;
                
            try
            {
                // FoundDtm, FoundDtmCreated and FoundDtmLoaded are raised separately. Nothing here
                // ties them together or enforces their order.
                foundDtm(sender, args);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
        }

        /// <summary>
        /// Called when a new dtm was created
        /// </summary>
        public void OnFoundDtmCreated(object sender, FoundDtmCreatedEventArgs args)
        {
            var foundDtmCreated = FoundDtmCreated;
            if (foundDtmCreated is null) return;
                
            try
            {
                foundDtmCreated(sender, args);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
        }

        public void OnFoundDtmLoaded(object sender, FoundDtmLoadedEventArgs args)
        {
            var foundDtmLoaded = FoundDtmLoaded;
            if (foundDtmLoaded is null) return;
                
            try
            {
                foundDtmLoaded(sender, args);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
        }

        public void OnDtmError(object sender, string dtmId, string message)
        {
            var dtmError = DtmError;
            if (dtmError is null) return;
                
            try
            {
                // A subscriber failing while handling a tool's error report is logged too, and is
                // never raised back to the reporter.
                dtmError(sender, dtmId, message);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
        }

        /// <summary>
        /// Called when the DTM Catalog has changed its availability list of DTMs
        /// </summary>
        public void OnChanged(object sender)
        {
            var changed = Changed;
            if (changed is null) return;
                
            try
            {
                changed(sender);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
        }

        /// <summary>
        /// Called when the DTM Catalog reports progress of updating the catalog
        /// </summary>
        public void OnProgress(object sender, ProgressEventArgs args)
        {
            var progress = Progress;
            if (progress is null) return;
                
            try
            {
                // With no subscriber, each progress report returns at once without entering the
                // try block.
                progress(sender, args);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
        }
    }
}
