/*
 * Builds a scan result from a protocol string, a result state and an XML scan reply, and turns the
 * reply's entries into identification records. The constructor does all the work: it stores the
 * plain values through private setters and then, unless the state is Error, parses the XML. It
 * wraps each element under the root's first non-comment child in a ScanIdentificationInfo, which
 * also gets the parsed document and the protocol info. The getters only read what the constructor
 * set.
 */
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities.Fdt3;
using System;
using System.Collections.Generic;
using System.Xml;

namespace MelmeNix.DtmRuntime.Fdt1
{
    class ScanResultFdt1 : ScanResult, IScanResultFdt1
    {
        /// <summary>
        /// Filled only by the constructor, and stays empty for Error results.
        /// </summary>
        readonly List<IScanIdentificationInfo> m_lstScanIdenInfo;

        private string m_strXmlScanResult;
        public string XmlScanResult
        {
            get
            {
                return m_strXmlScanResult;
            }
        }

        private void SetXmlScanResult(string strXmlScanResult)
        {
            this.m_strXmlScanResult = strXmlScanResult;
        }

        private string m_strProtocolInfo;
        public string ProtocolInfo
        {
            get
            {
                return m_strProtocolInfo;
            }
        }

        private void SetProtocolInfo(string strProtocolInfo)
        {
            this.m_strProtocolInfo = strProtocolInfo;
        }

        public IScanIdentificationInfo[] ScanIdentificationInfos
        {
            get
            {
                // An empty list yields null rather than an empty array; otherwise callers get a
                // fresh copy of the list.
                if (this.m_lstScanIdenInfo.Count == 0)
                    return null;

                return this.m_lstScanIdenInfo.ToArray();
            }
        }

        private bool m_bIsProtocolIndependent;
        public bool IsProtocolIndependent
        {
            get
            {
                return this.m_bIsProtocolIndependent;
            }
        }

        private void SetIsProtocolIndependent(bool bIsProtocolIndependent)
        {
            this.m_bIsProtocolIndependent = bIsProtocolIndependent;
        }

        internal ScanResultFdt1(string strProtocolInfo, ScanResultStates scanResultState, string strXmlScanResult,
                                string strFdt1Path, bool bCommunicationChannelIsFdt3)
        {
            SetProtocolInfo(strProtocolInfo ?? throw new ArgumentNullException(nameof(strProtocolInfo)));
            ResultState = scanResultState;
            SetXmlScanResult(strFdt1Path);
            m_lstScanIdenInfo = new List<IScanIdentificationInfo>();
            // The stored flag is the inverse of the channel flag, so a true channel flag gives
            // false.
            SetIsProtocolIndependent(!bCommunicationChannelIsFdt3);

            if (scanResultState == ScanResultStates.Error) return;

            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(strXmlScanResult);
            if (xmlDoc.DocumentElement == null) return;
            XmlNode node = xmlDoc.DocumentElement.FirstChild;

            // Leading comments under the root are skipped, so for
            // <Root><!--x--><List><A/><B/></List></Root> the loop reads List and adds two records.
            while (node is XmlComment)
                node = node.NextSibling;

            if (node == null) return;

            // Each child must be an element, because the foreach cast throws on any other node
            // type.
            foreach (XmlElement scanIdentificationInfo in node)
            {
                ScanIdentificationInfo scanIdenInfo = new ScanIdentificationInfo(xmlDoc, scanIdentificationInfo, ProtocolInfo);
                m_lstScanIdenInfo.Add(scanIdenInfo);
            }
        }
    }
}
