/*
 * Wraps a Type with two flags that are set once in the constructor and say whether the type is
 * supported locally and remotely; both flags default to true.
 */
using System;
using SOLRIREL.UpdateManager.Classes.General;

namespace SOLRIREL.UpdateManager.Classes.Data
{
  #region class clsSupportedType
  /// <summary>
  /// Supported class type.
  /// </summary>
  public class clsSupportedType
  {
    public readonly Type Type;
    public readonly bool LocalSupported;
    public readonly bool RemoteSupported;

    /// <summary>
    /// The remote flag comes before the local one, so positional callers must pass them in that
    /// order.
    /// </summary>
    public clsSupportedType(Type type, bool remotesupported = true, bool localsupported = true)
    {
      this.Type = type;
      this.LocalSupported = localsupported;
      this.RemoteSupported = remotesupported;
    }
  }
  #endregion
}
