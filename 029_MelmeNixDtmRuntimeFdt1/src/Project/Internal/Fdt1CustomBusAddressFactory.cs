using System;
using System.IO;
using System.Linq;
using System.Xml;
using MelmeNix.DtmRuntime.Data;
using MelmeNix.DtmRuntime.Fdt1.Resources;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Persistence.Xml.Enums;
using MelmeNix.Runtime.Xml;
using Ralronex.Fdt100;
using MelmeNix.Runtime.Utilities.XML;

namespace MelmeNix.DtmRuntime.Fdt1.Project.Internal
{
    /// <summary>
    /// Factory class for <see cref="ICustomBusAddress"/> for FDT 1.2.2 DTMs. Implemented because the access to DTM internals/XML nodes.
    /// </summary>
    internal class Fdt1CustomBusAddressFactory
    {
        public Fdt1CustomBusAddressFactory()
        {
        }

        /// <summary>
        /// Returns null when the DTM has no bus information fragments, none matches the protocol,
        /// or no provider supports the protocol.
        /// </summary>
        internal static ICustomBusAddress GetCustomBusAddress(Guid protocolId, IDtmData dtmData, IIocContainer iocContainer)
        {
            var fdt1BusSchemasExtensions = dtmData.Fdt1BusInformationXmlNodes;
            if (fdt1BusSchemasExtensions == null)
            {
                return null;
            }

            var nodesList = fdt1BusSchemasExtensions.ToList();

            if (!nodesList.Any())
            {
                return null;
            }
            else
            {
                //gibt es ein Node der die ID des gesuchten Busprotokolls enthält?
                string busInformation = null;
                var context = new NameTable();
                var nsmgr = new XmlNamespaceManager(context);
                //fügt die namen der Namespaces hinzu
                nsmgr.AddNamespace(AttributeNames.SchemaLocationAttribute, AttributeNames.XsdSchemaLocationNamespace2001);
                nsmgr.AddNamespace(MelmeNixConstants.FdtExtensionPrefix, MelmeNixConstants.FdtV3ChannelParameterNamespace);
                //Kontext für den Parser, der später die bereits im XmlReader verfügbare Hierarchie direkt in den Parser aufs Element "/Fdt14PackageExtensions" übernimmt.
                var dtmCustomRefParserContext = new XmlParserContext(null, nsmgr, null, XmlSpace.None);

                foreach (var dtmCustomRefSchemaFragment in nodesList)
                {
                    var readerSettings = new XmlReaderSettings { ConformanceLevel = ConformanceLevel.Fragment };

                    // Each fragment is read as an XML fragment with the prefixes declared above,
                    // so prefixed attributes resolve without an enclosing document.
                    var inputReader = XmlReader.Create(new StringReader(dtmCustomRefSchemaFragment), readerSettings, dtmCustomRefParserContext);

                    //Reader zeigt im 1. Dateielement. In diesem Fall handelt es sich um "ExtendedProperties"
                    inputReader.MoveToContent();

                    //DTM extendes this xml segment with own proprietary xml Namespaces
                    var protocolIdString = inputReader.GetAttribute(BusInformationDeviceAttributeNames.ProtocolId);

                    var dtmProtocolId = Guid.Empty;
                    // A protocol id that cannot be parsed leaves the value empty, and the DTM's
                    // first active protocol is used instead.
                    try
                    {
                        if (!string.IsNullOrEmpty(protocolIdString))
                        {
                            dtmProtocolId = new Guid(protocolIdString);
                        }
                    }
                    catch
                    {
                        //do nothing, use stored DTMs protocol id
                    }
                    // A fragment without its own protocol id is taken to describe the DTM's first
                    // active protocol; if there is none the id stays empty and matches only an
                    // empty requested id.
                    if (dtmProtocolId == Guid.Empty)
                    {
                        //no protocol id defined. DTM supports its own protocolId, use this.
                        var internalBusProtocol = dtmData.ActiveProtocols.FirstOrDefault();
                        if (internalBusProtocol != null)
                        {
                            dtmProtocolId = internalBusProtocol.ProtocolId;
                        }
                    }

                    // The first matching fragment wins; later fragments are not inspected.
                    if (dtmProtocolId == protocolId)
                    {
                        busInformation = dtmCustomRefSchemaFragment;
                        break;
                    }
                }
                if (string.IsNullOrEmpty(busInformation))
                {
                    return null;
                }

                // The provider is optional; resolving with false permits a null result, which
                // gives no address.
                var customBusAddressProvider = iocContainer.Resolve<ICustomBusAddressProviderFdt1>(false);
                if (customBusAddressProvider != null && customBusAddressProvider.IsProtocolSupported(protocolId))
                {
                    return customBusAddressProvider.GetBusAddressForFdt1(protocolId, busInformation);
                }
                else
                {
                    return null;
                }
            }
        }
    }
}
