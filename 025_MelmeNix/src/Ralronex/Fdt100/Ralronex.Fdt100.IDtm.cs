using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

#pragma warning disable

namespace Ralronex.Fdt100
{
	/// <summary>
	/// Interface to anonymous DTM object.
	/// </summary>
	/// <remarks>
	/// Implemented by a DTM.
	/// </remarks>
	[global::System.Runtime.InteropServices.ComImport]
	[global::System.Runtime.InteropServices.Guid("036D1481-387B-11D4-86E1-00E0987270B9")]
	public interface IDtm
	{
		/// <summary>
		/// Access to the FDT system's features.
		/// </summary>
		/// <param name="systemTag">
		/// System tag of the DTM instance.
		/// </param>
		/// <param name="container">
		/// Contains the interface facade to the FDT system's features.
		/// </param>
		/// <returns>
		/// <see langword="true"></see> if the call succeeded, otherwise <see langword="false"></see>.
		/// </returns>
		[MethodImpl(MethodImplOptions.InternalCall)][DispId(1)]
		bool Environment([In][MarshalAs(UnmanagedType.BStr)] string systemTag, [In][MarshalAs(UnmanagedType.Interface)] IFdtContainer container);
		/// <summary>
		/// Initializes a new Device DTM instance.
		/// </summary>
		/// <param name="deviceType">
		/// The device type the DTM instance is initialized for.
		/// </param>
		/// <returns>
		/// The method returns <see langword="true"></see> if the instance was successfully initialized, otherwise
		/// <see langword="false"></see>.
		/// </returns>
		[MethodImpl(MethodImplOptions.InternalCall)][DispId(2)]
		bool InitNew([In][MarshalAs(UnmanagedType.BStr)] string deviceType);
		/// <summary>
		/// Configures the DTM instance for the given user.
		/// </summary>
		/// <param name="userInfo">
		/// <b>XML document</b> that contains the representation of user settings, such as user rights, user name.
		/// </param>
		/// <returns>
		/// The method returns <see langword="true"></see> if the settings were successfully initialized, otherwise
		/// <see langword="false"></see>.
		/// </returns>
		[MethodImpl(MethodImplOptions.InternalCall)][DispId(3)]
		bool Config([In][MarshalAs(UnmanagedType.BStr)] string userInfo);
		/// <summary>
		/// Provides access to communication services of an FDT system.
		/// </summary>
		/// <param name="communication">
		/// Contains the referenced communication service to be accessed.
		/// </param>
		/// <returns>
		/// The method returns <see langword="true"></see> if the <paramref name="communication">communication</paramref>
		/// service successfully was assigned, otherwise <see langword="false"></see>.
		/// </returns>
		[MethodImpl(MethodImplOptions.InternalCall)][DispId(4)]
		bool SetCommunication([In][MarshalAs(UnmanagedType.Interface)] IFdtCommunication communication);
		/// <summary>
		/// Called to prepare the DTM instance for being released.
		/// </summary>
		/// <returns>The method returns <see langword="true"></see> if the call succeeded.</returns>
		[MethodImpl(MethodImplOptions.InternalCall)][DispId(5)]
		bool PrepareToRelease();
		/// <summary>
		/// Called to prepare the DTM for the release of its communication service.
		/// </summary>
		/// <returns>The method returns <see langword="true"></see> if the call succeeded.</returns>
		[MethodImpl(MethodImplOptions.InternalCall)][DispId(6)]
		bool PrepareToReleaseCommunication();
		/// <summary>
		/// Called to terminate the communication between the DTM and the FDT system.
		/// </summary>
		/// <returns>
		/// The method returns <see langword="true"></see> if the communication was released, otherwise returns
		/// <see langword="false"></see>.
		/// </returns>
		[MethodImpl(MethodImplOptions.InternalCall)][DispId(7)]
		bool ReleaseCommunication();
		/// <summary>
		/// Called to prepare the DTM instance for being deleted.
		/// </summary>
		/// <returns>
		/// The method returns <see langword="true"></see> if the instance can be deleted, otherwise returns
		/// <see langword="false"></see>.
		/// </returns>
		[MethodImpl(MethodImplOptions.InternalCall)][DispId(8)]
		bool PrepareToDelete();
		/// <summary>
		/// Sets the language of the DTM.
		/// </summary>
		/// <param name="languageId">The language identifier.</param>
		/// <returns>
		/// The method returns <see langword="true"></see> if the language was set, otherwise <see langword="false"></see>.
		/// </returns>
		[MethodImpl(MethodImplOptions.InternalCall)][DispId(9)]
		bool SetLanguage([In] int languageId);
		/// <summary>
		/// Queries the functions supported by the DTM.
		/// </summary>
		/// <param name="operationState">
		/// The operation state the functions are queried for.
		/// </param>
		/// <returns>
		/// Returns list of functions supported by <see cref="IDtm">IDtm</see> instance.
		/// </returns>
		[MethodImpl(MethodImplOptions.InternalCall)][DispId(10)][return: MarshalAs(UnmanagedType.BStr)]
		string GetFunctions([In][MarshalAs(UnmanagedType.BStr)] string operationState);
		/// <summary>
		/// Indicates a request to invoke a specified function.
		/// </summary>
		/// <param name="invokeId">
		/// Identifies a uniquely generated Invocation Id. It must be supplied by the caller.
		/// </param>
		/// <param name="functionCall">
		/// Content of a valid function call to be passed to the DTM.
		/// </param>
		/// <returns>
		/// The method returns <see langword="true"></see> if the request was accepted, otherwise <see langword="false"></see>.
		/// </returns>
		[MethodImpl(MethodImplOptions.InternalCall)][DispId(11)]
		bool InvokeFunctionRequest([In][MarshalAs(UnmanagedType.BStr)] string invokeId, [In][MarshalAs(UnmanagedType.BStr)] string functionCall);
		/// <summary>
		/// Enables or disables the private dialogs of the DTM.
		/// </summary>
		/// <param name="enabled">
		/// Identifies whether the private dialogs should be enabled or disabled.
		/// </param>
		/// <returns>
		/// The method returns <see langword="true"></see> if the call succeeded, otherwise <see langword="false"></see>.
		/// </returns>
		[MethodImpl(MethodImplOptions.InternalCall)][DispId(12)]
		bool PrivateDialogEnabled([In] bool enabled);
	}
}

#pragma warning restore
