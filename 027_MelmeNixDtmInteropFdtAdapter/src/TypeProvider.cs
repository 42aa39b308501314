using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Reflection;
using MelmeNix.Runtime.Utilities;

namespace MelmeNix.DtmInterop.FdtAdapter
{
    /// <summary>
    /// Represents a type reference of the form "GENERIC-TYPE[[TYPEREF],[TYPEREF] ...],ASSEMBLY-IDENTITY"
    /// such as would be used when creating a new type instance.
    /// </summary>
    internal class TypeProvider
    {
        private readonly List<TypeProvider> _typeParameters;

        private string _assemblyQualifiedName;

        private string _fullName;

        /// <summary>
        /// Creates a new type reference.
        /// </summary>
        /// <param name="assemblyQualifiedName">The assembly qualified type name.</param>
        /// <param name="fullName">The namespace-qualified type name portion.</param>
        /// <param name="assemblyName">The assembly name portion.</param>
        /// <param name="typeParameters">The list of type parameters, if any.</param>
        private TypeProvider(string assemblyQualifiedName, string fullName, string assemblyName, IEnumerable<TypeProvider> typeParameters)
        {
            SetAssemblyQualifiedName(assemblyQualifiedName);
            SetFullName(fullName);
            AssemblyName = assemblyName;
            _typeParameters = new List<TypeProvider>(typeParameters);
        }

        /// <summary>
        /// Creates a new type reference.
        /// </summary>
        /// <param name="assemblyQualifiedName">The assembly qualified type name.</param>
        /// <param name="fullName">The namespace-qualified type name portion.</param>
        /// <param name="assemblyName">The assembly name portion.</param>
        private TypeProvider(string assemblyQualifiedName, string fullName, string assemblyName)
        {
            SetAssemblyQualifiedName(assemblyQualifiedName);
            SetFullName(fullName);
            AssemblyName = assemblyName;
            _typeParameters = null;
        }

        /// <summary>
        /// The assembly qualified type name.
        /// </summary>
        public string AssemblyQualifiedName
        {
            get { return _assemblyQualifiedName; }
        }

        /// <summary>
        /// Sets the assembly qualified type name.
        /// </summary>
        /// <param name="value">The new value of the property.</param>
        private void SetAssemblyQualifiedName(string value)
        {
            _assemblyQualifiedName = value;
        }

        /// <summary>
        /// The namespace-qualified type name portion, not including the associated assembly identity.
        /// </summary>
        public string FullName
        {
            get { return _fullName; }
        }

        private void SetFullName(string value)
        {
            _fullName = value;
        }

        /// <summary>
        /// The associated assembly name.
        /// </summary>
        public string AssemblyName
        {
            get;
            set;
        }


        /// <summary>
        /// Parses a type reference from a string.
        /// </summary>
        /// <param name="assemblyQualifiedName">The string to parse.</param>
        /// <returns>The parsed type reference.</returns>
        /// <exception cref="ArgumentException">Thrown if the input is not properly formed.</exception>
        public static TypeProvider ParseAssemblyQualifiedName(string assemblyQualifiedName)
        {
            // A backtick marks a generic type and selects the bracket-parsing path.
            var genericIndicator = assemblyQualifiedName.IndexOf('`');
            if (genericIndicator < 0)
            {
                return ParseNonGeneric(assemblyQualifiedName);
            }
            else
            {
                // locate end of type-specification
                int firstTypeParameterPos = assemblyQualifiedName.IndexOf('[');
                int lastTypeParameterPos = assemblyQualifiedName.LastIndexOf(']');
                if (firstTypeParameterPos < 0 || lastTypeParameterPos < 0 || lastTypeParameterPos <= firstTypeParameterPos)
                {
                    throw new ArgumentException("Type specification not properly formed", "typeSpecification");
                }

                // parse number of type parameters
                int parameterCount;
                // The arity is the text between the backtick and the first '['; e.g.
                // "List`1[[...]]" gives 1.
                if (!int.TryParse(Substring(assemblyQualifiedName, genericIndicator + 1, firstTypeParameterPos - 1), NumberStyles.Integer, CultureInfo.InvariantCulture, out parameterCount))
                {
                    throw new ArgumentException("Type specification not properly formed", "typeSpecification");
                }

                // parse type parameters
                var typeArgumentQualifiedNames = new List<string>();
                var rawArguments = Substring(assemblyQualifiedName, firstTypeParameterPos + 1, lastTypeParameterPos - 1);
                var accumulator = string.Empty;
                int nesting = 0;
                // Collects each top-level "[...]" argument; characters are only accumulated while
                // inside a bracket, so the outer separators are dropped.
                for (int i = 0; i < rawArguments.Length; i++)
                {
                    if (rawArguments[i] == ']')
                    {
                        nesting--;
                        if (nesting == 0)
                        {
                            typeArgumentQualifiedNames.Add(accumulator);
                            accumulator = string.Empty;
                        }
                    }
                    if (nesting > 0)
                        accumulator += rawArguments[i].ToString();
                    if (rawArguments[i] == '[')
                    {
                        nesting++;
                    }
                }
                // Rejects unbalanced brackets, a trailing partial argument, or an argument count
                // that differs from the declared arity.
                if (nesting != 0 || accumulator.Length > 0 || typeArgumentQualifiedNames.Count != parameterCount)
                {
                    throw new ArgumentException("Type specification not properly formed", "typeSpecification");
                }

                var typeArgumentTypeReferences = new List<TypeProvider>();

                foreach (var typeArgumentQualifiedName in typeArgumentQualifiedNames)
                {
                    // Each argument is parsed recursively, so nested generics are supported.
                    var typeArgumentTypeReference = ParseAssemblyQualifiedName(typeArgumentQualifiedName);
                    typeArgumentTypeReferences.Add(typeArgumentTypeReference);
                }


                // The assembly name starts at the first comma after the last ']'.
                int firstAssemblyNameComma = assemblyQualifiedName.IndexOf(',', lastTypeParameterPos);
                if (firstAssemblyNameComma < 0)
                {
                    throw new ArgumentException("Type specification not properly formed", "typeSpecification");
                }

                string typeAssemblyName = assemblyQualifiedName.Substring(firstAssemblyNameComma + 1).Trim();

                // Keeps the backtick and arity in the full name, as required by Assembly.GetType
                // for generic definitions.
                var fullName = Substring(assemblyQualifiedName, 0, firstTypeParameterPos - 1);
                return new TypeProvider(assemblyQualifiedName, fullName, typeAssemblyName, typeArgumentTypeReferences);
            }
        }

        private static TypeProvider ParseNonGeneric(string typeSpecification)
        {
            // Expects a comma after the type name; without a comma the index is -1 and the whole
            // string becomes the assembly name while Substring(0, -1) throws.
            int firstComma = typeSpecification.IndexOf(',');
            string typeAssemblyName = typeSpecification.Substring(firstComma + 1).Trim();
            string typeFullName = typeSpecification.Substring(0, firstComma).Trim();

            return new TypeProvider(typeSpecification, typeFullName, typeAssemblyName);
        }

        /// <summary>
        /// End index is inclusive, unlike string.Substring's length argument.
        /// </summary>
        private static string Substring(string value, int startIndex, int endIndex)
        {
            return value.Substring(startIndex, endIndex - startIndex + 1);
        }

        /// <summary>
        /// Creates a type object from this type reference. 
        /// </summary>
        /// <returns>The type that corresponds to this type reference, or null if it could not be resolved.</returns>
        public Type CreateType()
        {
            var assemblyName = new AssemblyName(AssemblyName);
            // A version-exact match is tried before a version-neutral one.
            var assembly = VersionSensitiveAssemblyCache.TryGetAssembly(assemblyName) ?? VersionNeutralAssemblyCache.TryGetAssembly(assemblyName);
            var type = assembly?.GetType(FullName, false);

            if (type == null)
            {
                return null;
            }

            // Any argument that cannot be resolved makes the whole generic type unresolvable.
            if (_typeParameters != null)
            {
                List<Type> evaluatedParameters = new List<Type>();
                foreach (var param in _typeParameters)
                { 
                    var parameter = param.CreateType();
                    if(parameter == null)
                    {
                        return null;
                    }

                    evaluatedParameters.Add(parameter);
                }

                type = type.MakeGenericType(evaluatedParameters.ToArray());
            }

            return type;
        }

        public override string ToString()
        {
            return AssemblyQualifiedName;
        }
    }
}
