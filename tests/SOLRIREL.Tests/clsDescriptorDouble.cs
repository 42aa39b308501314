using JALREFEN.Enumerations;
using JALREFEN.Interfaces;

namespace SOLRIREL.Tests
{
    /// <summary>
    /// An object of the frame that keeps data in the project (as clsProfileCollection does).
    /// </summary>
    internal class clsDescriptorDouble : IQuaneVelDescriptor
    {
        internal clsDescriptorDouble(string id) { Id = id; }
        public string Id { get; private set; }
        public string Version { get { return "1"; } }
        public QuaneVelEnumObjectTyp ObjectTyp { get { return QuaneVelEnumObjectTyp.ID_OTHERS; } }
    }
}
