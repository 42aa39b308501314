/*
 * Loads a CLR extension proxy assembly from the location given in its AssemblyInfo and creates an
 * instance of the named proxy class. GetAssemblyPath turns the info into a checked .dll path, and
 * CreateClrExtensionProxy loads that file and creates the instance. Any failure along the way is
 * wrapped in a RuntimeFrameException that names the assembly and class.
 */
using System;
using System.Globalization;
using System.IO;
using System.Reflection;
using baseAspects;
using Fdt.Deployment;
using MelmeNix.Runtime.Resources;
using clrExtension = Fdt.ClrExtension;
using exceptions = Fdt.Exceptions;


namespace MelmeNix.Runtime.Fdt2Runtime.ClrExtensionManager.Internal
{
    /// <summary>
    /// ProxyUtility class.
    /// </summary>
    internal static class ProxyUtility
    {
        #region Internal Methods

        internal static clrExtension.IClrExtensionProxy CreateClrExtensionProxy(BaseAspects baseAspects, AssemblyInfo proxyAssembly, string className)
        {
            try
            {
                // create proxy assembly
                string assemblyPath = GetAssemblyPath(baseAspects, proxyAssembly);
                Assembly templateProxyAssembly = Assembly.LoadFrom(assemblyPath);
                if (templateProxyAssembly == null)
                {
                    return null;
                }

                // create template proxy
                object proxy = templateProxyAssembly.CreateInstance(className);
                if (proxy == null)
                {
                    throw new TypeLoadException(className);
                }

                // done
                return (clrExtension.IClrExtensionProxy)proxy;
            }
            catch (Exception ex)
            {
                // create message
                string message = string.Format(
                    CultureInfo.InvariantCulture,
                    "Create CLR Extension proxy failed: assembly {0}, class {1}.",
                    proxyAssembly.Name,
                    className);
                // log & abort
                throw new MelmeNix.Runtime.Exceptions.RuntimeFrameException(baseAspects, message, ex);
            }
        }

        #endregion

        #region Private Methods

        static string GetAssemblyPath(BaseAspects baseAspects, AssemblyInfo assemblyInfo)
        {
            // check assembly path
            Uri assemblyInfoPath = assemblyInfo.Path;
            // Absolute URIs other than file URIs, such as http, are rejected. Relative URIs pass
            // and use their original text as the directory.
            if (assemblyInfoPath.IsAbsoluteUri && !assemblyInfoPath.IsFile)
            {
                // error, add trace
                string message = RuntimeFrameResources.RuntimeFrameExceptionAssemblyPathNotFileType;
                throw new MelmeNix.Runtime.Exceptions.RuntimeFrameException(baseAspects, message);
            }

            // absolute path?
            string directoryName = assemblyInfoPath.IsAbsoluteUri ? assemblyInfoPath.LocalPath : assemblyInfoPath.OriginalString;
            string assemblyPath = Path.Combine(directoryName, assemblyInfo.Name);

            // only if the assemblyInfoName doesn't have an extension
            string extension = Path.GetExtension(assemblyPath);
            if (string.Compare(extension, ".dll", true, CultureInfo.InvariantCulture) != 0)
            {
                assemblyPath += ".dll";
            }

            // check if assembly exist
            if (!File.Exists(assemblyPath))
            {
                // error, add trace
                string message = string.Format(
                    CultureInfo.InvariantCulture,
                    RuntimeFrameResources.RuntimeFrameExceptionFileDoesNotExist,
                    assemblyPath);
                throw new MelmeNix.Runtime.Exceptions.RuntimeFrameException(baseAspects, message);
            }

            // done
            return assemblyPath;
        }

        #endregion
    }
}
