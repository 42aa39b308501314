// Stand-in for the FDT 2 common components: a UI function that runs as an application.
using System;
using System.Runtime.Serialization;

namespace Fdt.Deployment
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class UiAppFunctionInfo : UiFunctionInfo
    {
    }
}
