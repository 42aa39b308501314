/*
 * Handles FF H1 FMS traffic in the FDT1-from-2 communication. It writes an FMS communication
 * reference into an FDT 1.2 XML message and reads that reference back out of FDT 2 transaction
 * objects. The FF transaction types are matched by full name while walking each object's base-type
 * chain, and the reference is read through reflection, so no FF type is needed at compile time.
 * The methods keep no state, and an object that does not match yields Guid.Empty or false.
 */
using System;
using System.Globalization;
using System.Xml;
using Fdt.Communication;

namespace MelmeNix.DtmInterop.Utilities
{
    // FF H1 (FMS) specific handling of the FDT1-from-2 communication; the copy of 023's FdtInteropManager.cs
    // FFOperations (that file builds no more: its other classes are of the former interop architecture).
    internal static class FFOperations
    {

        /// <summary>
        /// Built anew on each read; Guid is a value type, so comparisons with it work by value.
        /// </summary>
        public static Guid FFH1ProtocolId => new Guid("036D1691-387B-11D4-86E1-00E0987270B9");

        /// <summary>The FF FMS transaction request type (its name in Fdt.Communication.FF), for <see cref="IsFmsTransactionType"/>.</summary>
        internal const string FMSMessage = "FFFmsTransactionRequest";

        /// <summary>
        /// Only the first child of the root element can change; when it lacks the attribute, the
        /// returned XML is just the loaded document serialized again.
        /// </summary>
        internal static string SetReferencesInFdt1Xml(string originalXml, Guid fdtRef, Guid fmsRef)
        {
            NameTable xmlNameTable;
            XmlNamespaceManager namespaceMgr;
            XmlDocument xmlDocument;
            string xml;
            xmlNameTable = new NameTable();
            namespaceMgr = new XmlNamespaceManager(xmlNameTable);
            namespaceMgr.AddNamespace(string.Empty, "x-schema:FdtFFH1CommunicationSchema");
            namespaceMgr.AddNamespace("fdt", "x-schema:FDTDataTypesSchema.xml");
            namespaceMgr.AddNamespace("fftypes", "x-schema:FdtFFDataTypesSchema.xml");
            namespaceMgr.AddNamespace("fms", "x-schema:FdtFFFmsSchema.xml");
            xmlDocument = new XmlDocument(xmlNameTable);
            // No external resource, such as the x-schema references, is fetched while the XML
            // loads.
            xmlDocument.XmlResolver = null;
            xmlDocument.LoadXml(originalXml);
            // A root with no child elements, or an empty document, leaves the XML unchanged.
            XmlNode actionNode = xmlDocument.DocumentElement != null ? xmlDocument.DocumentElement.FirstChild : null;
            if (actionNode != null && actionNode.Attributes != null)
            {
                // GetNamedItem matches the qualified name as written, so the attribute is found
                // only when the input uses the prefix fftypes.
                var xmlAttribute = actionNode.Attributes.GetNamedItem("fftypes:communicationReference") as XmlAttribute;
                if (xmlAttribute != null)
                {
                    // Written as hex groups 8-4-4-4-12 with hyphens and no braces, in lower case.
                    xmlAttribute.Value = fmsRef.ToString("D").ToLowerInvariant();
                }
            }
            xml = xmlDocument.OuterXml;
            return xml;
        }
        /// <summary>
        /// fdt2Response must not be null. A subclass of the FF response type also matches, because
        /// the walk climbs base types until the name fits or none are left.
        /// </summary>
        internal static Guid GetFmsCommunicationReference(TransactionResponse fdt2Response)
        {
            var commRef = Guid.Empty;
            Type transactionResponseType = fdt2Response.GetType();
            while (transactionResponseType != null)
            {
                if (transactionResponseType.FullName == "Fdt.Communication.FF.FFFmsTransactionResponse")
                    break;
                transactionResponseType = transactionResponseType.BaseType;
            }
            if (transactionResponseType != null)
            {
                // The property is looked up on the matched FF type, and is read only when it has a
                // public getter returning Guid.
                var prop = transactionResponseType.GetProperty("FmsCommunicationReference");
                if (prop != null)
                {
                    var getMethod = prop.GetGetMethod();
                    if (getMethod != null && getMethod.ReturnType == typeof(Guid))
                    {
                        commRef = (Guid)getMethod.Invoke(fdt2Response, null);
                    }
                }
            }
            return commRef;
        }

        /// <summary>
        /// Works the same way as the response overload, but on the FF FMS request type.
        /// </summary>
        internal static Guid GetFmsCommunicationReference(TransactionRequest fdt2Request)
        {
            var commRef = Guid.Empty;
            Type transactionReqestType = fdt2Request.GetType();
            while (transactionReqestType != null)
            {
                if (transactionReqestType.FullName == "Fdt.Communication.FF.FFFmsTransactionRequest")
                    break;
                transactionReqestType = transactionReqestType.BaseType;
            }
            if (transactionReqestType != null)
            {
                var prop = transactionReqestType.GetProperty("FmsCommunicationReference");
                if (prop != null)
                {
                    var getMethod = prop.GetGetMethod();
                    if (getMethod != null && getMethod.ReturnType == typeof(Guid))
                    {
                        commRef = (Guid)getMethod.Invoke(fdt2Request, null);
                    }
                }
            }
            return commRef;
        }

        /// <summary>
        /// typeName is appended to the FF namespace, so FMSMessage gives
        /// Fdt.Communication.FF.FFFmsTransactionRequest. Objects that are neither requests nor
        /// responses return false without any walk.
        /// </summary>
        internal static bool IsFmsTransactionType(object fdt2Transaction, string typeName)
        {
            if ((fdt2Transaction is TransactionRequest || fdt2Transaction is TransactionResponse))
            {
                Type type = fdt2Transaction.GetType();
                var typeFullName = string.Format(CultureInfo.InvariantCulture, "Fdt.Communication.FF.{0}", typeName);
                while (type != null)
                {
                    if (type.FullName == typeFullName)
                        return true;
                    type = type.BaseType;
                }
            }
            return false;
        }
    }

}
