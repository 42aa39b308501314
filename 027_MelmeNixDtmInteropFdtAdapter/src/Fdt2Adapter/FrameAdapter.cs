/*
 * Exposes the frame services of ll as Fdt2 adapters through IFrame. Each service property creates
 * a Lazy on first read. Its factory wraps the matching member of ll in an adapter, or yields null
 * when ll lacks that service. The result, null included, is then reused for the life of this
 * object. FdtVersion is not cached and is read from ll on every call.
 */
using System;
using Fdt.Frame;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class FrameAdapter : IFrame
    {
        public Fdt.Frame.Ui.IFrameUi FrameUi
        {
            get
            {
                // The field stays null until the first read, and the Lazy built here runs its
                // factory once, so every later read returns the same FrameUiAdapter. Lazy also
                // caches a null result. If ll.FrameUi is null at the first read, FrameUi stays
                // null here even if ll later has one.
                if (lm == null)
                {
                    lm = new Lazy<Fdt.Frame.Ui.IFrameUi>(CreateFrameUi);
                }
                return lm.Value;
            }
        }

        public ITopology Topology
        {
            get
            {
                if (ln == null)
                {
                    ln = new Lazy<ITopology>(CreateTopology);
                }
                return ln.Value;
            }
        }

        public ITrace Trace
        {
            get
            {
                if (lo == null)
                {
                    // Same pattern as FrameUi, but the factory is an inline lambda with the same
                    // body as CreateTrace. A change to how traces are wrapped has to be made in
                    // both places to keep them alike.
                    lo = new Lazy<ITrace>(() =>
                    {
                        if (ll.Trace != null)
                        {
                            return new TraceAdapter(ll.Trace);
                        }
                        return null;
                    });
                }
                return lo.Value;
            }
        }

        public IAuditTrail AuditTrail
        {
            get
            {
                if (lp == null)
                {
                    lp = new Lazy<IAuditTrail>(CreateAuditTrail);
                }
                return lp.Value;
            }
        }

        public IProcessImageValidation ProcessImageValidation
        {
            get
            {
                if (lq == null)
                {
                    // Inline factory matching CreateProcessImageValidation. A null
                    // ll.ProcessImageValidation at first read is cached as null.
                    lq = new Lazy<IProcessImageValidation>(() =>
                    {
                        if (ll.ProcessImageValidation != null)
                        {
                            return new ProcessImageValidationAdapter(ll.ProcessImageValidation);
                        }
                        return null;
                    });
                }
                return lq.Value;
            }
        }

        public IPhysicalTopology PhysicalTopology
        {
            get
            {
                if (lr == null)
                {
                    // Inline factory matching CreatePhysicalTopology. It wraps ll.PhysicalTopology
                    // in a PhysicalTopologyAdapter, or yields null when ll has none.
                    lr = new Lazy<IPhysicalTopology>(() =>
                    {
                        if (ll.PhysicalTopology != null)
                        {
                            return new PhysicalTopologyAdapter(ll.PhysicalTopology);
                        }
                        return null;
                    });
                }
                return lr.Value;
            }
        }

        public Version FdtVersion
        {
            // Passed through on each read, with no Lazy and no adapter.
            get { return ll.FdtVersion; }
        }

        /// <summary>
        /// Factory for the FrameUi Lazy. Returning null instead of wrapping a null ll.FrameUi lets
        /// callers test FrameUi for null to detect a missing service.
        /// </summary>
        Fdt.Frame.Ui.IFrameUi CreateFrameUi()
        {
            if (ll.FrameUi != null)
            {
                return new FrameUiAdapter(ll.FrameUi);
            }
            return null;
        }

        ITopology CreateTopology()
        {
            if (ll.Topology != null)
            {
                return new TopologyAdapter(ll.Topology);
            }
            return null;
        }

        ITrace CreateTrace()
        {
            if (ll.Trace != null)
            {
                return new TraceAdapter(ll.Trace);
            }
            return null;
        }

        /// <summary>
        /// Factory for the AuditTrail Lazy. It gives null when ll has no audit trail, rather than
        /// an adapter around null.
        /// </summary>
        IAuditTrail CreateAuditTrail()
        {
            if (ll.AuditTrail != null)
            {
                return new AuditTrailAdapter(ll.AuditTrail);
            }
            return null;
        }

        IProcessImageValidation CreateProcessImageValidation()
        {
            if (ll.ProcessImageValidation != null)
            {
                return new ProcessImageValidationAdapter(ll.ProcessImageValidation);
            }
            return null;
        }

        IPhysicalTopology CreatePhysicalTopology()
        {
            if (ll.PhysicalTopology != null)
            {
                return new PhysicalTopologyAdapter(ll.PhysicalTopology);
            }
            return null;
        }
    }
}
