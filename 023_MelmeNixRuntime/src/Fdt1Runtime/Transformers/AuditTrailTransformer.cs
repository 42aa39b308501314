using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml;

namespace MelmeNix.Runtime.Fdt1Runtime.Transformers
{
    /// <summary>
    /// This class is used to transform audit trail messages.
    /// </summary>
    internal class AuditTrailTransformer : BaseAspects
    {
        #region Constants

        /// <summary>
        /// An expression for query the AuditTrailEvent node in audit trail messages.
        /// </summary>
        private const string XpathAuditTrailEvent = "/ns:FDT/ns:AuditTrailEvent";

        #endregion

        #region Fields

        /// <summary>
        /// The DTM ID.
        /// </summary>
        private readonly string _dtmId;

        /// <summary>
        /// The XmlNamespaceManager for parsing.
        /// </summary>
        private XmlNamespaceManager _namespaceManager;
        /// <summary>
        /// The XmlDocument for parsing.
        /// </summary>
        private XmlDocument _xmlDoc;
        #endregion

        #region Constructors

        /// <summary>
        /// Initializes a new instance of the AuditTrailTransformer class.
        /// </summary> 
        /// <param name="baseAspects">The BaseAspects contains common parameters.</param>
        /// <param name="dtmId">The DTM ID.</param>
        internal AuditTrailTransformer(BaseAspects baseAspects, string dtmId)
            : base(baseAspects)
        {
            this._dtmId = dtmId;
        }

        #endregion

        #region Interfaces

        /// <summary>
        /// Transforms the log entry which is return by DTM getLogEntry method to
        /// a Fdt compliant List of related AuditTrailNotification items. 
        /// </summary>
        /// <param name="logEntry">
        /// The audit trail log entry. This XML should generate by DTM.
        /// </param>
        /// <returns>The translation result.</returns>
        /// <exception cref="ArgumentException">
        /// The logEntry is empty string.
        /// </exception>
        /// <exception cref="ArgumentNullException">
        /// The logEntry is null.
        /// </exception>
        internal Fdt.FdtList<Fdt.Frame.AuditTrail.AuditTrailNotification> Transform(string logEntry)
        {
            // Null and empty input are split so callers get ArgumentNullException for null and
            // ArgumentException for "", matching the documented contract.
            if (string.IsNullOrEmpty(logEntry))
            {
                if (logEntry == null)
                {
                    throw new ArgumentNullException("logEntry");
                }

                throw new ArgumentException("The audit trail XML should not be empty string.", "logEntry");
            }

            var resultList = new Fdt.FdtList<Fdt.Frame.AuditTrail.AuditTrailNotification>();
            // The DOM and namespace manager are rebuilt on every call and kept in fields, so the
            // private helpers below read the state of the latest Transform call; one instance must
            // not be used by two threads at once.
            this.BuildDom(logEntry);

            // The XPath is absolute and prefixed with "ns", so only AuditTrailEvent elements that
            // are direct children of the FDT root in the audit trail schema namespace match.
            var eventNodes = this._xmlDoc.SelectNodes(AuditTrailTransformer.XpathAuditTrailEvent, this._namespaceManager);
            if (eventNodes != null)
            {
                // Each event maps to exactly one notification, in document order; any event that
                // fails to transform throws and aborts the whole list rather than skipping that
                // entry.
                resultList.AddRange(eventNodes.Cast<XmlElement>().Select(this.TransformEvent));
            }

            // The list is passed through GetValidList before return, so callers get whatever that
            // helper yields for an empty result rather than the raw list.
            return MelmeNix.Runtime.ComponentImplementation.Utilities.FdtDatatypeHelper.GetValidList(resultList);
        }

        #endregion

        #region Private Method

        /// <summary>
        /// Build the XmlDocument and XmlNamespaceManager related fields.
        /// </summary>
        /// <param name="logEntry">
        /// The log entry which contains audit trail information.
        /// </param>
        private void BuildDom(string logEntry)
        {
            // The validator creates the namespace manager, so the prefixes must be added after
            // this call; adding them earlier would target a manager that is then replaced.
            this._xmlDoc = this.FDTValidator.ValidateXmlDataDocument(logEntry, out this._namespaceManager);
            // The "ns" and "fdt" prefixes are what every XPath and GetAttribute call in this class
            // relies on; renaming either breaks all lookups.
            this._namespaceManager.AddNamespace("ns", "x-schema:DTMAuditTrailSchema.xml");
            this._namespaceManager.AddNamespace("fdt", "x-schema:FDTDataTypesSchema.xml");
        }

        /// <summary>
        /// Transforms the event element to a <see cref="Fdt.Frame.AuditTrail.AuditTrailNotification"/> instance.
        /// </summary> 
        /// <param name="eventElement">The element which has AuditTrailEvent node name.</param>
        /// <returns>The transformed <see cref="Fdt.Frame.AuditTrail.AuditTrailNotification"/> instance.</returns>
        /// <exception cref="MelmeNix.Runtime.Exceptions.DTMException">
        /// Any error occurs.
        /// </exception>
        private Fdt.Frame.AuditTrail.AuditTrailNotification TransformEvent(XmlElement eventElement)
        {
            // GetAttribute returns an empty string, not null, when the descriptor attribute is
            // absent, so the descriptor passed on is never null.
            string descriptor = eventElement.GetAttribute("fdt:descriptor");

            // Only the first child is inspected and cast to XmlElement, so a leading comment,
            // whitespace or text node throws an InvalidCastException instead of the DTMException
            // below, and an empty event element throws a NullReferenceException.
            var auditNode = (XmlElement)eventElement.FirstChild;

            // LocalName is matched, so the namespace prefix used in the XML does not affect which
            // branch is taken.
            switch (auditNode.LocalName)
            {
                case "AuditTrailFunctionEvent":
                    return this.TransformFunctionEvent(auditNode, descriptor);
                case "AuditTrailVariableEvent":
                    // Variable events take their descriptor from their own element, not from the
                    // parent AuditTrailEvent, unlike function and status events.
                    return this.TransformVariableEvent(auditNode);
                case "AuditTrailDeviceStatusEvent":
                    return this.TransformDeviceStatusEvent(auditNode, descriptor);
                default:
                    // Any other element name fails the whole Transform call with this exception,
                    // tagged with the DTM ID given at construction.
                    throw new MelmeNix.Runtime.Exceptions.DTMException(this, this._dtmId, "Invalid Audit Trail element.");
            }
        }

        /// <summary>
        /// Transforms the function event element to a <see cref="Fdt.Frame.AuditTrail.AuditTrailNotification"/> instance.
        /// </summary> 
        /// <param name="eventElement">The element which has AuditTrailFunctionEvent node name.</param>
        /// <param name="descriptor">
        /// The descriptor attribute of the parent element. This paramerter could not be null or empty.
        /// </param>
        /// <returns>The transformed <see cref="Fdt.Frame.AuditTrail.AuditTrailNotification"/> instance.</returns>
        private Fdt.Frame.AuditTrail.AuditTrailNotification TransformFunctionEvent(XmlElement eventElement, string descriptor)
        {
            string name = eventElement.GetAttribute("fdt:display");
            // Every function event is reported as Succeeded, because the audit trail XML carries
            // no result for it.
            var result = new Fdt.Frame.AuditTrail.FunctionEndNotification
                             {
                                 Descriptor = descriptor,
                                 Name = name,
                                 ExecutionResult = Fdt.Frame.AuditTrail.FunctionExecutionResultState.Succeeded
                             };
            return result;
        }

        /// <summary>
        /// Transforms the variable event element to a <see cref="Fdt.Frame.AuditTrail.AuditTrailNotification"/> instance.
        /// </summary> 
        /// <param name="eventElement">The element which has AuditTrailVariableEvent node name.</param>
        /// <returns>The transformed <see cref="Fdt.Frame.AuditTrail.AuditTrailNotification"/> instance.</returns>
        private Fdt.Frame.AuditTrail.AuditTrailNotification TransformVariableEvent(XmlElement eventElement)
        {
            string name = eventElement.GetAttribute("fdt:name");
            string descriptor = eventElement.GetAttribute("fdt:descriptor");

            // Old and new descriptions start with the same name and descriptor; only Value and
            // Unit differ, and they are filled in from ChangedFrom and ChangedTo.
            var oldParameter = new Fdt.Frame.AuditTrail.ParameterDescription
                                   {
                                       Descriptor = descriptor,
                                       Name = name
                                   };
            var newParameter = new Fdt.Frame.AuditTrail.ParameterDescription
                                   {
                                       Descriptor = descriptor,
                                       Name = name
                                   };
            XmlNode changedFrom = eventElement.SelectSingleNode("ns:ChangedFrom/ns:AuditTrailVariable", this._namespaceManager);
            XmlNode changedTo = eventElement.SelectSingleNode("ns:ChangedTo/ns:AuditTrailVariable", this._namespaceManager);
            // Both ChangedFrom and ChangedTo must be present; a missing one yields a null element,
            // and TransformVarialbe then throws a NullReferenceException.
            this.TransformVarialbe((XmlElement)changedFrom, oldParameter);
            this.TransformVarialbe((XmlElement)changedTo, newParameter);

            var result = new Fdt.Frame.AuditTrail.ParameterChangeNotification(oldParameter, newParameter);
            return result;
        }

        /// <summary>
        /// Transforms the device status event element to a <see cref="Fdt.Frame.AuditTrail.AuditTrailNotification"/> instance.
        /// </summary> 
        /// <param name="eventElement">The element which has AuditTrailDeviceStatusEvent node name.</param>
        /// <param name="descriptor">
        /// The descriptor attribute of the parent element. This paramerter could not be null or empty.
        /// </param>
        /// <returns>The transformed <see cref="Fdt.Frame.AuditTrail.AuditTrailNotification"/> instance.</returns>
        private Fdt.Frame.AuditTrail.AuditTrailNotification TransformDeviceStatusEvent(XmlElement eventElement, string descriptor)
        {
            string status = eventElement.GetAttribute("fdt:statusFlag");
            var result = new Fdt.Frame.AuditTrail.GeneralNotification
            {
                Descriptor = descriptor,
                Message = string.Format("Device Status: {0}.", status)
            };

            return result;
        }

        /// <summary>
        /// Transforms the variable element to a <see cref="Fdt.Frame.AuditTrail.ParameterDescription"/> instance.
        /// </summary> 
        /// <param name="variableElement">The element which has AuditTrailVariable node name.</param>
        /// <param name="parameter">The specified <see cref="Fdt.Frame.AuditTrail.ParameterDescription"/> instance.</param>
        private void TransformVarialbe(XmlElement variableElement, Fdt.Frame.AuditTrail.ParameterDescription parameter)
        {
            // An absent display attribute sets Value to an empty string, not null.
            string value = variableElement.GetAttribute("fdt:display");
            parameter.Value = value;

            // The Unit element is optional; when it is absent, Unit stays null.
            XmlNode unitElement = variableElement.SelectSingleNode("fdt:Unit", this._namespaceManager);
            parameter.Unit = this.TransformUnit((XmlElement)unitElement);
        }

        /// <summary>
        /// Transforms the unit element to a string instance.
        /// </summary>
        /// <param name="unitElement">The XmlElement which is return by DTM.</param>
        /// <returns>The transformed unit string.</returns>
        private string TransformUnit(XmlElement unitElement)
        {
            if (unitElement == null)
            {
                return null;
            }

            // Only the name attribute of the first enumerator entry is used as the unit text; any
            // other unit form yields null.
            XmlNode node = unitElement.SelectSingleNode("fdt:EnumeratorVariable/fdt:Variable/fdt:EnumeratorEntry/@name", this._namespaceManager);
            if (node != null)
            {
                return node.Value;
            }
            return null;
        }
        #endregion
    }
}
