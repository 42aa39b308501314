// Stand-in for the FDT CLR extension API: the runtime a surrogate hosts DTMs in.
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
