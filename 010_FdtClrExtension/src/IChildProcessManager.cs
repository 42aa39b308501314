namespace Fdt.ClrExtension {
  /// <summary>
  /// Keeps track of the child processes (surrogates) the frame application starts.
  /// </summary>
  public interface IChildProcessManager {
    /// <summary>
    /// Registers a started child process.
    /// </summary>
    /// <param name="childProcess">The child process.</param>
    void RegisterChildProcess(System.Diagnostics.Process childProcess);
  }
}
