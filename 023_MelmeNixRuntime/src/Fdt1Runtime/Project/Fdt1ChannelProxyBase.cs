namespace MelmeNix.Runtime.Fdt1Runtime.Project
{
	using System;
	using System.Globalization;
	using System.Xml;
	using Fdt;
	using Ralronex.Fdt100;
	using MelmeNix.Runtime.Fdt1Runtime;
	using MelmeNix.Runtime.Exceptions;
	using MelmeNix.Runtime.Resources;
	using MelmeNix.Runtime.Utilities;

	/// <summary>
	/// Base class for Fdt-1 proxy classes like <see cref="ProcessChannelProxy"/> or <see cref="CommunicationLayerProxy"/>. 
	/// Derived from <see cref="BaseAspects"/>.
	/// </summary>
	internal abstract class Fdt1ChannelProxyBase : BaseAspects
	{
		#region Private fields

		/// <summary>
		/// Caches the supported protocols of the DTM channel.
		/// </summary>
		private String _cachedSupportedProtocols;

		#endregion

		#region Constructors

		/// <summary>
		/// Initializes a new instance of the <see cref="Fdt1ChannelProxyBase" /> class.
		/// </summary>
		/// <param name="container">DTM container, the channel is part of.</param>
		/// <param name="dtmChannel">Interface to the DTM channel, the proxy wraps.</param>
		/// <param name="channelId">The channel ID specified by the DTM channel.</param>
		/// <param name="channelInformation">The channel information (supported protocols).</param>
		/// <param name="baseAspects">Base aspects object containing information about DTM and CommDTM.</param>
		protected Fdt1ChannelProxyBase(Fdt1DtmContainer container, IFdtChannel dtmChannel, string channelId, string channelInformation, BaseAspects baseAspects)
			:base(baseAspects)
		{
			this.Fdt1DtmContainer = container;
			this.FdtChannel = dtmChannel;
			this.ChannelId = channelId;
			// A non-empty channelInformation preloads the protocol cache, so GetSupportedProtocols
			// never calls the DTM for it.
			_cachedSupportedProtocols = channelInformation;
		}

		#endregion

		#region Internal properties

		/// <summary>
		/// Sets the channel types of the channel.
		/// </summary>
		internal int ChannelType { private get; set; }

		#endregion

		#region Protected properties

		/// <summary>
		/// Gets the channel identifier.
		/// </summary>
		protected string ChannelId { get; private set; }

		/// <summary>
		/// Gets the wrapped implementation of <see cref="IFdtChannel"/>.
		/// </summary>
		protected IFdtChannel FdtChannel { get; private set; }

		/// <summary>
		/// Gets the DTM container, the channel proxy is part of.
		/// </summary>
		protected Fdt1DtmContainer Fdt1DtmContainer { get; private set; }

		/// <summary>
		/// Gets the path of uniquely identifying the DTM channel (module) in the process plant including connection information.
		/// </summary>
		/// <value>The channel path information.</value>
		protected string ChannelPath
		{
			get
			{
				string log = string.Format(CultureInfo.InvariantCulture, FrameProjectResources.ChannelProxyBase003, this.ChannelId);
				this.LogDtmEvent(LogEventTypeEnum.fdtInfo, log);

				// The property is copied to a local so a concurrent DisposeInternal cannot null it
				// between the check and the call.
				IFdtChannel channel = this.FdtChannel;
				// A disposed or absent channel is reported as an unsupported function, not as a
				// general DTM error.
				if (channel == null)
				{
					log = string.Format(CultureInfo.InvariantCulture, FrameProjectResources.ProcessChannelProxy004, this.ChannelId);
					throw new DTMFunctionNotSupportedException(this, this.Fdt1DtmContainer.DtmId, log);
				}

				try
				{
					string channelPath = channel.GetChannelPath();
					return channelPath;
				}
				catch (Exception e)
				{
					log = string.Format(CultureInfo.InvariantCulture, FrameProjectResources.ChannelProxyBase002, this.ChannelId);
					// Any DTM failure is wrapped with the channel ID, and the original exception
					// is kept as the inner exception.
					throw new DTMException(this, this.Fdt1DtmContainer.DtmId, log, e);
				}
			}
		}

		#endregion

		#region Internal methods

		/// <summary>
		/// Check channel matches this type.
		/// </summary>
		/// <param name="type">Type integer.</param>
		/// <param name="channelTypes">enumerated types to check</param>
		/// <returns>true if type contains channelType</returns>
		internal static bool IsType(int type, ChannelTypes channelTypes)
		{
			// All flags in channelTypes must be set. For example, type 3 matches flags 1 and 3 but
			// not 4. A None (0) argument always matches.
			bool result = (type & (int)channelTypes) == (int)channelTypes;
			return result;
		}

		/// <summary>
		/// Parses the xml.
		/// </summary>
		/// <param name="xml">Xml for parsing.</param>
		/// <returns>Parsed channelTypes</returns>
		internal static int GetTypes(string xml)
		{
			// Null or empty XML means no channel modes, and no parsing is attempted.
			if (string.IsNullOrEmpty(xml))
			{
				return (int)ChannelTypes.None;
			}

			int channelMode = (int)ChannelTypes.None;
			XmlDocument doc = new XmlDocument();
			// Malformed XML throws XmlException to the caller, because nothing here catches it.
			doc.LoadXml(xml);

			XmlNamespaceManager xnsmgr = new XmlNamespaceManager(doc.NameTable);
			// The prefixes must match the x-schema namespaces the DTM emits, or SelectNodes finds
			// nothing.
			xnsmgr.AddNamespace("ns", "x-schema:DTMProtocolsSchema.xml");
			xnsmgr.AddNamespace("fdt", "x-schema:FDTDataTypesSchema.xml");

			XmlNodeList nodes = doc.SelectNodes("//fdt:ChannelMode/@channelMode", xnsmgr);
			if (nodes != null && nodes.Count > 0)
			{
				foreach (XmlNode node in nodes)
				{
					// Modes are OR-ed together, so a channel listing both communication and
					// processValue gets both flags. Unknown values are ignored.
					switch (node.Value)
					{
						case "communication":
							channelMode = channelMode | (int)ChannelTypes.Communication;
							break;
						case "processValue":
							channelMode = channelMode | (int)ChannelTypes.ProcessValue;
							break;
						case "moduleSlot":
							channelMode = channelMode | (int)ChannelTypes.ModuleSlot;
							break;
						default:
							break;
					}
				}
			}

			return channelMode;
		}

		/// <summary>
		/// Channel has this type.
		/// </summary>
		/// <param name="types">Element of interest.</param>
		/// <returns>True if the channel has the type</returns>
		internal bool IsType(ChannelTypes types)
		{
			return IsType(this.ChannelType, types);
		}

		#endregion

		#region Protected Methods

		/// <summary>
		/// Gets the parameter set for a channel.
		/// </summary>
		/// <param name="protocolId">The protocol ID which parameter set is returned (refer to <see cref="IFdtCommunication.GetActiveProtocol"/>.</param>
		/// <returns>The XML string containing the backup data including UUID of the DTM type, serial number of the Device DTM instance and XML schema instance string representing the original substring of the XML stream - see Annex D 'XML Data Transfer'.</returns>
		protected string GetChannelParameters(string protocolId)
		{
			string log = string.Format(CultureInfo.InvariantCulture, FrameProjectResources.ChannelProxyBase005, this.ChannelId);
			this.LogDtmEvent(LogEventTypeEnum.fdtInfo, log);

			IFdtChannel channel = this.FdtChannel;
			if (channel == null)
			{
				log = string.Format(CultureInfo.InvariantCulture, FrameProjectResources.ProcessChannelProxy004, this.ChannelId);
				throw new DTMFunctionNotSupportedException(this, this.Fdt1DtmContainer.DtmId, log);
			}

			try
			{
				string xml = channel.GetChannelParameters("FDT", protocolId);
				XmlNamespaceManager xmlNamespaceManager = null;
				// The returned XML is validated before it is handed out, and a validation failure
				// is reported through the same DTMException as a failed call.
				this.FDTValidator.ValidateXmlDataDocument(xml, out xmlNamespaceManager);
				return xml;
			}
			catch (Exception e)
			{
				log = string.Format(CultureInfo.InvariantCulture, FrameProjectResources.ChannelProxyBase004, this.ChannelId);
				throw new DTMException(this, this.Fdt1DtmContainer.DtmId, log, e);
			}
		}

		/// <summary>
		/// Sets the parameter set for a channel.
		/// </summary>
		/// <param name="protocolId">The protocol ID which parameter set is returned (refer to <see cref="IFdtCommunication.GetActiveProtocol"/>.</param>
		/// <param name="xml">The xml string containing the backup data including UUID of the DTM type, serial number of the Device Communication DTM instance and XML schema instance string representing the original substring of the XML stream - see Annex D 'XML Data Transfer'.</param>
		protected void SetChannelParameters(string protocolId, string xml)
		{
			string log = string.Format(CultureInfo.InvariantCulture, FrameProjectResources.ChannelProxyBase007, this.ChannelId);
			this.LogDtmEvent(LogEventTypeEnum.fdtInfo, log);

			IFdtChannel channel = this.FdtChannel;
			if (channel == null)
			{
				log = string.Format(CultureInfo.InvariantCulture, FrameProjectResources.ProcessChannelProxy004, this.ChannelId);
				throw new DTMFunctionNotSupportedException(this, this.Fdt1DtmContainer.DtmId, log);
			}

			bool exHappened;
			try
			{
				// The DTM reports success as true, so a false result also ends in a DTMException
				// below.
				exHappened = channel.SetChannelParameters("FDT", protocolId, xml);
			}
			catch (Exception e)
			{
				log = string.Format(CultureInfo.InvariantCulture, FrameProjectResources.ChannelProxyBase006, this.ChannelId);
				throw new DTMException(this, this.Fdt1DtmContainer.DtmId, log, e);
			}

			if (exHappened)
			{
				return;
			}

			log = string.Format(CultureInfo.InvariantCulture, FrameProjectResources.ChannelProxyBase006, this.ChannelId);
			throw new DTMException(this, this.Fdt1DtmContainer.DtmId, log);
		}

		/// <summary>
		/// Gets the protocols supported by the channel.
		/// </summary>
		/// <returns>An array of <see cref="BusCategory"/> describing the supported protocols.</returns>
		protected BusCategory[] GetSupportedProtocols()
		{
			try
			{
				// [MR33] The Communication DTM Frame shall call this method not more than once.

				string log = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.IFdtCommunicationGetSupportedProtocolsCall, this.ChannelId);
				this.LogDtmEvent(LogEventTypeEnum.fdtInfo, log);
				// The cast throws when the channel does not implement IFdtCommunication, and the
				// catch below turns that into a warning and an empty result.
				IFdtCommunication communication = (IFdtCommunication)this.FdtChannel;

				// Cache the supported protocols
				if (string.IsNullOrEmpty(_cachedSupportedProtocols))
				{
					_cachedSupportedProtocols = communication.GetSupportedProtocols();
				}

				BusCategory[] retVal = XmlFunctions.GetBusProtocolsAs(_cachedSupportedProtocols, BusCategory.CategoryType.Communication);
				return retVal;
			}
			catch (Exception e)
			{
				String error = string.Format(CultureInfo.InvariantCulture, FrameProjectResources.ChannelProxyBase001, this.ChannelId);
				error = error + FrameProjectResources.FrameProjectBlankString + e.Message;
				this.LogDtmEvent(LogEventTypeEnum.warning, error);
			}

			// Failures never propagate from here: callers get an empty array and a logged warning.
			return new BusCategory[0];
		}

		/// <summary>
		/// Releases all unmanaged resources.
		/// </summary>
		protected void DisposeInternal()
		{
			// Repeated calls are harmless because the reference is cleared after release.
			if (this.FdtChannel == null)
			{
				return;
			}

			ComObjectHelper.ReleaseComObject(this.FdtChannel);
			this.FdtChannel = null;
		}

		/// <summary>
		/// Logs the DTM event.
		/// </summary>
		/// <param name="eventType">Type of the event.</param>
		/// <param name="message">The message.</param>
		/// <param name="parameters">The parameters.</param>
		private void LogDtmEvent(LogEventTypeEnum eventType, string message, params object[] parameters)
		{
			// Logging goes through the container, so Fdt1DtmContainer must be set before any
			// logging call.
			this.Fdt1DtmContainer.LogDtmEvent(eventType, message, parameters);
		}

		#endregion
	}
}
