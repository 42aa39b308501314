// Stand-in FDT 1.2 DTMs: the device DTM (COM object of an FDT 1.2 device DTM) for the simulated device on SimBus1.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Threading;
using System.Xml.Linq;
using Ralronex.Fdt100;

namespace SimDtmFdt1
{
    /// <summary>
    /// The device DTM "Simulated temperature transmitter (FDT 1.2)". It keeps the device's parameters in its own
    /// store; online (SetCommunication) it connects through its parent's channel to the device at its bus address
    /// (parameter BusAddress), on the first of the bus's protocols that the channel names, and reports the online state
    /// to its container. The channel's answers come through IFdtCommunicationEvents, before or after the request
    /// returned; a request waits for its answer. Upload reads each parameter but the tag from the device (the DTM keeps
    /// the tag the frame gives it), download writes each to it (telegrams through the channel). Functions: "Load factory
    /// values" (command, sets the store's unit and damping to the factory values), "Parameter report" (printable: writes
    /// the store's parameters into a text file in the temporary folder, as its documentation lists them) and the
    /// parameter user interface, the default function (its ActiveX control <see cref="SimDeviceFdt1Ui"/>).
    /// </summary>
    [ComVisible(true)]
    [ProgId(ProgIdName)]
    [Guid("5E1B0501-7A3C-4D2B-9F61-51D0B0500020")]
    public class SimDeviceFdt1Dtm : SimFdt1Dtm, IDtmOnlineParameter, IDtmDocumentation, IDtmOnlineDiagnosis, IFdtCommunicationEvents
    {
        public const string ProgIdName = "SimDtmFdt1.Device";
        public const string DocumentationNamespace = "x-schema:DTMDocumentationSchema.xml";
        public const int FactoryValuesFunctionId = 1;
        public const int ReportFunctionId = 2;
        public const int ParameterFunctionId = 3;
        public static readonly Guid DeviceTypeIdValue = new Guid("5E1B0501-7A3C-4D2B-9F61-51D0B0500021");

        private static readonly string[] DeviceParameters = { "Tag", "Unit", "LowerRange", "UpperRange", "Damping" };
        private static readonly TimeSpan AnswerTimeout = TimeSpan.FromSeconds(10);
        private readonly ManualResetEvent answered = new ManualResetEvent(false);
        private IFdtCommunication communication;
        private string communicationReference;
        private string lastResponse;

        protected override Guid DeviceTypeId
        {
            get { return DeviceTypeIdValue; }
        }

        protected override string DeviceTypeName
        {
            get { return "Simulated temperature transmitter (FDT 1.2)"; }
        }

        protected override string Classification
        {
            get { return "temperature"; }
        }

        protected override string ProtocolSupport
        {
            get { return "runtimeRequired"; }
        }

        protected override IEnumerable<KeyValuePair<string, string>> InitialParameters
        {
            get
            {
                return new Dictionary<string, string>
                {
                    { "Tag", "TT-NEW" }, { "Unit", "degC" }, { "LowerRange", "0" }, { "UpperRange", "100" }, { "Damping", "0" }, { "BusAddress", FreeAddress() }
                };
            }
        }

        public bool IsOnline
        {
            get { return communicationReference != null; }
        }

        public int BusAddress
        {
            get { return int.Parse(Get("BusAddress") ?? "1", CultureInfo.InvariantCulture); }
        }

        /// <summary>A new DTM's bus address: the lowest from 1 on that no other device DTM of this process (not released) has.</summary>
        private string FreeAddress()
        {
            var used = Instances.OfType<SimDeviceFdt1Dtm>().Where(d => d != this && !d.Released).Select(d => d.Get("BusAddress")).ToList();
            int address = 1;
            while (used.Contains(address.ToString(CultureInfo.InvariantCulture)))
            {
                address++;
            }
            return address.ToString(CultureInfo.InvariantCulture);
        }

        // online: connect through the parent's channel

        public override bool SetCommunication(IFdtCommunication communication)
        {
            this.communication = communication;
            var supported = communication.GetSupportedProtocols() ?? string.Empty;
            var protocol = SimBus1.Protocols.Select(p => p.Key).FirstOrDefault(p => supported.IndexOf(p.ToString("D"), StringComparison.OrdinalIgnoreCase) >= 0);
            if (Request(() => communication.ConnectRequest(this, Guid.NewGuid().ToString(), (protocol == Guid.Empty ? SimBus1.ProtocolId : protocol).ToString("B"), SimBus1.Xml("ConnectRequest", "busAddress", BusAddress))) != "ConnectResponse")
            {
                return false;
            }
            communicationReference = SimBus1.Attribute(lastResponse, "communicationReference");
            Events?.OnOnlineStateChanged(SystemTag, true);
            return true;
        }

        public override bool PrepareToReleaseCommunication()
        {
            if (communicationReference != null)
            {
                Request(() => communication.DisconnectRequest(Guid.NewGuid().ToString(), OnConnection("DisconnectRequest")));
                communicationReference = null;
                Events?.OnOnlineStateChanged(SystemTag, false);
            }
            Events?.OnPreparedToReleaseCommunication(SystemTag);
            return true;
        }

        public override bool ReleaseCommunication()
        {
            communication = null;
            return true;
        }

        // IDtmOnlineParameter

        public bool UploadRequest(string invokeId, string parameterPath)
        {
            if (!IsOnline)
            {
                return false;
            }
            bool success = true;
            foreach (var id in DeviceParameters.Where(id => id != "Tag"))
            {
                var value = Transact("READ " + id);
                success &= value != null && value != "ERROR";
                if (value != null && value != "ERROR")
                {
                    Set(id, value);
                }
            }
            Events?.OnUploadFinished(invokeId, success);
            return true;
        }

        public bool DownloadRequest(string invokeId, string parameterPath)
        {
            if (!IsOnline)
            {
                return false;
            }
            bool success = DeviceParameters.Aggregate(true, (ok, id) => Transact("WRITE " + id + "=" + Get(id)) == "OK" && ok);
            Events?.OnDownloadFinished(invokeId, success);
            return true;
        }

        public bool CancelAction(string invokeId)
        {
            return false;
        }

        // functions

        public override string GetFunctions(string operationState)
        {
            return FunctionsXml(ParameterFunctionId,
                new XElement("Function", new XAttribute("functionId", FactoryValuesFunctionId), new XAttribute("label", "Load factory values"), new XAttribute("help", "Sets unit and damping to the factory values")),
                new XElement("Function", new XAttribute("functionId", ReportFunctionId), new XAttribute("label", "Parameter report"), new XAttribute("help", "The parameters of the DTM"), new XAttribute("printable", "1")),
                new XElement("Functions", new XAttribute("label", "Parameters"), new XAttribute("help", "The parameters of the DTM"),
                    new XElement("StandardFunction", new XAttribute("functionId", ParameterFunctionId), new XAttribute("help", "Shows and edits the parameters of the DTM"))));
        }

        public override bool InvokeFunctionRequest(string invokeId, string functionCall)
        {
            switch (FunctionId(functionCall))
            {
                case FactoryValuesFunctionId:
                    Set("Unit", "degC");
                    Set("Damping", "0");
                    break;
                case ReportFunctionId:
                    File.WriteAllLines(Path.Combine(Path.GetTempPath(), "SimDtmFdt1-" + SystemTag.Trim('{', '}') + ".txt"),
                        new[] { "Parameter report " + Get("Tag") }.Concat(Parameters.Select(p => p.Key + "=" + p.Value)));
                    break;
                default:
                    return false;
            }
            Events?.OnInvokedFunctionFinished(invokeId, true);
            return true;
        }

        public override string GetActiveXProgId(string functionCall)
        {
            return FunctionId(functionCall) == ParameterFunctionId ? SimDeviceFdt1Ui.ProgIdName : null;
        }

        // IDtmDocumentation: the report of the parameter store

        public string GetDocumentation(string functionCall)
        {
            XNamespace fdt = DocumentationNamespace;
            return new XElement(fdt + "FDT",
                new XElement(fdt + "Documentation", new XAttribute("title", "Parameter report " + (Get("Tag") ?? string.Empty)),
                    Parameters.Select(p => new XElement(fdt + "Parameter", new XAttribute("name", p.Key), new XAttribute("value", p.Value)))))
                .ToString(SaveOptions.DisableFormatting);
        }

        // IDtmOnlineDiagnosis: ok when the device answers every parameter, error when it refuses one, notpresent without answer

        public string GetDeviceStatus()
        {
            var answers = DeviceParameters.Select(id => IsOnline ? Transact("READ " + id) : null).ToList();
            XNamespace fdt = "x-schema:DTMDeviceStatusSchema.xml";
            return new XElement(fdt + "FDT", new XElement(fdt + "DeviceStatus", answers.Contains(null) ? "notpresent" : answers.Contains("ERROR") ? "error" : "ok"))
                .ToString(SaveOptions.DisableFormatting);
        }

        // IFdtCommunicationEvents: the channel's answers

        public void OnConnectResponse(string invokeId, string response)
        {
            Answer(response);
        }

        public void OnTransactionResponse(string invokeId, string response)
        {
            Answer(response);
        }

        public void OnDisconnectResponse(string invokeId, string response)
        {
            Answer(response);
        }

        private void Answer(string response)
        {
            lastResponse = response;
            answered.Set();
        }

        public void OnAbort(string communicationReference)
        {
            this.communicationReference = null;
            Events?.OnOnlineStateChanged(SystemTag, false);
        }

        /// <summary>The functionId of a function call: the first functionId attribute in it.</summary>
        private static int FunctionId(string functionCall)
        {
            var attribute = XElement.Parse(functionCall).DescendantsAndSelf().Attributes().FirstOrDefault(a => a.Name.LocalName == "functionId");
            int id;
            return attribute != null && int.TryParse(attribute.Value, NumberStyles.Integer, CultureInfo.InvariantCulture, out id) ? id : -1;
        }

        /// <summary>A telegram to the device; its answer (null: no answer).</summary>
        private string Transact(string telegram)
        {
            return Request(() => communication.TransactionRequest(Guid.NewGuid().ToString(), OnConnection("TransactionRequest", "data", telegram))) == "TransactionResponse"
                ? SimBus1.Attribute(lastResponse, "data") : null;
        }

        /// <summary>
        /// A request on the connection: the element with the communication reference and the given attributes; it names
        /// the connection in an application element too (CommunicationReference, upper case), where the FDT1-from-2
        /// interop (025) looks for it.
        /// </summary>
        private string OnConnection(string element, params object[] nameValuePairs)
        {
            var xml = XElement.Parse(SimBus1.Xml(element, new object[] { "communicationReference", communicationReference }.Concat(nameValuePairs).ToArray()));
            xml.Elements().First().Add(new XElement(XName.Get("application", SimBus1.Namespace), new XAttribute("CommunicationReference", communicationReference.ToUpperInvariant())));
            return xml.ToString(SaveOptions.DisableFormatting);
        }

        /// <summary>Makes a request of the channel and waits for its answer; the name of the answer's element (null: refused or no answer).</summary>
        private string Request(Func<bool> request)
        {
            lastResponse = null;
            answered.Reset();
            return communication != null && request() && answered.WaitOne(AnswerTimeout) && lastResponse != null ? SimBus1.Element(lastResponse) : null;
        }
    }
}
