using System;
using Fdt.Transformers;
using MelmeNix.Runtime.Utilities.Fdt1;
using MelmeNix.Runtime;

using Ralronex.Fdt100;
using Fdt.Dtm;
using Fdt.Dtm.Channels;
using Fdt.Dtm.IO;

namespace MelmeNix.DtmInterop.Fdt1From2
{
	/// <summary>
	/// Adapts one process-data signal of a newer-standard driver to the older IFdtChannel
	/// interface, so older drivers can read and write its parameters.
	/// </summary>
	internal class InteropProcessChannelFdt1 : BaseAspectsInterop12, IFdtChannel
	{
		// PRQA S 3241 EOF # FDT 1.2 defines a grouping namespace.
		private readonly IFdtTransformerManager transformerManager;
		private readonly Guid channelId;
		private readonly DeviceTypeInfo deviceTypeInfo;
		private readonly Guid protocolId;
		private readonly IProcessData processData;
		private readonly IOSignalInfo signalInfo;

		#region Initialization/Deinitialization

		/// <summary>
		/// Initializes a new instance of the DtmInterop.Fdt1From2.InteropProcessChannelFdt1 class.
		/// </summary>
		/// <param name="baseAspects">Contains shared objects within the FDT Container used by several components.</param>
		/// <param name="channelId">Identifies a local process data channel of a given DTM.</param>
		/// <param name="deviceTypeInfo">Represents the DeviceTypeInfo element.</param>
		/// <param name="protocolId">Identifies a protocol of communication channel container.</param>
		/// <param name="processData">Allows for the readout and setting of process data signal information.</param>
		/// <param name="signalInfo">Contains information describing a device type's input or output process data.</param>
		public InteropProcessChannelFdt1( // PRQA S 4202 # Language does not support should be obvious.
			IBaseAspects baseAspects, Guid channelId,
			DeviceTypeInfo deviceTypeInfo, Guid protocolId,
			IProcessData processData, IOSignalInfo signalInfo)
			: base(baseAspects)
		{
			// Resolved once at construction with the flag set to true, so a later parameter call
			// never has to look it up again.
			transformerManager = base.IocContainer.Resolve<IFdtTransformerManager>(true);	// PRQA S 3000, 3007, 3385, 3274 # To save the resolved instance of the IFdtTransformerManager interface

			this.channelId = channelId;
			this.deviceTypeInfo = deviceTypeInfo;
			this.protocolId = protocolId;
			this.processData = processData;
			this.signalInfo = signalInfo;
		}
		#endregion
		#region Fdt1 Version Facade Types

		/// <summary>
		/// Gets the process data signal's identification string.
		/// </summary>
		/// <returns>The identification string of the process data signal.</returns>
		public string Id
		{
			get
			{
				return signalInfo.Id;
			}
		}
		#endregion
		#region Fdt1 Version Interface Realizations

		/// <summary>
		/// Queries the channel for its path.
		/// </summary>
		/// <returns>The channel's path, composed of the channel identifier and the id of the process data signal.</returns>
		string IFdtChannel.GetChannelPath()
		{
			// The path is the channel GUID in a fixed format, a separator, then the signal id, so
			// a single channel can carry several signal paths.
			return this.channelId.ToString(StringLookup.aw(300159152)) +
				StringLookup.aw(300155362) + // PRQA S 3385 # String concatination need in this place.
					this.signalInfo.Id;														// PRQA S 4120 # Method cannot be converted to a static method due to being the interface code.
		}
		/// <summary>
		/// Queries the parameter representation of the process data signal exposed by this channel.
		/// </summary>
		/// <param name="path">Not supported.</param>
		/// <param name="protocol">Identifies the protocol whose channel parameter schema is used.</param>
		/// <returns>
		/// Parameter representation of the process data signal. If no transformer is available for the protocol or an
		/// error occurs, a representation built from the known signal values is returned.
		/// </returns>
		string IFdtChannel.GetChannelParameters(string path, string protocol)
		{
			// This fallback is built before the transformer is touched, so every failure path
			// below can still return name, label and id.
			string parameters = StringLookup.aw(300155370); // PRQA S 2477 # Have an ASCII values in string.
			// The cast means signalInfo must be a ProcessDataItem; any other type throws here,
			// outside the try block.
			parameters = string.Format(parameters, this.signalInfo.Name, ((ProcessDataItem)(this.signalInfo)).Label, this.signalInfo.Id);

			try
			{
				// A protocol string that is not a GUID throws inside the try and ends in the
				// fallback string, not an error to the caller.
				FdtChannelParameterSchemaTransformer transformer = this.transformerManager.GetFdtChannelParameterSchemaTransformer(new Guid(protocol));

				if (transformer == null)
				{
					// if we couldn't get the transformer, just return the formatted string
					return parameters;
				}
				else
				{
					return TransformerXmlHelper.ProcessXml(
						transformer.CreateChannelParameterXml(this.signalInfo, (CommunicationChannelItem)null, this.deviceTypeInfo));
				}
			}
			catch
			{
				// if an error occurs, return the values we know already
				return parameters;
			}
		}
		/// <summary>
		/// Sets the parameter representation of the process data signal exposed by this channel.
		/// </summary>
		/// <param name="path">Not supported.</param>
		/// <param name="protocol">Identifies the protocol; it must match the protocol of this channel.</param>
		/// <param name="xml">An XML parameter representation of the channel.</param>
		/// <returns>
		/// <see langword="true"></see> if the parameter representation was applied; <see langword="false"></see> if the
		/// protocol does not match or an error occurs.
		/// </returns>
		bool IFdtChannel.SetChannelParameters(string path, string protocol, string xml) // PRQA S 2742, 2880 # Method definition has to honour the contract.
		{
			// The protocol is parsed before the try, so a malformed protocol string throws to the
			// caller instead of returning false.
			if (new Guid(protocol) != this.protocolId)
			{
				// this guid does not represent the protocol of this channel
				return false;
			}

			try
			{
				FdtChannelParameterSchemaTransformer transformer = this.transformerManager.GetFdtChannelParameterSchemaTransformer(this.protocolId);
				IOSignalInfo newSignalInfo = null;
				CommunicationChannelItem channelItem = null; // PRQA S 3385, 3415 # To make a debug view.

				// Only the signal part of the parsed XML is used; the channel item is parsed but
				// not applied.
				transformer.CreateChannelInfoFromXml(xml, out newSignalInfo, out channelItem);

				// XML without a signal applies nothing and still reports true.
				if (newSignalInfo != null)
				{
					// Only id, frame application tag and lock state are written back; other signal
					// fields in the XML are ignored.
					processData.SetIOSignalInfo(this.protocolId, newSignalInfo.Id, newSignalInfo.FrameApplicationTag, newSignalInfo.IsLocked);
				}
			}
			catch
			{
				// Any failure, including a missing transformer for this protocol, is reported as
				// false instead of an exception.
				return false;
			}

			// everything set correctly
			return true;
		}
		#endregion
	}
}
