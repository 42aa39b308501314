/*
 * Loads the assembly of a protocol, chosen by the protocol ID in the registry's protocol
 * manifests, and reads from that assembly the types named by six FDT attribute kinds. The
 * manifests come from the IFdtRegistryReaderFdt3 resolved from the container. Load failures are
 * wrapped in FdtInteropException. Attribute reading swallows exceptions and returns whatever types
 * it has collected up to that point.
 */
using Fdt.ClrExtension;
using Fdt.Deployment;
using MelmeNix.DtmRuntime.Registration;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Utilities.Fdt3;
using MelmeNix.DtmRuntime.Fdt3.Resources;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Globalization;
using System.Reflection;

namespace MelmeNix.DtmRuntime.Fdt3.Registration 
{
    class ProtocolManifestReaderFdt3: BaseAspectsFdt3, MelmeNix.Runtime.IProtocolManifestReaderFdt3 
    {
        public ProtocolManifestReaderFdt3(MelmeNix.Runtime.IBaseAspects aspectsProvider)
            : base(aspectsProvider) 
        {
        }

        public Assembly LoadProtocolAssembly(Guid protocolGuid) 
        {
            // Stays null when no manifest has the requested protocol ID, and null is then
            // returned.
            Assembly assembly = null;

            ReadOnlyCollection<ProtocolManifest> manifests = this.IocContainer.Resolve<IFdtRegistryReaderFdt3>(true).GetProtocolManifests();
            // The loop does not stop at a match; if several manifests share the ID, the assembly
            // loaded for the last one is returned.
            foreach (ProtocolManifest pm in manifests) 
            {
                // find protocol
                if (pm.ProtocolId != protocolGuid)
                    continue;

                // load protocol assembly
                if (pm.AssemblyInfo.Path != null && pm.AssemblyInfo.Path.IsAbsoluteUri && pm.AssemblyInfo.Path.IsFile) 
                {
                    // is a prepared assembly path
                    string assemblyFile = DeploymentAndRegistryFdt3.GetAssemblyPath(pm.AssemblyInfo, this);
                    // This branch is taken only when the manifest path is an absolute file URI;
                    // the helper turns it into a file path.
                    try 
                    {
                        assembly = Assembly.LoadFrom(assemblyFile);
                    } 
                    catch(Exception ex) 
                    {
                        // The message names the resolved file; it uses a different resource text
                        // from the relative-path branch below.
                        string message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.FdtInteropExceptionProtocolAssemblyFailedToLoadFrom, assemblyFile);
                        throw new FdtInteropException(this, message, ex);
                    }
                }
                else 
                {
                    // try to load from relative path
                    string assemblyFile = DeploymentAndRegistryFdt3.GetProtocolAssemblyFile(pm);
                    // Otherwise the file name is derived from the manifest by
                    // GetProtocolAssemblyFile, for example when the path is null or relative.
                    try 
                    {
                        assembly = Assembly.LoadFrom(assemblyFile);
                    } 
                    catch (Exception ex) 
                    {
                        string message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.FdtInteropExceptionProtocolAssemblyFailedToLoad, assemblyFile);
                        throw new FdtInteropException(this, message, ex);
                    }
                }
            }

            return assembly;
        }

        /// <summary>
        /// Collects, for each of the six attribute kinds below, the values of the attribute
        /// properties whose names end in "Type". Example: an assembly-level attribute with a
        /// property named DataType holding typeof(X) contributes X.
        /// </summary>
        public ReadOnlyCollection<Type> GetProtocolSpecificAttributeTypes(Assembly protocolAssembly) 
        {
            var res = new List<Type>();
            // An exception from any step ends collection there; types gathered before it are still
            // returned.
            try {
                // get DeviceIdentInfoTypeAttribute
                var attributeType = typeof(Fdt.Dtm.DeviceIdentInfoTypeAttribute);
                _getProperties(protocolAssembly, attributeType, res);

                // get ConnectionTypeAttributes
                var connectionTypeAccessType = typeof(Fdt.Frame.ConnectionTypeAttribute);
                _getProperties(protocolAssembly, connectionTypeAccessType, res);
                
                // get CommunicationTypeAttribute
                var communicationTypeAttributeType = typeof(Fdt.Communication.CommunicationTypeAttribute);
                _getProperties(protocolAssembly, communicationTypeAttributeType, res);
                
                // get NetworkDataTypeAttribute
                var networkDataTypeAcccessType = typeof(Fdt.Dtm.Network.NetworkDataTypeAttribute);
                _getProperties(protocolAssembly, networkDataTypeAcccessType, res);

                // get DeviceAddressTypeAttribute
                var deviceAddressTypeAttributeType = typeof(Fdt.Dtm.Network.DeviceAddressTypeAttribute);
                _getProperties(protocolAssembly, deviceAddressTypeAttributeType, res);

                // get IOSignalInfoTypeAttribute
                var ioSignalInfoTypeAttribute = typeof(Fdt.Dtm.IO.IOSignalInfoTypeAttribute);
                _getProperties(protocolAssembly, ioSignalInfoTypeAttribute, res);
            } 
            catch (Exception) 
            {
            }
            return new ReadOnlyCollection<Type>(res);
        }

        /// <summary>
        /// Appends to the attributes list in place, so results from successive calls accumulate in
        /// the caller's list.
        /// </summary>
        private void _getProperties(Assembly protocolAssembly, Type attributeType, List<Type> attributes) 
        {
            try {
                // Only attributes declared on the assembly itself are read; inherit is passed as
                // false.
                foreach (Attribute attribute in protocolAssembly.GetCustomAttributes(attributeType, false)) 
                {
                    foreach (PropertyInfo pi in attribute.GetType().GetProperties()) 
                    {
                        // Matching is on the property name only, whatever the property's declared
                        // type is.
                        if (pi.Name.EndsWith("Type")) 
                        {
                            object val = pi.GetGetMethod().Invoke(attribute, null);
                            // Null property values are skipped, so an attribute that leaves such a
                            // property unset adds nothing.
                            if (val == null)
                                continue;
                            attributes.Add(val as Type);
                        }
                    }
                }
            }
            catch (ArgumentNullException){}
            catch (ArgumentException){}
            catch (System.MethodAccessException){}
            catch (System.Reflection.TargetInvocationException){}
            catch (System.Reflection.TargetParameterCountException){}
            catch (System.Reflection.TargetException) { }
        }
    }
}
