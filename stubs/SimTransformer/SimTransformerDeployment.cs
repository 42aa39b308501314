// Stand-in protocol transformer: installs it as an FDT installation installs a protocol transformer.
using System;
using System.IO;
using System.Runtime.Serialization;
using System.Text;
using System.Xml;
using Fdt;
using Fdt.Deployment;
using Fdt.Transformers;
using SimDtmFdt2;

namespace SimTransformer
{
    /// <summary>
    /// Copies this assembly into a folder of its own below the given folder and writes one transformer manifest
    /// (*.transformer.manifest) per protocol it serves there, naming the assembly by its path.
    /// </summary>
    public static class SimTransformerDeployment
    {
        /// <summary>The FDT registry's protocol folder, where the transformer manager reads the transformer manifests.</summary>
        public static string RegistryFolder
        {
            get { return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "FDT", "Protocols"); }
        }

        /// <summary>Writes the manifests into the folder; returns the folder of the transformer assembly.</summary>
        public static string Deploy(string folder)
        {
            var assemblyFolder = Path.Combine(folder, "SimTransformer");
            Directory.CreateDirectory(assemblyFolder);
            var assembly = typeof(SimTransformerDeployment).Assembly;
            Copy(assembly.Location, Path.Combine(assemblyFolder, Path.GetFileName(assembly.Location)));
            var assemblyInfo = new AssemblyInfo
            {
                Name = assembly.GetName().Name,
                Path = new Uri(assemblyFolder + Path.DirectorySeparatorChar),
                Version = assembly.GetName().Version,
                SupportedCLRVersions = new FdtList<TargetCLR> { new TargetCLR(new Version(4, 0)) },
                SupportedTargetPlatform = TargetPlatform.AutomaticPlatformSelection
            };
            Write(Path.Combine(folder, "SimBus.transformer.manifest"), new TransformerManifest { ProtocolId = SimBusProtocols.SimBus, AssemblyInfo = assemblyInfo });
            Write(Path.Combine(folder, "SimBus1.transformer.manifest"), new TransformerManifest { ProtocolId = SimBusProtocols.SimBus1, AssemblyInfo = assemblyInfo });
            return assemblyFolder;
        }

        /// <summary>Replaces the file by a new one (a process that has the old one loaded keeps it).</summary>
        private static void Copy(string source, string target)
        {
            var temporary = target + "." + Guid.NewGuid().ToString("N");
            File.Copy(source, temporary);
            InstalledFile.Move(temporary, target);
        }

        private static void Write<T>(string file, T value)
        {
            var temporary = file + "." + Guid.NewGuid().ToString("N");
            var settings = new XmlWriterSettings { Indent = true, Encoding = new UTF8Encoding(false) };
            using (var writer = XmlWriter.Create(temporary, settings))
            {
                new DataContractSerializer(typeof(T)).WriteObject(writer, value);
            }
            InstalledFile.Move(temporary, file);
        }
    }
}
