// Stand-in for the FDT 3 CLR extension API: the runtime a surrogate hosts DTMs in.
using System;
using Fdt.Deployment;

namespace Fdt.ClrExtension
{
    [Serializable]
    public class SurrogateTarget
    {
        public SurrogateTarget(TargetNetStandard targetNetStandard)
        {
            TargetNetStandard = targetNetStandard;
        }

        public TargetNetStandard TargetNetStandard { get; private set; }
    }
}
