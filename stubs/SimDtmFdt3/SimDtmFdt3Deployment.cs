// Stand-in for an FDT 3 DTM (the DTM maker's product): the stand-in FDT 3 DTM SimDtmFdt3 - a device on a simulated bus and its communication DTM.
using System;
using System.IO;
using System.IO.Compression;
using System.Runtime.Serialization;
using System.Text;
using System.Xml;
using Fdt;
using Fdt.ClrExtension;
using Fdt.Deployment;
using Fdt.Dtm;
using SimDtmFdt2;

namespace SimDtmFdt3
{
    /// <summary>
    /// Installs the stand-in DTM for the FDT 3 runtime: writes into a folder of the runtime's DTM search (its setting
    /// LocalManifestRoot, or the machine's FDT 3 DTM folder) a sub-folder SimDtmFdt3 with the DTM manifest
    /// (SimDtmFdt3.dtm: the info builder class), and in its GUI folder the web UI manifest and the web UI package (a
    /// zip with the start page). The DTM's classes are loaded from this assembly where it is (absolute path).
    /// As the FDT 3 installation does, it writes the manifest of the FDT 3 CLR extension (stubs/Fdt3.ClrExtension)
    /// into the sub-folder ExtensionClr, where the FDT 3 runtime reads it.
    /// </summary>
    public static class SimDtmFdt3Deployment
    {
        /// <summary>The file name the FDT 3 runtime searches in the ExtensionClr folder: its search pattern is a hidden
        /// string, so it is the placeholder made from its id.</summary>
        public const string ClrExtensionManifestFile = "#775143550";

        /// <summary>Writes the manifests; returns the DTM's folder.</summary>
        public static string Deploy(string manifestRoot)
        {
            string extensionFolder = Path.Combine(manifestRoot, "ExtensionClr");
            Directory.CreateDirectory(extensionFolder);
            var netStandard20 = new FdtList<TargetNetStandard> { new TargetNetStandard(new Version(2, 0)) };
            var clrExtensionManifest = new ClrExtensionManifest
            {
                ProxyAssembly = new AssemblyInfo
                {
                    Name = typeof(ClrExtensionProxy).Assembly.GetName().Name,
                    Path = new Uri(Path.GetDirectoryName(typeof(ClrExtensionProxy).Assembly.Location) + Path.DirectorySeparatorChar),
                    SupportedNetStandardVersions = netStandard20,
                },
                ProxyClassName = typeof(ClrExtensionProxy).FullName,
                TargetNetStandardVersions = netStandard20,
            };
            Write(Path.Combine(extensionFolder, ClrExtensionManifestFile), clrExtensionManifest);

            string dtmFolder = Path.Combine(manifestRoot, SimDtmFdt3Ids.DtmName);
            string guiFolder = Path.Combine(dtmFolder, "GUI");
            Directory.CreateDirectory(guiFolder);

            string assemblyFolder = Path.GetDirectoryName(typeof(SimDtm).Assembly.Location) + Path.DirectorySeparatorChar;
            var manifest = new DtmManifest
            {
                DtmInfoBuilderRef = new DynamicClassReference(
                    new AssemblyInfo
                    {
                        Name = typeof(SimDtm).Assembly.GetName().Name,
                        Path = new Uri(assemblyFolder),
                        SupportedNetStandardVersions = new FdtList<TargetNetStandard> { new TargetNetStandard(new Version(2, 0)) },
                    },
                    typeof(SimDtmInfoBuilder).FullName),
                DtmInitData = "simulated",
                UiManifestRefs = new FdtList<UiManifestRef> { SimDtmFdt3Ids.WebUiManifestFile },
            };
            Write(Path.Combine(dtmFolder, SimDtmFdt3Ids.DtmManifestFile), manifest);

            var webUiManifest = new DtmWebUiManifest
            {
                // relative: the package is in the DTM's GUI folder
                ContainerFileInfo = new ContainerFileInfo { Name = SimDtmFdt3Ids.WebUiPackageFile },
                WebUiFunctionInfos = new FdtList<WebUiFunctionInfo>
                {
                    new WebUiFunctionInfo
                    {
                        FunctionId = SimDtmFdt3Ids.ParameterUiFunctionId,
                        InitData = "parameters",
                        StartPages = new FdtList<StartPageInfo>
                        {
                            new StartPageInfo { Language = "en-US", Path = SimDtmFdt3Ids.WebUiStartPage },
                            new StartPageInfo { Language = "en", Path = SimDtmFdt3Ids.WebUiStartPage },
                            // the frame QuaneVel's user language (German)
                            new StartPageInfo { Language = "de-DE", Path = SimDtmFdt3Ids.WebUiStartPage },
                            // the invariant culture (e.g. a test runner without a user language)
                            new StartPageInfo { Language = string.Empty, Path = SimDtmFdt3Ids.WebUiStartPage },
                        },
                    },
                },
            };
            Write(Path.Combine(guiFolder, SimDtmFdt3Ids.WebUiManifestFile), webUiManifest);

            string package = Path.Combine(guiFolder, SimDtmFdt3Ids.WebUiPackageFile);
            string temporary = package + "." + Guid.NewGuid().ToString("N");
            using (ZipArchive zip = ZipFile.Open(temporary, ZipArchiveMode.Create))
            {
                ZipArchiveEntry page = zip.CreateEntry(SimDtmFdt3Ids.WebUiStartPage);
                using (var writer = new StreamWriter(page.Open(), Encoding.UTF8))
                {
                    writer.Write(StartPage);
                }
            }

            InstalledFile.Move(temporary, package);

            return dtmFolder;
        }

        /// <summary>The start page of the web UI: asks the DTM for its parameters (FITS request getParameters).</summary>
        public const string StartPage =
            "<!DOCTYPE html><html><head><meta charset=\"utf-8\"><title>SimDtmFdt3</title></head><body>"
            + "<h1>SimDevice3 parameters</h1><table id=\"parameters\"></table>"
            + "<script>/* the frame's web UI host passes FITS requests to the DTM: {\"method\":\"getParameters\"} */</script>"
            + "</body></html>";

        private static void Write<T>(string file, T value)
        {
            var settings = new XmlWriterSettings { Indent = true, Encoding = new UTF8Encoding(false) };
            string temporary = file + "." + Guid.NewGuid().ToString("N");
            using (XmlWriter writer = XmlWriter.Create(temporary, settings))
            {
                new DataContractSerializer(typeof(T)).WriteObject(writer, value);
            }

            InstalledFile.Move(temporary, file);
        }
    }
}
