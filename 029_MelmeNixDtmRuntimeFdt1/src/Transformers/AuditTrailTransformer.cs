/*
 * Converts an FDT1 audit trail XML string into a list of audit trail notifications. Transform
 * checks the argument, then ValidateInputXml gets a validated document and namespace manager from
 * a resolved validator and registers the fdt and datatypes prefixes. Both fields are overwritten
 * on each call, and every later XPath query depends on them, so validation must come first. Each
 * fdt:Notification element found anywhere in the document is then sent, by the local name of its
 * first child, to a builder for function-end, parameter-change or general notifications.
 */
using System;
using System.Linq;
using System.Xml;
using Fdt;
using Fdt.Frame.AuditTrail;
using MelmeNix.Runtime.Utilities.Fdt3;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Exceptions;

namespace MelmeNix.DtmRuntime.Fdt1.Transformers
{
    class AuditTrailTransformer : BaseAspectsFdt1
    {
        private readonly string m_strProtocolId;
        /// <summary>
        /// Both fields are set together by ValidateInputXml on every Transform call and read by the
        /// XPath helpers below.
        /// </summary>
        private XmlNamespaceManager m_xmlNamespaceManager;
        private XmlDocument m_xmlAuditTrailDoc;

        internal AuditTrailTransformer(IBaseAspects baseAspects, string strProtocolId)
            : base(baseAspects)
        {
            m_strProtocolId = strProtocolId;
        }

        internal FdtList<AuditTrailNotification> Transform(string xmlDoc)
        {
            // Null and empty input are told apart: null raises ArgumentNullException, and an empty
            // string raises ArgumentException.
            if (string.IsNullOrEmpty(xmlDoc))
            {
                if (xmlDoc == null) throw new ArgumentNullException(nameof(xmlDoc));
                throw new ArgumentException("Invalid argument.", nameof(xmlDoc));
            }

            var auditTrailNotifications = new FdtList<AuditTrailNotification>();

            //Validate input xml
            ValidateInputXml(xmlDoc);

            // The // axis matches notifications at any depth, and the result keeps document order.
            var auditTrailNotificationXmls = m_xmlAuditTrailDoc.SelectNodes("//fdt:Notification", m_xmlNamespaceManager);
            if (auditTrailNotificationXmls != null)
                auditTrailNotifications.AddRange(auditTrailNotificationXmls.Cast<XmlElement>().Select(NotificationXmlToAuditTrailNotification));

            return auditTrailNotifications.GetValidList();
        }

        private void ValidateInputXml(string xmlDoc)
        {
            m_xmlAuditTrailDoc = IocContainer.Resolve<IFdt1Validator>(true)
                .ValidateXmlDataDocument(xmlDoc, out m_xmlNamespaceManager);

            // The prefixes are added after validation so that queries using fdt: and datatypes:
            // resolve against this manager.
            m_xmlNamespaceManager.AddNamespace("fdt", FdtConstants.NamespaceFdt1_3);
            m_xmlNamespaceManager.AddNamespace("datatypes", FdtConstants.NamespaceFdt1_3Datatypes);
        }

        private AuditTrailNotification NotificationXmlToAuditTrailNotification(XmlElement notification)
        {
            var descriptor = notification.GetAttribute(AuditTrailConstants.DescriptorAttributeAuditTrail);
            // The first child must be an element; a comment or whitespace node there makes the
            // cast throw.
            var fdt1PayloadElement = (XmlElement)notification.FirstChild;
            var type = fdt1PayloadElement.LocalName;

            switch (type)
            {
                case "FunctionEnd":
                    return FromFunctionEnd(fdt1PayloadElement, descriptor);

                case "ParameterChange":
                    return FromParameterChange(fdt1PayloadElement);

                case "General":
                    return FromGeneral(fdt1PayloadElement, descriptor);

                // Any payload name other than the three handled ones aborts the whole Transform,
                // so one unknown notification loses the entire list.
                default: throw new DTMException(this, m_strProtocolId,
                    "Unknown audit trail notification type.");
            }

        }

        private AuditTrailNotification FromFunctionEnd(XmlElement element, string descriptor)
        {
            var functionName = element.GetAttribute(AuditTrailConstants.ValueAttributeAuditTrail);

            // ExecutionResult is fixed to Success, and nothing in the element is read for it.
            return new FunctionEndNotification
            {
                Descriptor = descriptor,
                Name = functionName,
                ExecutionResult = FunctionExecutionResultState.Success
            };
        }

        private AuditTrailNotification FromParameterChange(XmlElement element)
        {
            var parameterName = element.GetAttribute(AuditTrailConstants.ParameterNameAttributeAuditTrail);
            var parameterDescriptor = element.GetAttribute(AuditTrailConstants.DescriptorAttributeAuditTrail);
            // The old and new descriptions share the name and descriptor read from the change
            // element; only value and unit differ.
            var parameterOldDescription = new ParameterDescription { Descriptor = parameterDescriptor, Name = parameterName };
            var parameterNewDescription = new ParameterDescription { Descriptor = parameterDescriptor, Name = parameterName };

            var valueOldElement = element.SelectSingleNode("fdt:ParameterOldValue", m_xmlNamespaceManager);
            var valueNewElement = element.SelectSingleNode("fdt:ParameterNewValue", m_xmlNamespaceManager);

            // Both child elements are required: a missing one casts to null, and GetAttribute then
            // throws.
            ParseParameterChange((XmlElement)valueOldElement, parameterOldDescription);
            ParseParameterChange((XmlElement)valueNewElement, parameterNewDescription);

            return new ParameterChangeNotification(parameterOldDescription, parameterNewDescription);
        }

        private AuditTrailNotification FromGeneral(XmlElement element, string descriptor)
        {
            var message = element.GetAttribute("userMessage");

            // The user message is wrapped in a fixed prefix; a missing attribute leaves an empty
            // message after the colon.
            return new GeneralNotification
            {
                Descriptor = descriptor,
                Message = $"General audit trail notification with following message: {message}"
            };
        }

        private void ParseParameterChange(XmlElement paramaterElement, ParameterDescription paramater)
        {
            var paramaterValue = paramaterElement.GetAttribute(AuditTrailConstants.ValueAttributeAuditTrail);
            paramater.Value = paramaterValue;

            var unit = paramaterElement.SelectSingleNode("fdt:ValueUnit", m_xmlNamespaceManager);
            paramater.Unit = GetUnit((XmlElement)unit);
        }

        private string GetUnit(XmlElement unit)
        {
            // Null results from either a missing ValueUnit element or a missing datatypes:value
            // attribute, so Unit may be null while Value is set.
            if (unit == null)
                return null;

            var unitValue = unit.SelectSingleNode("@datatypes:value", m_xmlNamespaceManager);
            return unitValue == null ? null : unitValue.Value;
        }
    }
}
