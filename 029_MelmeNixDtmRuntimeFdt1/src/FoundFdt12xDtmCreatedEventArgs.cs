using Ralronex.Fdt100;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Arguments of the catalog update's FoundDtmCreated event for an FDT 1.2 DTM: the DTM object was created (and
    /// whether its meta information is available).
    /// </summary>
    public class FoundFdt12xDtmCreatedEventArgs : FoundDtmCreatedEventArgs
    {
        public FoundFdt12xDtmCreatedEventArgs(string progId, IDtm dtm, bool isMetaAvailable)
            : base(progId, progId)
        {
            FDTDTM = dtm;
            IsMetaAvailable = isMetaAvailable;
        }

        public IDtm FDTDTM { get; private set; }

        public bool IsMetaAvailable { get; private set; }

        public override int MajorFdtVersion
        {
            get { return 1; }
        }
    }
}
