/*
 * Finds a registered FDT 2.0 protocol by its id and loads its assembly, and reads the types that a
 * protocol assembly names in its assembly-level attributes. LoadProtocolAssembly scans the
 * manifests from the registry reader and picks a loading route from the manifest's assembly path.
 * An absolute file URI goes through GetAssemblyPath and Assembly.LoadFrom; anything else is loaded
 * by display name. Load failures are rethrown as FdtInteropException with the original exception
 * inside. GetProtocolSpecificAttributeTypes runs GetTypesForAttribute once per known attribute
 * type and gathers every type found into one read-only list, swallowing reflection errors.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using MelmeNix.Runtime.Fdt2Runtime.Registration;
using Fdt.Deployment;
using System.IO;
using System.Reflection;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Resources;
using System.Globalization;
using System.Collections.ObjectModel;

namespace MelmeNix.Runtime
{
	/// <summary>
	/// Reads a protocol manifest from a FDT 2.0 protocol asssembly.
	/// </summary>
	[Serializable]
	internal class ProtocolManifestReader : BaseAspects, IProtocolManifestReader
	{
		#region Constructors

		public ProtocolManifestReader(BaseAspects baseAspects)
			: base(baseAspects)
		{
		}

		#endregion

		#region Methods

		#region IProtocolManifestReader Members

		/// <summary>
		/// Loads the referenced protocol back end assembly.
		/// </summary>
		/// <param name="protocolId">The id of the protocol whose assembly is loaded.</param>
		/// <exception cref="Fdt.Exceptions.FdtInvalidArgumentException">The deployment specifications are incorrect.</exception>
		/// <exception cref="Fdt.Exceptions.FdtException">Common failures that might occure.</exception>
		/// <returns>The loaded protocol assembly.</returns>
		public Assembly LoadProtocolAssembly(Guid protocolId)
		{
			// Stays null when no manifest carries the requested id, and null is then returned.
			Assembly protocol = null;
            IFdtRegistryReader registryReader = IocContainer.Resolve<IFdtRegistryReader>();
            ReadOnlyCollection<ProtocolManifest> protocolManifests = 
                registryReader.GetProtocolManifests();

            // The loop does not stop at a match, so when several manifests share the id each is
            // loaded in turn and the last one's assembly is returned.
            foreach (ProtocolManifest protocolManifest in protocolManifests)
            {
                if (protocolManifest.ProtocolId != protocolId)
                {
                    continue;
                }
                // Holds either a file path or an assembly display name, and goes into the error
                // message so it shows what loading was tried.
                string assemblyLocation;
                //loading the assembly
                if (protocolManifest.AssemblyInfo.Path != null &&
                    protocolManifest.AssemblyInfo.Path.IsAbsoluteUri == true &&
                    protocolManifest.AssemblyInfo.Path.IsFile == true)
                {
                    //load protocol assembly by absolute file path
                    assemblyLocation = GetAssemblyPath(
                        protocolManifest.AssemblyInfo);

                    // GetAssemblyPath runs before this try, so its missing-file exception reaches
                    // the caller unwrapped.
                    try
                    {
                        protocol = Assembly.LoadFrom(assemblyLocation);
                    }
                    catch (Exception e)
                    {
                        string exMessage =
                            string.Format(
                                CultureInfo.InvariantCulture,
                                RuntimeFrameResources.FdtInteropExceptionProtocolAssemblyFailedToLoadFrom,
                                assemblyLocation);
                        throw new FdtInteropException(this, exMessage, e);
                    }

                }
                else
                {
                    //load protocol assembly from GAC
                    assemblyLocation = String.Format(
                        CultureInfo.InvariantCulture,
                        "{0}, Version={1}, Culture=neutral, PublicKeyToken={2}",
                        protocolManifest.AssemblyInfo.Name,
                        protocolManifest.AssemblyInfo.Version.ToString(4),
                        protocolManifest.AssemblyInfo.PublicKeyToken);
                    // The display name above uses Version.ToString(4), which throws
                    // ArgumentException outside this try when the version lacks build or revision
                    // parts, for example a version of 1.2.
                    try
                    {
                        protocol = Assembly.Load(assemblyLocation);
                    }
                    catch (Exception e)
                    {
                        string exMessage =
                            string.Format(
                                CultureInfo.InvariantCulture,
                                RuntimeFrameResources.FdtInteropExceptionProtocolAssemblyFailedToLoad,
                                assemblyLocation);
                        throw new FdtInteropException(this, exMessage, e);
                    }
                }
            }
			return protocol;
		}

		/// <summary>
		/// Gets the protocol specific attribute types.
		/// </summary>
		/// <param name="protocolAssembly">The protocol assembly.</param>
        /// <returns>The specified protocol specific attribute types.</returns>
		public ReadOnlyCollection<Type> GetProtocolSpecificAttributeTypes(
            Assembly protocolAssembly)
		{
		    List<Type> typesList = new List<Type>();
            // Attributes are read in this fixed order, so the list holds types grouped by
            // attribute kind, and a type named by two attributes appears twice. The outer catch
            // keeps whatever was gathered before a failure.
            try
			{
                GetTypesForAttribute(protocolAssembly, typeof(Fdt.Dtm.DeviceIdentInfoTypeAttribute), typesList);
                GetTypesForAttribute(protocolAssembly, typeof(Fdt.Frame.ConnectionTypeAttribute), typesList);
                GetTypesForAttribute(protocolAssembly, typeof(Fdt.Communication.CommunicationTypeAttribute), typesList);
                GetTypesForAttribute(protocolAssembly, typeof(Fdt.Dtm.Network.NetworkDataTypeAttribute), typesList);
                GetTypesForAttribute(protocolAssembly, typeof(Fdt.Dtm.Network.DeviceAddressTypeAttribute), typesList);
                GetTypesForAttribute(protocolAssembly, typeof(Fdt.Dtm.IO.IOSignalInfoTypeAttribute), typesList);
			}
			catch (Exception)
			{
				// ignore all exceptions
			}
		    return new ReadOnlyCollection<Type>(typesList);
		}

	    /// <summary>
	    /// Appends to the caller's list rather than returning a new one, so
	    /// GetProtocolSpecificAttributeTypes can merge all attribute kinds into one result.
	    /// </summary>
	    private void GetTypesForAttribute(
            Assembly protocolAssembly, Type attributeType, List<Type> typesList)
	    {
	        // The catches cover the errors that reflection and getter invocation can raise. Any of
	        // them ends this attribute kind early but keeps the types already added.
	        try
	        {
                // Determine whether protocol supports protocol specific data attributes.
	            object[] attributes = 
                    protocolAssembly.GetCustomAttributes(attributeType, false);
	            foreach (Attribute attribute in attributes)
	            {
	                // Reads the attribute's public properties; only names ending in "Type"
	                // (case-sensitive, such as "DataType") are taken as type references.
	                PropertyInfo[] propertyInfos = attribute.GetType().GetProperties();

	                foreach (PropertyInfo propertyInfo in propertyInfos)
	                {
	                    // Just check the Types entries in the dependency annotations
	                    if (propertyInfo.Name.EndsWith("Type"))
	                    {
	                        MethodInfo method = propertyInfo.GetGetMethod();
	                        object type = method.Invoke(attribute, null);
	                        // A property left null is skipped, so an attribute that names no type
	                        // adds nothing.
	                        if (type != null)
	                        {
	                            typesList.Add(type as Type);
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

	    /// <summary>
		/// Gets the assembly path.
		/// </summary>
		/// <param name="protocolAssemblyInfo">The protocol assembly info.</param>
		/// <returns>The assembly path.</returns>
		/// <exception cref="Fdt.Exceptions.FdtInvalidArgumentException">The deployment specifications are incorrect.</exception>
		/// <exception cref="Fdt.Exceptions.FdtException">Common failures that might occure.</exception>
		private string GetAssemblyPath(AssemblyInfo protocolAssemblyInfo)
		{
			string directory = protocolAssemblyInfo.Path.LocalPath;
			string fileName = protocolAssemblyInfo.Name;
			//Support for older file naming conventions
			string assemblyPath = Path.Combine(directory, fileName);
			// Example: Name "Vendor.Protocol" has extension ".Protocol", so the path becomes
			// "Vendor.Protocol.dll". "Proto.DLL" matches case-insensitively and is left as is.
			string ext = Path.GetExtension(assemblyPath);
			//if the assembly name does not end in .dll
			if (String.Compare(ext, ".dll", true, CultureInfo.InvariantCulture) != 0)
			{
				assemblyPath += ".dll";
			}
			// Existence is checked here so a missing file gets a resource message naming the full
			// path instead of a loader error.
			if (!File.Exists(assemblyPath))
			{
                string exMessage = String.Format(
                    CultureInfo.InvariantCulture,
                    RuntimeFrameResources.FdtInteropExceptionProtocolAssemblyDoesNotExist,
                    assemblyPath);

				throw new FdtInteropException(this, exMessage);
			}

			return assemblyPath;
		}

		#endregion

		#endregion
	}
}
