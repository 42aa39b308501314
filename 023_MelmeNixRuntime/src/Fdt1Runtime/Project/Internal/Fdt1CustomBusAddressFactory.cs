/*
 * Picks, from a DTM's FDT1 bus-information XML fragments, the first one whose bus category matches
 * the given protocol, then asks an ICustomBusAddressProvider resolved from the container to build
 * a bus address from that fragment. It returns null when there are no fragments, none matches, or
 * the provider is missing or does not support the protocol.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml;

using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.ComponentImplementation.Utilities;
using MelmeNix.Runtime.Data;

namespace MelmeNix.Runtime.Fdt1Runtime.Project.Internal
{
    internal class Fdt1CustomBusAddressFactory
    {
        internal static ICustomBusAddress GetCustomBusAddress(Guid protocolId, IDtmData dtmData, IocContainer iocContainer)
        {
            IEnumerable<string> busInfoNodes = dtmData.Fdt1BusInformationNodes;
            if (busInfoNodes == null)
            {
                return null;
            }
            // Materialized once so the emptiness check and the loop do not enumerate the source
            // twice.
            List<string> busCategoryNodeStrings = busInfoNodes.ToList();
            if (busCategoryNodeStrings.Any() == false)
            {
                return null;
            }
            string busCategoryNodeString = null;

            // Find ct node for specified protocol
            NameTable nt = new NameTable();
            // Binding the prefixes lets "fdt:busCategory" resolve in fragments that do not declare
            // the namespaces themselves; Fragment conformance accepts text that is not a whole
            // document.
            XmlNamespaceManager nsmgr = new XmlNamespaceManager(nt);
            nsmgr.AddNamespace("fdt", "x-schema:FDTDataTypesSchema.xml");
            nsmgr.AddNamespace("dtmParameter", "x-schema:DTMParameterSchema.xml");

            XmlParserContext context = new XmlParserContext(null, nsmgr, null, XmlSpace.None);
            foreach (string s in busCategoryNodeStrings)
            {
                XmlReaderSettings set = new XmlReaderSettings();
                set.ConformanceLevel = ConformanceLevel.Fragment;
                StringReader stringReader = new StringReader(s);
                XmlReader reader = XmlReader.Create(stringReader, set, context);

                reader.MoveToContent();
                string bct = reader.GetAttribute("fdt:busCategory");
                Guid protocolIdOfCategory = Guid.Empty;
                // A missing or non-GUID value leaves Guid.Empty, because the empty catch swallows
                // the parse error.
                try
                {
                    if (string.IsNullOrEmpty(bct) == false)
                    {
                        protocolIdOfCategory = new Guid(bct);
                    }
                }
                catch { }
                // A fragment without a usable category counts as the DTM's first active protocol.
                // Example: if that protocol equals protocolId, the fragment matches; with no
                // active protocols it stays Empty and matches only when protocolId is Guid.Empty.
                if (protocolIdOfCategory == Guid.Empty)
                {
                    var defaultBusCategory = dtmData.ActiveProtocols.FirstOrDefault();
                    if (defaultBusCategory != null)
                    {
                        protocolIdOfCategory = defaultBusCategory.ProtocolId;
                    }
                }
                if (protocolIdOfCategory == protocolId)
                {
                    busCategoryNodeString = s;
                    // The first matching fragment wins; later ones are not read.
                    break;
                }
            }

            if (string.IsNullOrEmpty(busCategoryNodeString))
            {
                return null;
            }
            var targetAddressProvider = iocContainer.Resolve<ICustomBusAddressProvider>();
            if (targetAddressProvider == null || targetAddressProvider.IsProtocolSupported(protocolId) == false)
            {
                return null;
            }

            return targetAddressProvider.GetBusAddressForFdt1(protocolId, busCategoryNodeString);
        }
    }
}
