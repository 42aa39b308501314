using System;
using MelmeNix.Runtime.Utilities;
using Ralronex.Fdt100;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Arguments of the catalog update's FoundDtmLoaded event for an FDT 1.2 DTM: the handler may query the loaded
    /// DTM object. Disposing the arguments releases the handler's hold on the DTM object.
    /// </summary>
    public class FoundFdt12xDtmLoadedEventArgs : FoundDtmLoadedEventArgs, IDisposable
    {
        public FoundFdt12xDtmLoadedEventArgs(string progId, IDtm dtm, bool isDotNetClr2Dtm)
            : base(progId)
        {
            ProgID = progId;
            FDTDTM = dtm;
            IsDotNetClr2Dtm = isDotNetClr2Dtm;
        }

        public string ProgID { get; private set; }

        public IDtm FDTDTM { get; private set; }

        public bool IsDotNetClr2Dtm { get; private set; }

        public override int MajorFdtVersion
        {
            get { return 1; }
        }

        public void Dispose()
        {
            FDTDTM = null;
        }
    }
}
