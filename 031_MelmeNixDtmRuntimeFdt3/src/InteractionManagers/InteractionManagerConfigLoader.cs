using System;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using Fdt.Deployment;
using Fdt.InteractionManagement;
using Fdt.InteractionManagement.Configuration;
using System.Runtime.Serialization;
using MelmeNix.Runtime.Utilities;
using MelmeNix.Runtime.Utilities.Fdt3;
using System.Xml;
using System.Windows.Forms;

namespace MelmeNix.DtmRuntime.Fdt3.InteractionManagers
{
    /// <summary>
    /// Provides loading or retrieving the <c>InteractionManagerConfiguration</c>.
    /// </summary>
    internal static class InteractionManagerConfigLoader
    {
        /// <summary>
        /// Loads the configuration of the interaction manager.
        /// </summary>
        /// <returns>A new instance of <see cref="InteractionManagerConfiguration"/>.</returns>
        public static InteractionManagerConfiguration LoadConfiguration()
        {
            // Any outcome other than a successfully read file, whether absent, unreadable or
            // malformed, ends in a default configuration, so this never returns null.
            InteractionManagerConfiguration result = null;
            string filePath = GetConfigurationFilePath();
            try
            {
                if (File.Exists(filePath))
                {
                    DataContractSerializer serializer = new DataContractSerializer(typeof(InteractionManagerConfiguration));
                    // Opened read-only with shared reading so other readers of the same file are
                    // not blocked.
                    using (FileStream stream = new FileStream(filePath, FileMode.Open, FileAccess.Read, FileShare.Read))
                    {
                        result = (InteractionManagerConfiguration)serializer.ReadObject(stream);
                    }
                }
            }
            catch (IOException)
            {

            }
            catch (UnauthorizedAccessException)
            {

            }
            catch (SerializationException)
            {

            }

            if (result == null)
                result = new InteractionManagerConfiguration();

            return result;
        }

        private static string GetConfigurationFilePath()
        {
            // The file name is the interaction manager assembly name plus ".config.xml", resolved
            // to an absolute path.
            string configFilePath = PathService.ToAbsolute(typeof(InteractionManager).Assembly.GetName().Name + ".config.xml");
            // Runs before the existence check in LoadConfiguration, so a template written here is
            // read in the same call. The call is removed entirely in non-DEBUG builds.
            CreateDebugLogSinkConfigTemplate(configFilePath);
            return configFilePath;
        }

        /// <summary>
        /// Creates the debug log sink config template.
        /// For quick debugging it is possible to use the <see cref="DebugLogSink"/>. Therefore
        /// this method ensures that a config file template exists in DEBUG mode if the Ctrl-Key is pressed.
        /// </summary>
        /// <param name="config">Path of the config file.</param>
        [Conditional("DEBUG")]
        static void CreateDebugLogSinkConfigTemplate(string config)
        {
            // Holding Ctrl at startup is the opt-in; without it nothing is written.
            bool controlKeyPressed = (Control.ModifierKeys & Keys.Control) != 0;
            if (!controlKeyPressed)
                return;

            // An existing file is never overwritten.
            if (File.Exists(config))
                return;

            InteractionManagerConfiguration configuration = CreateDebugLogSinkOnlyConfiguration();
            if (configuration == null)
                return;

            try
            {
                WriteConfigurationFile(configuration, config);
            }
            catch (Exception)
            {
                // if the file could not be written - do not worry. Logging is just disabled.
            }
        }

        /// <summary>
        /// Creates a default configuration with no Hosting but only setting up the usage of the <see cref="Fdt.InteractionManagement.Configuration.DebugLogSink"/>.
        /// </summary>
        /// <returns> An InteractionManagerConfiguration Object.</returns>
        private static InteractionManagerConfiguration CreateDebugLogSinkOnlyConfiguration()
        {
            // ok assume we debug the FDT 3.0 Container and want to have logging support.
            // We use the DebugLogSink for that. 
            // The feature is NOT intended to be run in a Release build
            
            string debugLogSinkAssembly = typeof(InteractionManagementDll).Assembly.Location;

            Assembly loadedAssembly;
            try
            {
                // A null result makes the caller skip writing any template.
                loadedAssembly = Assembly.LoadFrom(debugLogSinkAssembly);
            }
            catch (Exception)
            {
                return null;
            }

            AssemblyInfo assemblyInfo = Fdt3DatatypeHelper.CreateAssemblyInfo(loadedAssembly);
            LogSinkInfo logSink = new LogSinkInfo()
            {
                AssemblyInfo = assemblyInfo, 
                ClassName = typeof(DebugLogSink).FullName
            };

            //the configuration without any additional settings.
            InteractionManagerConfiguration configuration = new InteractionManagerConfiguration();
            configuration.SetLogSinks(new LogSinkInfo[] { logSink });
            return configuration;
        }


        /// <summary>
        /// Writes the configuration file with the specified config object as xml.
        /// </summary>
        /// <param name="config">The config.</param>
        /// <param name="configFileFullPath">The config file full path.</param>
        private static void WriteConfigurationFile(InteractionManagerConfiguration config, string configFileFullPath)
        {
            DataContractSerializer serializer = new DataContractSerializer(typeof(InteractionManagerConfiguration));

            // create config file
            FileStream fileStream = new FileStream(configFileFullPath, FileMode.CreateNew, FileAccess.Write, FileShare.None);
            try
            {
                XmlTextWriter writer = new XmlTextWriter(fileStream, System.Text.Encoding.UTF8);
                try
                {
                    // From here ownership of the stream passes to the writer, so the outer finally
                    // must not dispose it a second time.
                    fileStream = null; // will be closed by XmlTextWriter

                    writer.Formatting = Formatting.Indented;
                    serializer.WriteObject(writer, config);
                }
                finally
                {
                    writer.Close();
                }
            }
            finally
            {
                if (fileStream != null)
                    fileStream.Dispose();
            }
        }
    }
}
