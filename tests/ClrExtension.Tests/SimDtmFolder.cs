/*
 * Paths and class references for the simulated FDT 2 DTM installed under Dtms beside the test
 * assembly. LoadingInfo gives each call a new DtmSystemTag GUID, so each loaded DTM gets its own
 * tag.
 */
using System;
using System.IO;
using Fdt.ClrExtension;
using Fdt.Deployment;
using Fdt.Dtm;

namespace ClrExtension.Tests
{
    /// <summary>
    /// The DTM folder of this machine the stand-in FDT 2 DTM is installed in (Dtms/SimDtmFdt2
    /// beside the tests), and references to its classes.
    /// </summary>
    internal static class SimDtmFolder
    {
        public const string AssemblyName = "SimDtmFdt2";
        public const string DtmClass = "SimDtmFdt2.SimDtm";
        public const string InfoBuilderClass = "SimDtmFdt2.SimDtmInfoBuilder";
        public const string UiFunctionClass = "SimDtmFdt2.SimUiFunction";
        public const string StaticFunctionClass = "SimDtmFdt2.SimStaticFunction";

        public static string RootPath
        {
            // Built from the test assembly's location, so it follows wherever the tests run.
            // SecondRootPath is the same folder with Copy appended.
            get { return Path.Combine(Path.GetDirectoryName(typeof(SimDtmFolder).Assembly.Location), "Dtms", AssemblyName); }
        }

        public static string SecondRootPath
        {
            get { return Path.Combine(Path.GetDirectoryName(typeof(SimDtmFolder).Assembly.Location), "Dtms", AssemblyName + "Copy"); }
        }

        public static DynamicClassReference ClassReference(string className)
        {
            // The reference carries only the assembly name and no path.
            return new DynamicClassReference(new AssemblyInfo { Name = AssemblyName }, className);
        }

        public static DtmObjectLoadingInfo LoadingInfo(string className)
        {
            return new DtmObjectLoadingInfo { DtmRootPath = RootPath, DtmObjectRef = ClassReference(className), DtmSystemTag = Guid.NewGuid() };
        }
    }
}
