using System;
using System.Collections.Generic;
using Ralronex.Fdt100;
using Fdt.Communication;
using Fdt.Transformers;
using MelmeNix.DtmInterop.Utilities;

namespace MelmeNix.DtmInterop.Fdt1From2
{
    internal class FfConnectionFdt1 : ConnectionFdt1
    {
        private readonly List<Guid> eventReferences;

        public FfConnectionFdt1(IFdtCommunicationEvents fdtCommunicationCallback, FdtCommunicationSchemaTransformer fdtCommunicationSchemaTranformer) :
            base(fdtCommunicationCallback, fdtCommunicationSchemaTranformer)
        {
            eventReferences = new List<Guid>();
        }

        /// <summary>
        /// Also matches event responses whose original reference was recorded in ProcessResponse,
        /// so later event traffic reaches this connection.
        /// </summary>
        public override bool IsMatch(Guid communicationReference)
        {
            if (base.IsMatch(communicationReference))
            {
                return true;
            }

            return eventReferences.Contains(communicationReference);
        }

        public override string ProcessResponse(TransactionResponse transactionResponse, string xmlResponse)
        {
            // exceptionally, we need to save the original FMS GUID in a parallel FDT1 GUID's dictionary
            // when new FMS from xml are received. This way, the generic code can process the response.
            // before returning it to the container, we need to modify it to replace the FDT1 GUID by the original FMS GUID
            if (FFOperations.IsFmsTransactionType(transactionResponse, "PrimitiveVariableValue"))
            {
                var inputCommRef = transactionResponse.CommunicationReference; // this is the GUID used to create the response
                var originalFmsCommRef = FFOperations.GetFmsCommunicationReference(transactionResponse); // this is the original GUID in the xml returned by the device
                xmlResponse = FFOperations.SetReferencesInFdt1Xml(xmlResponse, inputCommRef, originalFmsCommRef); // replace all references by the original one
            }

            // Event references are recorded only once, keeping the list free of duplicates;
            // the list only grows for the life of the connection.
            if (FFOperations.IsFmsTransactionType(transactionResponse, "Event"))
            {
                var originalEventCommRef = FFOperations.GetFmsCommunicationReference(transactionResponse);
                if (!eventReferences.Contains(originalEventCommRef))
                {
                    eventReferences.Add(originalEventCommRef);
                }
            }

            return xmlResponse;
        }
    }
}
