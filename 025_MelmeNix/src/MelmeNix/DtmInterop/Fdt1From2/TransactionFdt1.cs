using System;
using System.Xml;

using Fdt.Transformers;

namespace MelmeNix.DtmInterop.Fdt1From2
{
	/// <summary>
	/// Maps an older-standard transaction XML onto the matching newer request object by looking at
	/// its first request element.
	/// </summary>
	internal class TransactionFdt1
	{
		/// <summary>
		/// Parses the transaction request.
		/// </summary>
		/// <param name="request">The FDT1 transaction request XML.</param>
		/// <param name="transformer">The comm schema transformer.</param>
		/// <returns>
		/// The FDT2 fdt communication requests - FdtTransactionRequest or FdtSubscribeRequest or FdtUnsubscribeRequest.
		/// </returns>
		public static object ParseTransactionRequest(string request, FdtCommunicationSchemaTransformer transformer)	// PRQA S 4208 # The method name is intended according to the code context used.
		{
			// Anything that is not a subscribe or unsubscribe element is treated as a plain
			// transaction, so the default branch cannot be reached with the current kinds.
			switch (GetTrxReqestType(request))
			{
				case TransactionKind.Transaction:
					return transformer.CreateTransactionRequestFromXml(request);
				case TransactionKind.Subscribe:
					return transformer.CreateSubscribeRequestFromXml(request);
				case TransactionKind.Unsubscribe:
					return transformer.CreateUnsubscribeRequestFromXml(request);
				default:
					throw new NotSupportedException(StringLookup.aw(300168933));
			}
		}
		/// <summary>
		/// Gets the type of the TRX reqest.
		/// </summary>
		/// <param name="request">Reqest.</param>
		/// <returns>Transaction reqest type</returns>
		private static TransactionKind GetTrxReqestType(string request)	// PRQA S 4212 # The method name is intended according to the code context used.
		{
			// Malformed XML, a missing request root or an empty root throws from here; nothing
			// falls back to a transaction in those cases.
			string requestId = GetRequestId(request);
			if (requestId != null)
			{
				if (requestId.Equals(StringLookup.aw(300168845)))
				{
					return TransactionKind.Unsubscribe;
				}
				else if (requestId.Equals(StringLookup.aw(300168868)))
				{
					return TransactionKind.Subscribe;
				}
			}
			return TransactionKind.Transaction;
		}
		/// <summary>
		/// Gets the xml request id.
		/// </summary>
		/// <param name="request">Request xml.</param>
		/// <returns>Name of the first child node of the communication request node</returns>
		private static string GetRequestId(string request)	// PRQA S 4212 # The method name is intended according to the code context used.
		{
			XmlDocument doc = new XmlDocument();
			// With no resolver, external DTDs and entities in the request are not fetched.
			doc.XmlResolver = null;
			doc.LoadXml(request);
			XmlNode fdtCommunicationRequest = doc.FirstChild;
			// Top-level siblings such as the XML declaration or comments are skipped until the
			// request element is found by name.
			while (fdtCommunicationRequest != null && !string.Equals(fdtCommunicationRequest.Name, StringLookup.aw(300159412)))
			{
				fdtCommunicationRequest = fdtCommunicationRequest.NextSibling;
			}
			if (fdtCommunicationRequest == null)
			{
				throw new NotSupportedException(StringLookup.aw(300168797));
			}
			// FirstChild can be a whitespace or comment node, whose name never matches subscribe
			// or unsubscribe, so such input is read as a transaction.
			XmlNode rootChild = fdtCommunicationRequest.FirstChild;
			if (rootChild == null)
			{
				throw new NotSupportedException(StringLookup.aw(300168829));
			}
			return rootChild.Name;
		}
		/// <summary>
		/// Enumeration helper for request transaction types
		/// </summary>
		private enum TransactionKind
		{
			Transaction,
			Subscribe,
			Unsubscribe
		}
	}
}
