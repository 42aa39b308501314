/*
 * Keeps one reference-counted registration per system tag on DTM containers loaded through the
 * container manager, all made on behalf of one owner. GetDtmForSystemTag loads and registers a
 * container on the first request for a tag and only raises a count on later ones.
 * ReleaseDtmForSystemTag lowers the count and, at zero, unregisters and drops the entry, while
 * ReleaseAllDtms unregisters every entry whatever its count. All three hold the register's lock,
 * so these methods never touch the dictionary at the same time.
 */
using System;
using System.Collections.Generic;
using MelmeNix.Runtime.FdtInterop;

namespace MelmeNix.Runtime.Fdt1Runtime.Project.Internal
{
    internal class DtmReferenceRegister
    {
        private readonly IDtmContainer _owner;
        private readonly DtmContainerManager _dtmContainerManager;
        private readonly IDictionary<string, DtmRefInfo> _dtms;
        private readonly object _lockObj;

        internal DtmReferenceRegister(IDtmContainer owner, DtmContainerManager dtmContainerManager)
        {
            _owner = owner;
            _lockObj = new object();
            _dtmContainerManager = dtmContainerManager;
            _dtms = new Dictionary<string, DtmRefInfo>();
        }

        internal IDtmContainer GetDtmForSystemTag(string systemTag)
        {
            lock (_lockObj)
            {
                DtmRefInfo dtmRefInfo;
                // A hit does not reload: the same container is returned and its count rises, so
                // each get needs a matching release. Example: two gets for "A" give count 2; the
                // first release keeps the entry, the second removes it.
                if (_dtms.TryGetValue(systemTag, out dtmRefInfo))
                {
                    dtmRefInfo.IncreaseReferenceCount();
                }
                else
                {
                    // The holder from LoadDtm is disposed when this block ends, after DtmRefInfo
                    // has registered the owner on the container's DtmReferences.
                    using (DtmContainerHolder dch = _dtmContainerManager.LoadDtm(systemTag))
                    {
                        dtmRefInfo = new DtmRefInfo(dch.DtmContainer, _owner, "GetDtmForSystemTag");
                        // If LoadDtm or Register throws, nothing is added, so the tag stays absent
                        // and a later get tries again.
                        _dtms.Add(systemTag, dtmRefInfo);
                    }
                }
                return dtmRefInfo.Dtm;
            }
        }

        internal bool ReleaseDtmForSystemTag(string systemTag)
        {
            lock (_lockObj)
            {
                DtmRefInfo dtmRefInfo;
                if (_dtms.TryGetValue(systemTag, out dtmRefInfo) == false)
                {
                    // False only for a tag with no entry, such as one never requested or already
                    // fully released.
                    return false;
                }
                // At zero DecreaseReferenceCount has already unregistered, so removing the entry
                // here keeps the dictionary to tags that are still counted.
                bool stillReferenced = dtmRefInfo.DecreaseReferenceCount();
                if (stillReferenced == false)
                {
                    _dtms.Remove(systemTag);
                }
                return true;
            }
        }

        internal void ReleaseAllDtms()
        {
            lock (_lockObj)
            {
                foreach (DtmRefInfo dtmRefInfo in _dtms.Values)
                {
                    dtmRefInfo.ReleaseDtm();
                }
                // Counts are ignored, so any later release for these tags returns false.
                _dtms.Clear();
            }
        }

        private class DtmRefInfo
        {
            /// <summary>
            /// Id returned by Register, needed to unregister exactly this registration.
            /// </summary>
            private readonly Guid _refId;
            private readonly object _lockObj;
            private int _refCount;

            public DtmRefInfo(IDtmContainer dtm, object owner, string description)
            {
                Dtm = dtm;
                _refId = dtm.DtmReferences.Register(owner, description);
                _lockObj = new object();
                // Starts at 1 because creating the entry counts as the first get.
                _refCount = 1;
            }

            public IDtmContainer Dtm { get; private set; }

            public void IncreaseReferenceCount()
            {
                lock (_lockObj)
                {
                    ++_refCount;
                }
            }

            public bool DecreaseReferenceCount()
            {
                lock (_lockObj)
                {
                    // Throws rather than letting the count go below zero.
                    if (_refCount == 0)
                    {
                        throw new InvalidOperationException("Can NOT decrease a reference counter which is 0.");
                    }
                    --_refCount;

                    bool stillReferenced = (_refCount > 0);
                    if (stillReferenced == false)
                    {
                        ReleaseDtm();
                    }
                    return stillReferenced;
                }
            }

            public void ReleaseDtm()
            {
                lock (_lockObj)
                {
                    // A second call does nothing, since Dtm is null after the first.
                    if (Dtm == null)
                    {
                        return;
                    }
                    Dtm.DtmReferences.Unregister(_refId);
                    Dtm = null;
                }
            }
        }
    }
}
