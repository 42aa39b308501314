// Stand-in FDT 2 DTM: installs the stand-in DTMs for an FDT 2 frame.
using System;
using System.IO;
using System.Runtime.Serialization;
using System.Text;
using System.Xml;
using Fdt;
using Fdt.Deployment;
using Fdt.Dtm;

namespace SimDtmFdt2
{
    /// <summary>
    /// Installs the stand-in DTMs into a folder the frame searches for DTM manifests (*.dtm): the
    /// device DTM (SimDtmFdt2.dtm with its UI manifest SimDtmFdt2.ui) and the communication DTM
    /// (SimBusFdt2.dtm), with their root folder SimDtmFdt2 below, into which this assembly (CLR 4)
    /// is copied.
    /// </summary>
    public static class SimDtmFdt2Deployment
    {
        public const string DtmManifestFile = "SimDtmFdt2.dtm";
        public const string BusDtmManifestFile = "SimBusFdt2.dtm";
        public const string UiManifestFile = "SimDtmFdt2.ui";

        /// <summary>Writes the manifests into the folder; returns the device DTM's root folder.</summary>
        public static string Deploy(string folder)
        {
            var dtmRootPath = Path.Combine(folder, "SimDtmFdt2");
            Directory.CreateDirectory(dtmRootPath);
            var assembly = typeof(SimDtmFdt2Deployment).Assembly.Location;
            var target = Path.Combine(dtmRootPath, Path.GetFileName(assembly));
            var temporary = target + "." + Guid.NewGuid().ToString("N");
            File.Copy(assembly, temporary);
            InstalledFile.Move(temporary, target);

            Write(Path.Combine(folder, DtmManifestFile), new DtmManifest
            {
                DtmInfoBuilderRef = new DynamicClassReference(CreateAssemblyInfo(), typeof(SimDtmInfoBuilder).FullName),
                DtmRootPath = dtmRootPath,
                UiManifestRefs = new FdtList<UiManifestRef> { UiManifestFile }
            });
            Write(Path.Combine(folder, UiManifestFile), new DtmUiManifest
            {
                AssemblyInfo = CreateAssemblyInfo(),
                UiFunctionInfos = new FdtList<UiFunctionInfo>
                {
                    new UiControlFunctionInfo { FunctionId = SimFunctions.ParameterUiFunctionId, ClassName = typeof(SimUiFunction).FullName }
                }
            });
            Write(Path.Combine(folder, BusDtmManifestFile), new DtmManifest
            {
                DtmInfoBuilderRef = new DynamicClassReference(CreateAssemblyInfo(), typeof(SimBusDtmInfoBuilder).FullName),
                DtmRootPath = dtmRootPath
            });
            return dtmRootPath;
        }

        /// <summary>This assembly in the DTM's root folder: a CLR 4 assembly for any platform.</summary>
        public static AssemblyInfo CreateAssemblyInfo()
        {
            return new AssemblyInfo
            {
                Name = typeof(SimDtmFdt2Deployment).Assembly.GetName().Name,
                SupportedCLRVersions = new FdtList<TargetCLR> { new TargetCLR(new Version(4, 0)) },
                SupportedTargetPlatform = TargetPlatform.AutomaticPlatformSelection
            };
        }

        private static void Write<T>(string file, T value)
        {
            var settings = new XmlWriterSettings { Indent = true, Encoding = new UTF8Encoding(false) };
            var temporary = file + "." + Guid.NewGuid().ToString("N");
            using (var writer = XmlWriter.Create(temporary, settings))
            {
                new DataContractSerializer(typeof(T)).WriteObject(writer, value);
            }
            InstalledFile.Move(temporary, file);
        }
    }
}
