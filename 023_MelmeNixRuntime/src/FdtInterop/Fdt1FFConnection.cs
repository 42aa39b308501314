/*
 * Extends the base connection so that FMS traffic is also routed to it. Requests pass through
 * unchanged and are tagged with the base communication reference. Responses that are FMS
 * transactions get their references written into the FDT 1 XML. An FMS initiate response also
 * records its FMS reference, which IsMatch accepts from then on, so that reference is only matched
 * after ProcessResponse has seen the initiate response.
 */
namespace MelmeNix.Runtime.FdtInterop
{
    using System;
    using System.Collections.Generic;
    using System.Xml.XPath;
    using Fdt.Communication;
    using Fdt.Dtm;
    using Ralronex.Fdt100;
    using Fdt.Transformers;

    internal class Fdt1FFConnection : Fdt1Connection
    {
        /// <summary>
        /// FMS references learned from initiate responses; entries are added without duplicates and
        /// never removed here.
        /// </summary>
        private readonly List<Guid> _fmsCommunicationRefs;

        public Fdt1FFConnection(IFdtCommunicationEvents communicationEvents, string invokeId, Guid protocolId)
            : base(communicationEvents, invokeId, protocolId)
        {
            _fmsCommunicationRefs = new List<Guid>();
        }

        public override bool IsMatch(Guid communicationReference)
        {
            if (base.IsMatch(communicationReference))
            {
                return true; // matches FMS_INITIATE_REQ_CREF
            }

            return (_fmsCommunicationRefs.Contains(communicationReference)); // matches FMS Cref
        }

        /// <summary>
        /// The transformed request is returned as is; only the out reference is filled, always with
        /// this connection's base reference.
        /// </summary>
        public TransactionRequest ProcessRequest(string fdt1Xml, TransactionRequest transformedRequest, out Guid fdtCommunicationRef)
        {
            fdtCommunicationRef = CommunicationReference;

            return transformedRequest;
        }

        public string ProcessResponse(TransactionResponse fdt2Response, string transformedResponse)
        {
            // Non-FMS responses skip the block and come back exactly as transformed.
            if (FFOperations.IsFmsTransactionType(fdt2Response, "FFFmsTransactionResponse"))
            {
                var fdt1CommunicationRef = fdt2Response.CommunicationReference;
                var fdt1FmsCommunicationRef = FFOperations.GetFmsCommunicationReference(fdt2Response);

                transformedResponse = FFOperations.SetReferencesInFdt1Xml(transformedResponse, fdt1CommunicationRef, fdt1FmsCommunicationRef);

                // The initiate check sits inside the FMS check, so only FMS responses can add a
                // reference.
                if (FFOperations.IsFmsTransactionType(fdt2Response, "FmsInitiateResponse"))
                {
                    if (!_fmsCommunicationRefs.Contains(fdt1FmsCommunicationRef))
                    {
                        _fmsCommunicationRefs.Add(fdt1FmsCommunicationRef); // Add FMS CREF as INITIATE_RESP must be accepted
                    }
                }
            }
            return transformedResponse;
        }
    }
}
