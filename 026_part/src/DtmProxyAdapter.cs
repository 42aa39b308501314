using System;
using System.Collections.Generic;
using System.Linq;

using MelmeNix.Runtime.Utilities.Fdt2;

using MelmeNix.Runtime;

/// <summary>
/// Proxy class for the FDT2 interface Dtm.Network.INetworkData
/// </summary>
internal sealed class DtmProxyAdapter : IDisposable, Fdt.Frame.IDtmProxy, Fdt.Dtm.Network.INetworkData
{
	private ChildDtmHost impl;


	/// <summary>
	/// Constructor of proxy
	/// </summary>
	/// <param name="impl">host of the child Dtm to access device data</param>
	public DtmProxyAdapter(ChildDtmHost impl)
	{
		this.impl = impl;
		this.SetEventHandlers(true);
	}


	/// <summary>
	/// Free events and other objects.
	/// </summary>
	public void Dispose()
	{
		// Dispose can be called repeatedly; after the first call impl is null and nothing more
		// happens.
		if (this.impl != null)
		{
			this.SetEventHandlers(false);
			// A null impl is the disposed marker that CheckObjectDisposal tests on every member.
			this.impl = null;
		}
	}


	/// <summary>
	/// Gets the system tag for the associated DTM.
	/// </summary>
	public Guid DtmSystemTag
	{
		get
		{
			this.CheckObjectDisposal();
			// The DTM id from the host serves as the system tag.
			return this.impl.GetDtmId();
		}
	}


	/// <summary>
	/// Gets the label for the associated DTM.
	/// </summary>
	public string DtmSystemGuiLabel
	{
		get
		{
			this.CheckObjectDisposal();
			// The DTM tag from the host serves as the GUI label.
			return this.impl.GetDtmTag();
		}
	}


	/// <summary>
	/// Gets the type descriptor for the associated DTM.
	/// </summary>
	public Fdt.Dtm.TypeInfo DtmType
	{
		get
		{
			this.CheckObjectDisposal();
			return this.impl.GetDeviceTypeInfo();
		}
	}


	/// <summary>
	/// Gets the instance data interface if proxy supports it.
	/// </summary>
	public Fdt.Dtm.DataAccess.IInstanceData InstanceData
	{
		get
		{
			this.CheckObjectDisposal();
			// Null tells the caller the interface is not offered; the same holds for the other
			// getters returning null.
			return null;
		}
	}


	/// <summary>
	/// Gets the device data interface if proxy supports it.
	/// </summary>
	public Fdt.Dtm.DataAccess.IDeviceData DeviceData
	{
		get
		{
			this.CheckObjectDisposal();
			return null;
		}
	}


	/// <summary>
	/// Gets the network data interface if proxy supports it.
	/// </summary>
	public Fdt.Dtm.Network.INetworkData NetworkData
	{
		get
		{
			this.CheckObjectDisposal();
			// This proxy implements INetworkData itself, so it hands out itself as the network
			// interface.
			return this;
		}
	}


	/// <summary>
	/// Gets the process data interface if proxy supports it.
	/// </summary>
	public Fdt.Dtm.IO.IProcessData ProcessData
	{
		get
		{
			this.CheckObjectDisposal();
			return this.impl.GetProcessData();
		}
	}


	/// <summary>
	/// Gets the hardware information interface if proxy supports it.
	/// </summary>
	public Fdt.Dtm.IHardwareInformation HardwareInformation
	{
		get
		{
			this.CheckObjectDisposal();
			return null;
		}
	}


	/// <summary>
	/// Gets the verification and comparison interface if proxy supports it.
	/// </summary>
	public Fdt.Dtm.IComparison Comparison
	{
		get
		{
			this.CheckObjectDisposal();
			return null;
		}
	}


	/// <summary>
	/// Gets the reporting interface if proxy supports it.
	/// </summary>
	public Fdt.Dtm.IReporting Reporting
	{
		get
		{
			this.CheckObjectDisposal();
			return null;
		}
	}


	/// <summary>
	/// Gets the ports interface of the root Dtm. Not supported!
	/// </summary>
	public Fdt.Dtm.Network.IPorts Ports
	{
		get
		{
			this.CheckObjectDisposal();
			// The disposal check still runs first, so a disposed proxy reports
			// ObjectDisposedException rather than NotImplementedException.
			throw new System.NotImplementedException();
		}
	}


	/// <summary>
	/// Gets the messaging interface if proxy supports it.
	/// </summary>
	public Fdt.Dtm.IDtmMessaging DtmMessaging
	{
		get
		{
			this.CheckObjectDisposal();
			return null;
		}
	}


	/// <summary>
	/// Instantiates a proxy object with a specified role. Not supported!
	/// </summary>
	/// <param name="roleItemId">The ROLE ID.</param>
	/// <returns> A new IDtmProxy object for access to the specified role of the Dtm.</returns>
	public Fdt.Frame.IDtmProxyRoleAccess GetDtmProxyRoleAccess(Guid roleItemId)
	{
		// This throws without a disposal check, so it fails the same way before and after Dispose.
		throw new System.NotImplementedException();
	}


	/// <summary>
	/// Gets the address information from the Dtm.
	/// </summary>
	/// <param name="deviceAddressItemId">System-wide unique ID from a Dtm (GUID).</param>
	/// <returns>communication address that this Dtm supports access to</returns>
	public Fdt.Dtm.Network.AddressInfo GetAddressInfo(Guid deviceAddressItemId)
	{
		this.CheckObjectDisposal();

		Fdt.Dtm.Network.AddressInfo addrInfo = this.impl.GetAddressInfo(deviceAddressItemId);

		CorrectIds(ref addrInfo);

		return addrInfo;
	}


	/// <summary>
	/// Sets the communication address that the FDT object supports access to.
	/// </summary>
	/// <param name="addressInfo">communication address that this Dtm supports access to</param>
	public void SetAddressInfo(Fdt.Dtm.Network.AddressInfo addressInfo)
	{
		this.CheckObjectDisposal();
		// The same correction runs before handing the address to the old driver, so a lone address
		// with Id 0 reaches it as Id 1 in both directions.
		CorrectIds(ref addressInfo);

		this.impl.SetAddressInfo(addressInfo);
	}


	/// <summary>
	/// Gets the network data from the device.
	/// </summary>
	/// <param name="networkDataItemId">System-wide unique ID from a Dtm (GUID).</param>
	/// <returns>network data info with requested network data that is either the complete network data or the first chunk.</returns>
	public Fdt.Dtm.Network.NetworkDataInfo GetNetworkDataInfo(Guid networkDataItemId)
	{
		this.CheckObjectDisposal();

		Fdt.Dtm.Network.NetworkDataInfo dataInfo = this.impl.GetNetworkDataInfo(networkDataItemId);

		// FDT1 implementation does not handle ids
		if ((dataInfo != null) && (dataInfo.NetworkDataItems != null))
		{
			// OfType drops null entries and entries of other types, so the single-item check
			// counts only real NetworkData items.
			List<Fdt.Dtm.Network.NetworkData> networkData = dataInfo.NetworkDataItems.OfType<Fdt.Dtm.Network.NetworkData>().ToList();

			// Only a lone item with Id 0 is renumbered to 1. Two or more items are returned
			// unchanged even if they all carry 0, because the ids cannot be told apart. The
			// assignment compiles on a list element only for a reference type, so the item inside
			// dataInfo itself is changed.
			if ((networkData.Count == 1) && (networkData[0].Id == 0))
			{
				networkData[0].Id = 1;
			}
		}
	
		return dataInfo;
	}


	/// <summary>
	/// Sets the network data on the device.
	/// </summary>
	/// <param name="networkData">network data or a data chunk</param>
	public void SetNetworkData(Fdt.Dtm.Network.NetworkData networkData)
	{
		this.CheckObjectDisposal();

		this.impl.SetNetworkData(networkData);
	}


	/// <summary>
	/// Gets / sets the list of communication protocols supported by the device.
	/// </summary>
	/// <returns>active communication protocols of the Dtm</returns>
	public Fdt.FdtList<Fdt.BusCategory> ActiveProtocols
	{
		get
		{
			this.CheckObjectDisposal();

			// The old driver's protocol collection is converted into the FDT2 bus category list on
			// every read.
			return this.impl.GetActiveProtocols().ToBusCategoryList();
		}
		set
		{
			this.CheckObjectDisposal();

			// The FDT2 list is converted back into the old driver's protocol collection before it
			// is stored.
			this.impl.SetActiveProtocols(value.ToBusProtocolCollection());
		}
	}


	/// <summary>
	/// Raised when the address information of the Dtm changed.
	/// </summary>
	public event Fdt.Dtm.Network.AddressInfoChangedEventHandler AddressInfoChanged;


	/// <summary>
	/// Raised when the network data information of the Dtm changed.
	/// </summary>
	public event Fdt.Dtm.Network.NetworkDataInfoChangedEventHandler NetworkDataInfoChanged;


	/// <summary>
	/// OnAddressInfoChanged is used internally.
	/// </summary>
	/// <param name="dtmId">id of the Dtm</param>
	/// <param name="deviceAddressItemId">id of the changed device address item</param>
	/// <param name="affectedDtmInstances">affected Dtm instances</param>
	void OnAddressInfoChanged(Guid dtmId, Guid deviceAddressItemId, Fdt.FdtList<Fdt.IdReference> affectedDtmInstances)
	{
		// The handler is copied to a local first, so an unsubscribe between the null check and the
		// call cannot turn the call into a null invocation.
		Fdt.Dtm.Network.AddressInfoChangedEventHandler localHandler = this.AddressInfoChanged;

		if (localHandler != null)
		{
			localHandler(dtmId, deviceAddressItemId, affectedDtmInstances);
		}
	}


	/// <summary>
	/// OnNetworkDataInfoChanged is used internally.
	/// </summary>
	/// <param name="dtmId">id of the Dtm</param>
	/// <param name="networkDataItemId">id of the changed network data item</param>
	/// <param name="affectedDtmInstances">affected Dtm instances</param>
	void OnNetworkDataInfoChanged(Guid dtmId, Guid networkDataItemId, Fdt.FdtList<Fdt.IdReference> affectedDtmInstances)
	{
		// The handler is copied to a local first, so an unsubscribe between the null check and the
		// call cannot turn the call into a null invocation.
		Fdt.Dtm.Network.NetworkDataInfoChangedEventHandler localHandler = this.NetworkDataInfoChanged;

		if (localHandler != null)
		{
			localHandler(dtmId, networkDataItemId, affectedDtmInstances);
		}
	}


	/// <summary>
	/// Connects interface implementations with this object.
	/// </summary>
	/// <param name="connect">true connect interface, false disconnect interface</param>
	private void SetEventHandlers(bool connect)
	{
		if (connect)
		{
			// The host reference taken here is balanced by the ReleaseReference in the disconnect
			// branch, which runs only once from Dispose.
			this.impl.AddReference();
			this.impl.AddAddressInfoChangedHandler(this.OnAddressInfoChanged);
			this.impl.AddNetworkDataInfoChangedHandler(this.OnNetworkDataInfoChanged);
		}
		else
		{
			// Handlers are removed before the reference is released, so the host never calls back
			// into this proxy after it is let go.
			this.impl.RemoveAddressInfoChangedHandler(this.OnAddressInfoChanged);
			this.impl.RemoveNetworkDataInfoChangedHandler(this.OnNetworkDataInfoChanged);
			this.impl.ReleaseReference();
		}
	}


	/// <summary>
	/// Checks the called object for disposal an throws exception if disposed.
	/// </summary>
	private void CheckObjectDisposal()
	{
		if (this.impl == null)
		{
			throw new ObjectDisposedException("Object is disposed.");
		}
	}


	// FDT2.0 started to index the ids (Device addresses, NetworkData items etc.) but a lot of implementations did not handle the id, like for instance the Fdt1.0.
	// To bring those together some correction of the id is necessary.

	private static void CorrectIds(ref Fdt.Dtm.Network.AddressInfo addressInfo)
	{
		// Only an address list of exactly one entry is corrected. An empty, null or multi-entry
		// list passes through untouched.
		if ((addressInfo != null) && (addressInfo.DeviceAddresses != null) && (addressInfo.DeviceAddresses.Count == 1))
		{
			Fdt.Dtm.Network.DeviceAddress devAddr = addressInfo.DeviceAddresses[0];

			if (devAddr.Id == 0)
			{
				devAddr.Id = 1;
			}
		}
	}
}
