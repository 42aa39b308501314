// Stand-in protocol transformer: the parameter document transformer of the SimBus protocols.
using Fdt.Transformers;

namespace SimTransformer
{
    /// <summary>The DTM parameter documents of DTMs on SimBus or SimBus1.</summary>
    public class SimBusParameterSchemaTransformer : DtmParameterSchemaTransformer
    {
        public SimBusParameterSchemaTransformer()
            : base(SimBusProtocols.SimBus, SimBusProtocols.SimBus1)
        {
        }
    }
}
