namespace Fdt.ClrExtension.Exceptions {
  /// <summary>
  /// Represents an Exceptions that occurs inside a CLR extension.
  /// </summary>
  /// <remarks>This exception will be transported to the gateway and
  /// transformed into an FDT exception of appropriate type before being send back to the framework.
  /// </remarks>
  [System.Serializable]
  public class ClrExtensionException : Fdt.FdtException {
    /// <summary>
    /// Initializes a new instance of the <see cref="ClrExtensionException"/> class.
    /// </summary>
    public ClrExtensionException() : base() { }

    /// <summary>
    /// Initializes a new instance of the <see cref="T:ClrExtensionException"/> class.
    /// </summary>
    /// <param name="message">A message that describes the error.</param>
    public ClrExtensionException(string message)
      : base(message) {
    }

    /// <summary>
    /// Initializes a new instance of the <see cref="T:ClrExtensionException"/> class.
    /// </summary>
    /// <param name="message">A message that describes the error.</param>
    /// <param name="innerException">An underlying Exceptions that caused this Exceptions.</param>
    public ClrExtensionException(string message, System.Exception innerException)
      : base(message, innerException) {
    }

    /// <summary>
    /// Initializes a new instance of the <see cref="T:ClrExtensionException"/> class.
    /// </summary>
    /// <param name="info">The serialization info.</param>
    /// <param name="context">The streaming context for serialization.</param>
    protected ClrExtensionException(
      System.Runtime.Serialization.SerializationInfo info,
      System.Runtime.Serialization.StreamingContext context)
      : base(info, context) {
    }
  }
}
