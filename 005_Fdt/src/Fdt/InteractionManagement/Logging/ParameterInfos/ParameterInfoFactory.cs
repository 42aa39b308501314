namespace Fdt.InteractionManagement.Logging.ParameterInfos
{
    using System;
    using System.IO;

    using Fdt.InteractionManagement.Interactors;
    using Fdt.InteractionManagement.Logging.ParameterInfos.Enums;

    /// <summary>
    /// A factory for creating parameter infos.
    /// </summary>
    public static class ParameterInfoFactory
    {
        /// <summary>
        /// Creates a parameter info.
        /// </summary>
        /// <param name="parameter">The parameter used for creating a parameter info.</param>
        /// <returns>A created parameter info.</returns>
        public static IParameterInfo Create(object parameter)
        {
            // Stays null when the parameter is null, so the final coalesce maps a null argument to
            // the shared NullParameterInfo instead of returning null.
            ParameterInfoBase parameterInfo = null;
            if (parameter != null)
            {
                var parameterType = parameter.GetType();
                // Interactors are tested first, so an interactor is logged by its id and wrapped
                // type and is never serialized as data, even if it would also match a later
                // branch.
                if (typeof(InteractorBase).IsAssignableFrom(parameterType))
                {
                    // parameter is a interactor
                    parameterInfo = new InteractorParameterInfo((InteractorBase)parameter);
                }
                else if (IsFdtDataType(parameterType))
                {
                    // parameter is a fdt object
                    parameterInfo = new FdtDatatypeParameterInfo(parameter);
                }
                else
                {
                    // the last chance, that the parameter may be a base type
                    parameterInfo = new BaseTypeParameterInfo(parameter);
                }
            }

            // Callers never receive null; a null argument yields the single shared
            // NullParameterInfo instance.
            return parameterInfo ?? NullParameterInfo.Value;
        }

        /// <summary>
        /// Creates a parameter info from a stream that contains serialized data.
        /// </summary>
        /// <param name="stream">A stream that contains serialized data from a parameter info object.</param>
        /// <returns>The parameter info object.</returns>
        public static IParameterInfo CreateParameterInfoFromStream(Stream stream)
        {
            if (stream == null)
            {
                throw new ArgumentNullException("stream");
            }

            ParameterInfoBase parameterInfo = null;

            // read the prolog
            BinaryReader reader = new BinaryReader(stream);

            // The prolog order is type, then version, then a 32-bit length; it must match what
            // ParameterInfoBase writes, or every later read is misaligned.
            ParameterInfoType type = ParameterInfoBase.ReadParameterInfoType(reader);
            ParameterInfoVersion version = ParameterInfoBase.ReadVersionInfo(reader);
            // Only Version1 is accepted; any other version is rejected before its payload is read.
            if (version != ParameterInfoVersion.Version1)
            {
                string message = InteractionManagerResource.InvalidDataExceptionDataInMemoryStreamHasIncompatibleFormat;
                throw new InvalidDataException(message);
            }

            // read the rest of the stream
            int remainingLength = reader.ReadInt32();
            // A zero length is valid only for a null info; a zero length with any other type falls
            // through and is reported as unknown data.
            if (remainingLength == 0 && type == ParameterInfoType.NullParameterInfo)
            {
                // a null parameter info object
                parameterInfo = NullParameterInfo.Value;
            }
            else if (remainingLength > 0)
            {
                // ReadBytes may return fewer bytes than requested when the stream ends early; the
                // shorter array is passed on to the constructor unchanged.
                byte[] data = reader.ReadBytes(remainingLength);

                if (type == ParameterInfoType.BaseTypeParameterInfo)
                {
                    parameterInfo = new BaseTypeParameterInfo(data, version);
                }
                else if (type == ParameterInfoType.FdtDatatypeParameterInfo)
                {
                    parameterInfo = new FdtDatatypeParameterInfo(data, version);
                }
                else if (type == ParameterInfoType.InteractorParameterInfo)
                {
                    parameterInfo = new InteractorParameterInfo(data, version);
                }
            }

            // Reached for an unrecognised type value, for a negative length, or for a zero length
            // on a type other than null.
            if (parameterInfo == null)
            {
                string message = InteractionManagerResource.InvalidDataExceptionMemoryStreamContainsUnknownParameterInfo;
                throw new InvalidDataException(message);
            }

            return parameterInfo;
        }

        /// <summary>
        /// Creates a null parameter info object.
        /// </summary>
        /// <returns>A null paramter info object.</returns>
        public static IParameterInfo CreateNull()
        {
            return NullParameterInfo.Value;
        }

        /// <summary>
        /// Determines whether the specified type is a fdt data type.
        /// </summary>
        /// <param name="type">The type.</param>
        /// <returns>A flag, indicating whether the specified type is a fdt data type.</returns>
        private static bool IsFdtDataType(Type type)
        {
            // The open generic definition is compared, so FdtDatatype<int> and FdtDatatype<string>
            // both match.
            Type genericFdtDatatypeDefinition = typeof(FdtDatatype<>).GetGenericTypeDefinition();

            Type currentType = type;
            // Walks the base-class chain, so a class derived from a closed FdtDatatype<T> also
            // counts; interfaces are not inspected.
            while (currentType != null && currentType != typeof(object))
            {
                if (currentType.IsGenericType)
                {
                    Type currentGenericTypeDefinition = currentType.GetGenericTypeDefinition();
                    if (currentGenericTypeDefinition == genericFdtDatatypeDefinition)
                    {
                        return true;
                    }
                }

                currentType = currentType.BaseType;
            }

            return false;
        }
    }
}
