/*
 * Reads the interaction manager configuration from an XML file in the application folder,
 * deserializing it with DataContractSerializer and falling back to an empty configuration when the
 * file is missing or cannot be read. A debug-only routine can write a new file of that kind that
 * registers one log sink taken from an assembly loaded by file name. It acts only while the
 * Control key is held and only when no such file exists yet.
 */
using System;
using System.IO;
using System.Windows.Forms;
using System.Xml;
using MelmeNix.Runtime.Utilities;
using MelmeNix.Runtime.Utilities.Fdt2;
using Fdt.Deployment;
using Fdt.InteractionManagement;
using Fdt.InteractionManagement.Configuration;

using System.Diagnostics;
using System.Runtime.Serialization;

namespace MelmeNix.DtmRuntime.Fdt2.InteractionManagers;

/// <summary>
/// Loads configurations of the InteractionManager.
/// </summary>
internal static class InteractionManagerConfigLoader
{
    /// <summary>
    /// Loads the configuration of the default InteractionManager.
    /// </summary>
    /// <remarks>
    /// If there is no configuration file or an error occurs the function will return an empty configuration.
    /// </remarks>
    public static InteractionManagerConfiguration LoadConfiguration()
    {
        InteractionManagerConfiguration configuration = null;
        var fileName = GetConfigFileName();
        try
        {
            // A missing file is not an error; configuration stays null and the fallback below
            // supplies an empty one.
            if (File.Exists(fileName))
            {
                var serializer = new DataContractSerializer(typeof(InteractionManagerConfiguration));
                using (var stream = new FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.Read))
                {
                    configuration = (InteractionManagerConfiguration)serializer.ReadObject(stream);
                }
            }
        }
        catch (IOException)
        {
            //Do nothing
        }
        catch (UnauthorizedAccessException)
        {
            //Do nothing
        }
        catch (SerializationException)
        {
            //Do nothing
        }

        // Reached both when the file is absent and after a caught IO, access or serialization
        // failure; any other exception type reaches the caller.
        if (configuration == null)
        {
            configuration = new InteractionManagerConfiguration();
        }

        return configuration;
    }

    private static string GetConfigFileName()
    {
        // The file name is the simple name of the InteractionManager assembly plus ".xml",
        // resolved against the application folder.
        var relativeFilename = typeof(InteractionManager).Assembly.GetName().Name + ".xml";

        var absoluteFilename = PathService.ToAbsolute(relativeFilename, BaseFolder.ApplicationFolder);
        return absoluteFilename;
    }

    #region debug functionality for SELMEVO-Visibility logging

    /// <summary>
    /// Calls to this method only take effect in builds that define DEBUG.
    /// </summary>
    [Conditional("DEBUG")]
    private static void ConfigureInteractionManagerForSELMEVOLogging(string fileName)
    {
        if ((Control.ModifierKeys & Keys.Control) == 0)
        {
            return;
        }

        // An existing file is never replaced.
        if (File.Exists(fileName))
        {
            return;
        }

        var config = CreateConfiguration();
        if (config is null)
        {
            return;
        }
        try
        {
            WriteConfig(config, fileName);
        }
        catch (Exception)
        {
            //continue & ignore
        }
    }

    private static InteractionManagerConfiguration CreateConfiguration()
    {
        const string sinkAssemblyFilename = "SELMEVO.Visibility.DtmContainer.exe";
        //get assembly for creating assembly info
        global::System.Reflection.Assembly sinkAssembly;
        try
        {
            // Any load failure makes CreateConfiguration return null, so no file is written.
            sinkAssembly = global::System.Reflection.Assembly.LoadFrom(sinkAssemblyFilename);
        }
        catch (Exception)
        {
            return null;
        }
        
        var sinkAssemblyInfo = Fdt2DatatypeHelper.CreateAssemblyInfo(sinkAssembly);
        var sinkClassName = "SELMEVO.Visibility.DtmContainer.SelmevoInteractionManagerLogSink";
        var sink = new LogSinkInfo { AssemblyInfo = sinkAssemblyInfo, ClassName = sinkClassName };

        var config = new InteractionManagerConfiguration();
        config.SetLogSinks(new []{sink});
        return config;
    }

    private static void WriteConfig(InteractionManagerConfiguration config, string fileName)
    {
        var serializer = new DataContractSerializer(typeof(InteractionManagerConfiguration));
        // CreateNew throws if the file has appeared meanwhile; the caller ignores that exception.
        var stream = new FileStream(fileName, FileMode.CreateNew, FileAccess.Write, FileShare.None);
        try
        {
            using var xmlWriter = new XmlTextWriter(stream, global::System.Text.Encoding.UTF8) { Formatting = Formatting.Indented };
            // Once the writer owns the stream, clearing the local keeps the finally block from
            // disposing it a second time; if the writer constructor throws first, the finally
            // block still disposes the stream.
            stream = null; //xmlWriter disposes of stream
            serializer.WriteObject(xmlWriter, config);
        }
        finally
        {
            stream?.Dispose();
        }
    }

    #endregion
}
