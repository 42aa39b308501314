/*
 * A SerializationBinder that binds only types from assemblies matching a registered rule and hands
 * the final lookup to the subclass's ResolveType. BindToType takes the first matching rule,
 * replaces the assembly name with that rule's TargetName and, for a rule whose IsTrusted is false,
 * loads the assembly reflection-only to inspect the type before binding. Subclasses register rules
 * with AddAssemblyRule and AddNamedRule; each rule receives the policy given to the constructor,
 * and registration order decides which rule wins.
 */
using Fdt.Dtm;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Runtime.Serialization;
using System.Security;
using MelmeNix.Runtime.BackwardCompatible;
using MelmeNix.Runtime.Persistence.Version310;

internal abstract partial class TrustedTypeBinder : SerializationBinder
{
  #region Fields, Properties, Indexers

  private readonly TypeBindingPolicy policy;
  private readonly List<AssemblyRule> rules;
  #endregion

  protected TrustedTypeBinder(TypeBindingPolicy policy)
    : base()
  {
    this.policy = policy ?? throw new ArgumentNullException("policy");
    this.rules = new List<AssemblyRule>();
  }

  #region Members

  protected abstract Type ResolveType(string assemblyName, string typeName);
  #endregion

  protected void AddAssemblyRule(Assembly assembly, bool isPristine, bool isPatched)
  {
    this.rules.Add(new AssemblyNameBinder(assembly.GetName(), isPristine, isPatched, this.policy));
  }

  protected void AddNamedRule(string name, string token, bool isPatched)
  {
    this.rules.Add(new SimpleNameBinder(name, token, isPatched, this.policy));
  }
  
  public sealed override Type BindToType(string assemblyName, string typeName)
  {
    var name = assemblyName;

    // Rules are tried in registration order and the first match wins; a name no rule matches
    // aborts the binding with InvalidOperationException.
    var pristine = this.rules.FirstOrDefault(p => p.MatchesAssemblyName(name));
    if (pristine == null)
    {
      throw new InvalidOperationException(Resources.HartCdtmProfileUnsupported);
    }

    // Assembly-Information Binding basierend auf Typ und Version
    name = pristine.MapToName();

    // Bei nicht vertrauenswürdigen Assemblies den Deserialisierungs-Konstruktor prüfen
    if (!pristine.IsTrusted())
    {
      bool hasInsecureReflectionBinding;

      try
      {
        AppDomain.CurrentDomain.ReflectionOnlyAssemblyResolve += ResolveReflectionOnlyAssembly;
        // ApplyPolicy applies the AppDomain's binding policy to the mapped name before the
        // reflection-only load, and the resolve handler lets dependencies load only if they match
        // a rule.
        name = AppDomain.CurrentDomain.ApplyPolicy(name);

        var detectable = Assembly.ReflectionOnlyLoad(name);
        var deserializeable = detectable.GetType(typeName);

        if (deserializeable.IsClass)
        {
          // Only a class with a deserialization constructor taking SerializationInfo and
          // StreamingContext, of any visibility, is inspected; SecurityCriticalAttribute on that
          // constructor makes the binding fail.
          var ctorInfo = deserializeable.GetConstructor(
            BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance,
            null,
            CallingConventions.Any,
            new[] { typeof(SerializationInfo), typeof(StreamingContext) },
            null);
          if (ctorInfo != null)
          {
            hasInsecureReflectionBinding =
              CustomAttributeData
                .GetCustomAttributes(ctorInfo)
                .Any(cad => cad.Constructor.DeclaringType == typeof(SecurityCriticalAttribute));
          }
          else
          {
            hasInsecureReflectionBinding = false;
          }
        }
        else
        {
          hasInsecureReflectionBinding = false;
        }
      }
      finally
      {
        // Removing the handler in finally keeps it from staying attached to the AppDomain after
        // this call, even when loading or inspection throws.
        AppDomain.CurrentDomain.ReflectionOnlyAssemblyResolve -= ResolveReflectionOnlyAssembly;
      }
      
      if (hasInsecureReflectionBinding)
      {
        throw new InvalidOperationException(Resources.DeserializationBindingFailure_SupplyProperBinder);
      }
    }
    
    return this.ResolveType(name, typeName);
  }
  
  /// <summary>
  /// Solange die Assemblies im aktuellen Context <see cref="System.AppDomain.CurrentDomain" /> nicht gefunden werden,
  /// wird darauf reagiert und diese aus dem Filesystem geladen.
  /// </summary>
  private Assembly ResolveReflectionOnlyAssembly(object sender, ResolveEventArgs args)
  {
    if (!this.rules.Any(p => p.MatchesAssemblyName(args.Name)))
    {
      throw new InvalidOperationException(Resources.HartCdtmProfileUnsupported);
    }

    // Dependencies are loaded by the exact requested name, and any that match no rule abort the
    // reflection-only load.
    return Assembly.ReflectionOnlyLoad(args.Name);
  }

  #region Inheritance members for various patched container instances

  private abstract class AssemblyRule
  {
    /// <summary>
    /// Left null unless a subclass sets it, in which case PublicKeyMatches reports no match.
    /// </summary>
    protected byte[] publicKey;

    private readonly bool trusted;

    private readonly TypeBindingPolicy bindingPolicy;

    public abstract string TargetName { get; }

    public string MapToName()
    {
      return this.TargetName;
    }

    protected abstract bool MatchesAssembly(AssemblyName assemblyName);

    protected AssemblyRule(bool trusted, TypeBindingPolicy policy)
    {
      this.trusted = trusted;
      this.bindingPolicy = policy;
    }

    public bool IsTrusted()
    {
      return this.trusted;
    }

    protected TypeBindingPolicy GetBindingPolicy()
    {
      return this.bindingPolicy;
    }

    /// <summary>
    /// Prüft, ob der <paramref name="key"/> zu der zugeordneten Assembly passt.
    /// </summary>
    /// <param name="key">Vollständiger Assembly-Name.</param>
    public bool MatchesAssemblyName(string key)
    {
      // The key is parsed into an AssemblyName so each rule's MatchesAssembly can compare its
      // parts.
      var assemblyName = new AssemblyName(key);
      return this.MatchesAssembly(assemblyName);
    }

    protected bool PublicKeyMatches(byte[] publicKeyToken)
    {
      if (publicKeyToken == null)
      {
        throw new ArgumentNullException("publicKeyToken");
      }

      if (this.publicKey == null)
      {
        return false;
      }
      // Differing lengths fail at once; equal lengths are compared byte by byte, so a token only
      // matches an identical array.
      if (this.publicKey.Length != publicKeyToken.Length)
      {
        return false;
      }
      return this.publicKey.SequenceEqual(publicKeyToken);
    }
  }
  #endregion
}
