/*
 * Loads the assembly for a protocol id and collects protocol-specific types from it. Manifests
 * come from the IFdtRegistryReaderFdt2 resolved from the IoC container. An absolute file path
 * means the assembly is loaded from a .dll file; otherwise it is loaded by strong name. Types are
 * read from Type-valued properties of a fixed set of FDT attributes on the loaded assembly.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Globalization;
using System.IO;
using System.Reflection;
using Fdt.Deployment;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.DtmRuntime.Fdt2.Resources;
using MelmeNix.DtmRuntime.Registration;
using ElveLin.Interfaces.Fdt2;
namespace MelmeNix.DtmRuntime.Fdt2.Registration
{
    internal class ProtocolManifestReaderFdt2 : BaseAspectsFdt2, IProtocolManifestReaderFdt2
    {
        public ProtocolManifestReaderFdt2(IBaseAspects provider)
            : base(provider)
        {
            return;
        }
        #region IProtocolManifestReader Member

        /// <summary>
        /// The loop does not stop at a match, so the last manifest with the id wins. Returns null
        /// when no manifest matches. Load failures throw FdtInteropException.
        /// </summary>
        public Assembly? LoadProtocolAssembly(Guid protocolId)
        {
            Assembly? value = null;
            foreach (ProtocolManifest manifest in IocContainer.Resolve<IFdtRegistryReaderFdt2>(true).GetProtocolManifests())
            {
                if (manifest.ProtocolId == protocolId)
                {
                    if ((manifest.AssemblyInfo.Path != null) && manifest.AssemblyInfo.Path.IsAbsoluteUri && manifest.AssemblyInfo.Path.IsFile)
                    {
                        String fileUri = _getFileUri(manifest.AssemblyInfo);
                        try
                        {
                            value = Assembly.LoadFrom(fileUri);
                        }
                        catch (Exception eAny)
                        {
                            String message = String.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.FdtInteropExceptionProtocolAssemblyFailedToLoadFrom, fileUri);
                            throw new FdtInteropException(this, message, eAny);
                        }
                    }
                    else
                    {
                        String assemblyString = String.Format(CultureInfo.InvariantCulture, "{0}, Version={1}, Culture=Neutral, PublicKeyToken={2}", manifest.AssemblyInfo.Name, manifest.AssemblyInfo.Version.ToString(4), manifest.AssemblyInfo.PublicKeyToken);
                        try
                        {
                            value = Assembly.Load(assemblyString);
                        }
                        catch (Exception eAny)
                        {
                            String message = String.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.FdtInteropExceptionProtocolAssemblyFailedToLoad, assemblyString);
                            throw new FdtInteropException(this, message, eAny);
                        }
                    }

                }
            }
            return value;
        }

        /// <summary>
        /// Checks six attribute kinds in a fixed order. Any exception the helper lets through is
        /// swallowed, and the types gathered so far are returned.
        /// </summary>
        public ReadOnlyCollection<Type> GetProtocolSpecificAttributeTypes(Assembly protocolType)
        {
            List<Type> protocolSpecificAttributes = new List<Type>();
            try
            {
                this._addProtocolSpecificAttributeType(protocolType, typeof(Fdt.Dtm.DeviceIdentInfoTypeAttribute), protocolSpecificAttributes);
                this._addProtocolSpecificAttributeType(protocolType, typeof(Fdt.Frame.ConnectionTypeAttribute), protocolSpecificAttributes);
                this._addProtocolSpecificAttributeType(protocolType, typeof(Fdt.Communication.CommunicationTypeAttribute), protocolSpecificAttributes);
                this._addProtocolSpecificAttributeType(protocolType, typeof(Fdt.Dtm.Network.NetworkDataTypeAttribute), protocolSpecificAttributes);
                this._addProtocolSpecificAttributeType(protocolType, typeof(Fdt.Dtm.Network.DeviceAddressTypeAttribute), protocolSpecificAttributes);
                this._addProtocolSpecificAttributeType(protocolType, typeof(Fdt.Dtm.IO.IOSignalInfoTypeAttribute), protocolSpecificAttributes);
            }
            catch (Exception)
            {
            }
            return protocolSpecificAttributes.AsReadOnly();
        }

        /// <summary>
        /// Reads each attribute of the given kind declared on the assembly, and every public
        /// property whose name ends in "Type". A non-null value that is not a Type is added as null
        /// by the as-cast. The listed reflection exceptions end this attribute kind quietly.
        /// </summary>
        private void _addProtocolSpecificAttributeType(Assembly protocolAssembly, Type attrType, List<Type> protocolSpecificAttributes)
        {
            try
            {
                foreach (Attribute attr in protocolAssembly.GetCustomAttributes(attrType, false))
                {
                    foreach (PropertyInfo info in attr.GetType().GetProperties())
                    {
                        if (info.Name.EndsWith("Type"))
                        {
                            object? result = info.GetGetMethod()!.Invoke(attr, null);

                            if (result != null)
                            {
                                protocolSpecificAttributes.Add(result as Type);
                            }
                        }
                    }
                }
            }
            catch (ArgumentNullException)
            {
            }
            catch (ArgumentException)
            {
            }
            catch (MethodAccessException)
            {
            }
            catch (TargetException)
            {
            }
            catch (TargetInvocationException)
            {
            }
            catch (TargetParameterCountException)
            {
            }
        }

        #endregion IProtocolManifestReader Member

        private string _getFileUri(AssemblyInfo info)
        {
            string LocalPath = info.Path!.LocalPath;
            string AssemblyName = info.Name;


            string assemblyFilePath = Path.Combine(LocalPath, AssemblyName);

            //Usually, the name is given without extension, but we add one if not there
            if (string.Compare(Path.GetExtension(assemblyFilePath), ".dll", true, CultureInfo.InvariantCulture) != 0)
                assemblyFilePath += ".dll";

            if (!File.Exists(assemblyFilePath))
            {
                string msg = String.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.FdtInteropExceptionProtocolAssemblyDoesNotExist, assemblyFilePath);
                throw new FdtInteropException(this, msg);
            }

            return assemblyFilePath;
        }
    }
}
