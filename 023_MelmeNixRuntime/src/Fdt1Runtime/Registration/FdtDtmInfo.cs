/*
 * Holds one registered class found by the registry scan: its CLSID key name, its ProgID and the
 * upper-cased names of its Implemented Categories subkeys. The category sequence is copied into a
 * new list at construction, and ToString returns the ProgID.
 */
using System.Collections.Generic;

namespace MelmeNix.DtmRuntime.Fdt1.Registration
{
    class FdtDtmInfo
    {
        readonly string _classID;
        readonly string _progId;
        readonly IList<string> _implementedCategories;

        public FdtDtmInfo(string clsID, string progId, IEnumerable<string> categories)
        {
            _classID = clsID;
            _progId = progId;
            _implementedCategories = new List<string>(categories);
        }

        public string ClassID
        {
            get { return _classID; }
        }

        public string ProgID
        {
            get { return _progId; }
        }

        public IList<string> ImplementedCategories
        {
            get { return _implementedCategories; }
        }

        public override string ToString()
        {
            return _progId;
        }
    }
}
