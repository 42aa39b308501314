using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Reflection;

namespace Fdt.ClrExtension.Common.Messages
{
  /// <summary>
  /// Generic helper class for dynamically creating types from strings representing the assembly qualified name.
  /// </summary>
  internal class TypeProvider
  {
    private readonly List<TypeProvider> _genericTypes;

    /// <summary>
    /// Initializes a new instance of the <see cref="TypeProvider"/> class.
    /// </summary>
    /// <param name="assemblyQualifiedName">The assembly qualified name.</param>
    /// <param name="fullName">Full name of the type.</param>
    /// <param name="assemblyName">Name of the assembly.</param>
    /// <param name="genericTypes">The generic types.</param>
    private TypeProvider(string assemblyQualifiedName, string fullName, string assemblyName, IEnumerable<TypeProvider> genericTypes)
    {
      this.AssemblyQualifiedName = assemblyQualifiedName;
      this.FullName = fullName;
      this.AssemblyName = assemblyName;
      _genericTypes = new List<TypeProvider>(genericTypes);
    }

    /// <summary>
    /// Initializes a new instance of the <see cref="TypeProvider"/> class.
    /// </summary>
    /// <param name="assemblyQualifiedName">The assembly qualified name.</param>
    /// <param name="fullName">Full name of the type.</param>
    /// <param name="assemblyName">Name of the assembly.</param>
    private TypeProvider(string assemblyQualifiedName, string fullName, string assemblyName)
    {
      this.AssemblyQualifiedName = assemblyQualifiedName;
      this.FullName = fullName;
      this.AssemblyName = assemblyName;
      _genericTypes = null;
    }

    /// <summary>
    /// Gets the assembly qualified name.
    /// </summary>
    /// <value>The assembly qualified name.</value>
    public string AssemblyQualifiedName { get; private set; }
    
    /// <summary>
    /// Gets the full name.
    /// </summary>
    /// <value>The full name.</value>
    public string FullName { get; private set; }
    
    /// <summary>
    /// Gets or sets the name of the assembly.
    /// </summary>
    /// <value>The name of the assembly.</value>
    public string AssemblyName { get; set; }

    /// <summary>
    /// Parses the assembly qualified name and returns <see cref="TypeProvider"/> instance.
    /// </summary>
    /// <param name="assemblyQualifiedName">The assembly qualified type.</param>
    /// <returns>A <see cref="TypeProvider"/> instance</returns>
    public static TypeProvider ParseAssemblyQualifiedName(string assemblyQualifiedName)
    {
      int genericParametersCountIndicatorStart = assemblyQualifiedName.IndexOf('`');
      if (genericParametersCountIndicatorStart < 0)
      {
        return ParseNonGenericType(assemblyQualifiedName);
      }

      int genericParameterListStart = assemblyQualifiedName.IndexOf('[');
      int genericParameterListEnd = assemblyQualifiedName.LastIndexOf(']');

      if (genericParameterListStart < 0 || genericParameterListEnd < 0 || genericParameterListEnd <= genericParameterListStart)
      {
        throw new ArgumentException("The provided name is invalid and cannot be parsed.", "assemblyQualifiedName");
      }

      string genericParametersCountStr = ExtractSubstring(assemblyQualifiedName, genericParametersCountIndicatorStart + 1, genericParameterListStart - 1);
      int genericParametersCount;
      if (!int.TryParse(genericParametersCountStr, NumberStyles.Integer, CultureInfo.InvariantCulture, out genericParametersCount))
      {
        throw new ArgumentException("The provided name is invalid and cannot be parsed.", "assemblyQualifiedName");
      }

      List<string> genericParameters = new List<string>();
      string genericParameterList = ExtractSubstring(assemblyQualifiedName, genericParameterListStart + 1, genericParameterListEnd - 1);

      string genericParameterName = string.Empty;
      int counter = 0;
      for (int i = 0; i < genericParameterList.Length; ++i)
      {
        if (genericParameterList[i] == ']')
        {
          counter--;
          if (counter == 0)
          {
            genericParameters.Add(genericParameterName);
            genericParameterName= string.Empty;
          }
        }

        if (counter > 0)
        {
          genericParameterName+= genericParameterList[i];
        }

        if (genericParameterList[i] == '[')
        {
          counter++;
        }
      }

      if (counter != 0 || genericParameterName.Length > 0 || genericParameters.Count != genericParametersCount)
      {
        throw new ArgumentException("The provided name is invalid and cannot be parsed.", "assemblyQualifiedName");
      }

      List<TypeProvider> genericTypes = new List<TypeProvider>();
      foreach (string s in genericParameters)
      {
        genericTypes.Add(ParseAssemblyQualifiedName(s));
      }

      int indexOfAssemblyName = assemblyQualifiedName.IndexOf(',', genericParameterListEnd);
      if (indexOfAssemblyName < 0)
      {
        throw new ArgumentException("The provided name is invalid and cannot be parsed.", "assemblyQualifiedName");
      }

      string assemblyName = assemblyQualifiedName.Substring(indexOfAssemblyName + 1).Trim();
      string fullName = ExtractSubstring(assemblyQualifiedName, 0, genericParameterListStart - 1);

      return new TypeProvider(assemblyQualifiedName, fullName, assemblyName, genericTypes);
    }

    /// <summary>
    /// Creates the type.
    /// </summary>
    /// <returns>The created type.</returns>
    public Type CreateType()
    {
      AssemblyName assemblyName = new AssemblyName(this.AssemblyName);
      var assemblies = AppDomain.CurrentDomain.GetAssemblies();

      var assembliesWithSameName = new List<Assembly>(assemblies.Where(it => it.GetName().Name == assemblyName.Name));
      Assembly assembly;
      if (assembliesWithSameName.Count == 0)
      {
        assembly = null;
      }
      else if (assembliesWithSameName.Count == 1)
      {
        assembly = assembliesWithSameName[0];
      }
      else
      {
        assembly = assembliesWithSameName.FirstOrDefault(it => it.GetName().Version == assemblyName.Version);
      }

      if (assembly == null)
      {
        return null;
      }

      Type realType = assembly.GetType(this.FullName, false);
      if (realType == null)
      {
        return null;
      }

      if (_genericTypes == null)
      {
        return realType;
      }

      List<Type> genericTypes = new List<Type>();
      foreach (var typeProvider in _genericTypes)
      {
        Type t = typeProvider.CreateType();
        if (t == null)
        {
          return null;
        }

        genericTypes.Add(t);
      }

      Type result = realType.MakeGenericType(genericTypes.ToArray());
      return result;
    }

    private static TypeProvider ParseNonGenericType(string assemblyQualifiedName)
    {
      int indexOfAssemblyName = assemblyQualifiedName.IndexOf(',');

      string assemblyName = assemblyQualifiedName.Substring(indexOfAssemblyName + 1).Trim();
      string fullName = assemblyQualifiedName.Substring(0, indexOfAssemblyName).Trim();

      return new TypeProvider(assemblyQualifiedName, fullName, assemblyName);
    }

    // extracts a substring in (startIndex, endIndex) range.
    private static string ExtractSubstring(string original, int startIndex, int endIndex)
    {
      return original.Substring(startIndex, endIndex - startIndex + 1);
    }

    public override string ToString()
    {
      return this.AssemblyQualifiedName;
    }
  }
}
