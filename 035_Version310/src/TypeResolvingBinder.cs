/*
 * Maps the assembly and type names stored in serialized data to runtime types, on top of the
 * rule-based TrustedTypeBinder. ResolveType first checks a fixed table of known type names. For
 * assembly names with a certain prefix, it next looks for an already loaded assembly with the same
 * simple name. Otherwise it falls back to Type.GetType with an assembly-qualified name. Both
 * lookup tables are static, so all binder instances share them, and access to them is locked.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using MelmeNix.Runtime.BackwardCompatible;

internal sealed class TypeResolvingBinder : TrustedTypeBinder
{
  public TypeResolvingBinder(TypeBindingPolicy policy)
    : base(policy)
  {
    // Rules are registered with the base class for the assemblies that contain these framework and
    // runtime types, plus one rule built from resource strings.
    this.AddAssemblyRule(typeof (object).Assembly, true, false);
    this.AddAssemblyRule(typeof (System.Collections.Specialized.StringCollection).Assembly, true, false);
    this.AddAssemblyRule(typeof (System.Drawing.Point).Assembly, true, false);
    this.AddAssemblyRule(typeof (Fdt.FdtDatatype<>).Assembly, true, true);
    this.AddNamedRule(StringResources.GetString(732791359), StringResources.GetString(732791506), true);
    this.AddAssemblyRule(typeof (MelmeNix.Runtime.Persistence.Version310.TopologyNodeType).Assembly, true, true);
  }

  protected override Type ResolveType(string assemblyName, string typeName)
  {
    Type type;
    // Known names are checked first, so they resolve to these types whatever assembly name the
    // stream holds.
    if (TypeResolvingBinder.KnownTypes.TryGetKnownType(typeName, out type))
      return type;
    if (assemblyName.StartsWith(StringResources.GetString(732791497), StringComparison.OrdinalIgnoreCase))
    {
      // Matching uses the simple name only, so a loaded assembly with a different version still
      // matches.
      Assembly assembly = TypeResolvingBinder.AssemblyCache.FindAssembly(new AssemblyName(assemblyName));
      // Once an assembly is found, its GetType result is returned even if it is null; the
      // Type.GetType fallback is not tried.
      if (assembly != null)
        return assembly.GetType(typeName);
    }
    // The type name, a resource separator and the assembly name are joined into one qualified
    // name; this overload returns null rather than throwing when the type is not found.
    return Type.GetType(typeName + StringResources.GetString(732791549) + assemblyName);
  }

  private static class AssemblyCache
  {
    /// <summary>
    /// The cache is keyed by simple assembly name and stores only hits, so a name that was not
    /// found is searched for again on every call.
    /// </summary>
    private static readonly Dictionary<string, Assembly> cache = new Dictionary<string, Assembly>();
    private static readonly object syncRoot = new object();

    public static Assembly FindAssembly(AssemblyName name)
    {
      TypeResolvingBinder.AssemblyCache.AssemblyNameMatcher matcher = new TypeResolvingBinder.AssemblyCache.AssemblyNameMatcher();
      matcher.assemblyName = name;
      string key = matcher.assemblyName.Name;
      lock (TypeResolvingBinder.AssemblyCache.syncRoot)
      {
        Assembly fromCache;
        if (TypeResolvingBinder.AssemblyCache.cache.TryGetValue(key, out fromCache))
          return fromCache;
        // Assemblies are scanned in the order the AppDomain reports them, and the first one whose
        // simple name matches wins.
        Assembly assembly = Enumerable.FirstOrDefault<Assembly>(AppDomain.CurrentDomain.GetAssemblies(), new Func<Assembly, bool>(matcher.MatchesName));
        if (assembly != null)
          TypeResolvingBinder.AssemblyCache.cache[key] = assembly;
        return assembly;
      }
    }

    internal sealed class AssemblyNameMatcher
    {
      public AssemblyName assemblyName;

      internal bool MatchesName(Assembly assembly) => assembly.GetName().Name == this.assemblyName.Name;
    }
  }

  private static class KnownTypes
  {
    private static readonly Dictionary<string, Type> types;
    private static readonly object syncRoot;

    static KnownTypes()
    {
      TypeResolvingBinder.KnownTypes.syncRoot = new object();
      Dictionary<string, Type> dictionary = new Dictionary<string, Type>();
      dictionary[StringResources.GetString(732791694)] = typeof (MelmeNix.Runtime.Persistence.Version310.TopologyNodeType);
      dictionary[StringResources.GetString(732791373)] = typeof (MelmeNix.Runtime.BusAddress);
      dictionary[StringResources.GetString(732791318)] = typeof (MelmeNix.Runtime.FDTVersion);
      TypeResolvingBinder.KnownTypes.types = dictionary;
    }

    public static bool TryGetKnownType(string typeName, out Type type)
    {
      // The table is filled once in the static constructor and only read here.
      lock (TypeResolvingBinder.KnownTypes.syncRoot)
        return TypeResolvingBinder.KnownTypes.types.TryGetValue(typeName, out type);
    }
  }
}
