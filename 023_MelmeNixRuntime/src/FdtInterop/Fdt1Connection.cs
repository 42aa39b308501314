/*
 * Represents one communication connection on the FDT 1.x side and forwards connect, transaction,
 * disconnect and abort results to a callback object. ConnectResponse stores the communication
 * reference, and IsMatch later compares against it to pick out this connection.
 */
using System;
using Ralronex.Fdt100;

using MelmeNix.Runtime.Utilities;


namespace MelmeNix.Runtime.FdtInterop
{
	internal class Fdt1Connection
	{
		/// <summary>
		/// Receives every forwarded response; ReleaseConnection clears it, after which the
		/// forwarding methods can no longer be used.
		/// </summary>
		private IFdtCommunicationEvents _communicationEvents;

		public Fdt1Connection(IFdtCommunicationEvents communicationEvents, string invokeId, Guid protocolId)
		{
			_communicationEvents = communicationEvents;

			InvokeId = invokeId;
			ProtocolId = protocolId;
		}

		public string InvokeId { get; private set; }

		public Guid CommunicationReference { get; private set; }

		public Guid ProtocolId { get; private set; }

		/// <summary>
		/// Virtual so derived connections can match differently; this version compares against the
		/// reference stored by ConnectResponse.
		/// </summary>
		public virtual bool IsMatch(Guid communicationReference)
		{
			var result = (communicationReference == CommunicationReference);
			return result;
		}

		public void ConnectResponse(string responseXml, Guid communicationReference)
		{
			// Stored before the callback, so code that reacts to the response can already match
			// this connection by its reference.
			CommunicationReference = communicationReference;

			_communicationEvents.OnConnectResponse(InvokeId, responseXml);
		}

		public void TransactionResponse(string invokeId, string responseXml)
		{
			// Forwards the invoke id passed in rather than the InvokeId given at construction.
			_communicationEvents.OnTransactionResponse(invokeId, responseXml);
		}

		public void DisconnectResponse(string invokeId, string responseXml)
		{
			_communicationEvents.OnDisconnectResponse(invokeId, responseXml);
		}

		public void OnAbort(string communicationReference)
		{
			_communicationEvents.OnAbort(communicationReference);
		}

		public void ReleaseConnection()
		{
			// Call this last: it releases the COM reference to the callback object and clears the
			// field.
			ComObjectHelper.ReleaseComObject(_communicationEvents);
			_communicationEvents = null;
		}
	}
}
