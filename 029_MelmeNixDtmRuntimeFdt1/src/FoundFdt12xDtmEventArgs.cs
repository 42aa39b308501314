namespace MelmeNix.Runtime
{
    /// <summary>
    /// Arguments of the catalog update's FoundDtm event for an FDT 1.2 DTM, which is known by its ProgId.
    /// </summary>
    public class FoundFdt12xDtmEventArgs : FoundDtmEventArgs
    {
        public FoundFdt12xDtmEventArgs(string progId, bool isDotNetClr2Dtm)
            : base(progId)
        {
            ProgID = progId;
            IsDotNetClr2Dtm = isDotNetClr2Dtm;
        }

        public string ProgID { get; private set; }

        /// <summary>True when the DTM is a .NET (CLR 2) DTM registered as COM component.</summary>
        public bool IsDotNetClr2Dtm { get; private set; }

        public override int MajorFdtVersion
        {
            get { return 1; }
        }
    }
}
