using System.Reflection;
using System.Runtime.Serialization;

/// <summary>
/// The state of the binder rules (the declarations are not part of the sources). The token a rule is set up with
/// is the key the base class compares type assemblies against.
/// </summary>
internal abstract partial class TrustedTypeBinder : SerializationBinder
{
    private sealed partial class AssemblyNameBinder
    {
        private readonly AssemblyName assemblyName;

        private readonly bool compareByName;

        private byte[] publicKeyToken
        {
            get { return this.publicKey; }
            set { this.publicKey = value; }
        }
    }

    private sealed partial class SimpleNameBinder
    {
        private readonly string simpleName;

        private byte[] publicKeyToken
        {
            get { return this.publicKey; }
            set { this.publicKey = value; }
        }
    }
}
