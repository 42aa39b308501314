namespace Fdt.ClrExtension {
  /// <summary>
  /// Represents the common arguments for building user controls.
  /// </summary>
  public interface IUiStatusFacade {
    /// <summary>
    /// Occurs when the online-state has changed.
    /// </summary>
    [System.Diagnostics.CodeAnalysis.SuppressMessage(
      "Microsoft.Design", 
      "CA1009:DeclareEventHandlersCorrectly",
      Justification="It is defined by the FDT specification.")]
    event Fdt.Dtm.OnlineStateChangedEventHandler OnlineStateChanged;

    /// <summary>
    /// Occurs when the communication-state has changed.
    /// </summary>
    [System.Diagnostics.CodeAnalysis.SuppressMessage(
      "Microsoft.Design", 
      "CA1009:DeclareEventHandlersCorrectly",
      Justification="It is defined by the FDT specification.")]
    event Fdt.Dtm.CommunicationInProgressChangedEventHandler CommunicationInProgressChanged;

    /// <summary>
    /// Occurs when the DTM-modification state has changed.
    /// </summary>
    [System.Diagnostics.CodeAnalysis.SuppressMessage(
      "Microsoft.Design", 
      "CA1009:DeclareEventHandlersCorrectly",
      Justification="It is defined by the FDT specification.")]
    event Fdt.Dtm.DataAccess.ModifiedInDtmChangedEventHandler ModifiedInDtmChanged;

    /// <summary>
    /// Occurs when the device-modification state has changed.
    /// </summary>
    [System.Diagnostics.CodeAnalysis.SuppressMessage(
      "Microsoft.Design", 
      "CA1009:DeclareEventHandlersCorrectly",
      Justification="It is defined by the FDT specification.")]
    event Fdt.Dtm.DataAccess.ModifiedInDeviceChangedEventHandler ModifiedInDeviceChanged;

    /// <summary>
    /// Occurs when the source of parameters has changed.
    /// </summary>
    [System.Diagnostics.CodeAnalysis.SuppressMessage(
      "Microsoft.Design", 
      "CA1009:DeclareEventHandlersCorrectly",
      Justification="It is defined by the FDT specification.")]
    [System.Diagnostics.CodeAnalysis.SuppressMessage(
      "Microsoft.Naming", 
      "CA1710:IdentifiersShouldHaveCorrectSuffix",
      Justification="It is defined by the FDT specification.")]
    event Fdt.Dtm.Ui.DataSourceChangedHandler DataSourceChanged;

    /// <summary>
    /// Occurs when the state of the ParametersSummary has changed.
    /// </summary>
    [System.Diagnostics.CodeAnalysis.SuppressMessage(
      "Microsoft.Design", 
      "CA1009:DeclareEventHandlersCorrectly",
      Justification="It is defined by the FDT specification.")]
    [System.Diagnostics.CodeAnalysis.SuppressMessage(
      "Microsoft.Naming", 
      "CA1710:IdentifiersShouldHaveCorrectSuffix",
      Justification="It is defined by the FDT specification.")]
    event Fdt.Dtm.Ui.ParametersSummaryStateChangedHandler ParametersSummaryStateChanged;

    /// <summary>
    /// Occurs when the service mode state has changed.
    /// </summary>
    [System.Diagnostics.CodeAnalysis.SuppressMessage(
      "Microsoft.Design", 
      "CA1009:DeclareEventHandlersCorrectly",
      Justification="It is defined by the FDT specification.")]
    [System.Diagnostics.CodeAnalysis.SuppressMessage(
      "Microsoft.Naming", 
      "CA1710:IdentifiersShouldHaveCorrectSuffix",
      Justification="It is defined by the FDT specification.")]
    event Fdt.Dtm.Ui.ServiceModeActiveChangedHandler ServiceModeActiveChanged;

    /// <summary>
    /// Occurs when the cached device status has changed.
    /// </summary>
    [System.Diagnostics.CodeAnalysis.SuppressMessage(
      "Microsoft.Design", 
      "CA1009:DeclareEventHandlersCorrectly",
      Justification="It is defined by the FDT specification.")]
    [System.Diagnostics.CodeAnalysis.SuppressMessage(
      "Microsoft.Naming", 
      "CA1710:IdentifiersShouldHaveCorrectSuffix",
      Justification="It is defined by the FDT specification.")]
    event Fdt.Dtm.DeviceStatusChangedEventHandler DeviceStatusChanged;

    /// <summary>
    /// Gets a value indicating whether communication is allowed.
    /// </summary>
    bool IsCommunicationAllowed { get; }

    /// <summary>
    /// Gets the current online state.
    /// </summary>
    Fdt.Dtm.OnlineState OnlineState { get; }

    /// <summary>
    /// Gets a value indicating whether communication is currently in progress.
    /// </summary>
    bool CommunicationInProgress { get; }

    /// <summary>
    /// Gets the current source of parameters.
    /// </summary>
    Fdt.Dtm.Ui.DataSource DataSource { get; }

    /// <summary>
    /// Gets the modifications of parameters on the DTM.
    /// </summary>
    Fdt.Dtm.DataAccess.ModificationInDtm ModifiedInDtm { get; }

    /// <summary>
    /// Gets the modifications of parameters on the device.
    /// </summary>
    System.Nullable<Fdt.Dtm.DataAccess.ModificationInDevice> ModifiedInDevice { get; }

    /// <summary>
    /// Gets the state of the ParametersSummary.
    /// </summary>
    Fdt.Dtm.Ui.ParametersSummaryState ParameterSummaryState { get; }

    /// <summary>
    /// Gets a value indicating whether the service mode is active.
    /// </summary>
    bool ServiceModeIsActive { get; }

    /// <summary>
    /// Gets the service mode descriptor of the DTM GUI.
    /// </summary>
    string ServiceModeDescriptor { get; }

    /// <summary>
    /// Gets a value indicating whether this instance supports online operation.
    /// </summary>
    bool SupportsOnlineOperation { get; }

    /// <summary>
    /// Gets the cached device status.
    /// </summary>
    Fdt.Dtm.DeviceStatus CachedDeviceStatus { get; }

    /// <summary>
    /// Starts a new operation to read the device status from the device.
    /// </summary>
    /// <param name="progress">The progress callback.</param>
    /// <param name="callback">The async callback.</param>
    /// <param name="asyncState">State of the async.</param>
    /// <returns>
    /// The resulting async result object.
    /// </returns>
    System.IAsyncResult BeginReadDeviceStatus(
      Fdt.ProgressCallback progress, 
      System.AsyncCallback callback, 
      object asyncState);

    /// <summary>
    /// Finishes an operation to read the device status from the device.
    /// </summary>
    /// <param name="asyncResult">An async result object created by a previous call to the corresponding BeginXxx method.</param>
    /// <returns>
    /// The data resulting from the operation.
    /// </returns>
    Fdt.Dtm.DeviceStatus EndReadDeviceStatus(System.IAsyncResult asyncResult);
  }
}
