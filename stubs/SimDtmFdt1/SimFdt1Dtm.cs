// Stand-in FDT 1.2 DTMs: what both stand-in DTMs (COM objects of FDT 1.2 DTMs) do for the FDT 1.2 runtime.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;
using System.Xml.Linq;
using Ralronex.COMInterop;
using Ralronex.Fdt100;

namespace SimDtmFdt1
{
    /// <summary>
    /// An FDT 1.2 DTM as the runtime starts it: created by ProgID, initialised (IPersistStreamInit.InitNew or Load),
    /// given its system tag and container (Environment), InitNew with the device type, Config, and released
    /// (PrepareToRelease, answered through the container's IDtmEvents). It describes itself (IDtmInformation: one
    /// device type), keeps its parameters in its own store (saved to and loaded from the runtime's stream) and
    /// offers them as DTM parameter XML (IDtmParameter), its tag in it too. The device type carries its id, classification
    /// and name under the attribute names of both of the runtime's readers (the catalog builder's and the type info
    /// provider's). A function with a user interface names its ActiveX control (IDtmActiveXInformation).
    /// </summary>
    public abstract class SimFdt1Dtm : IDtm, IDtmInformation, IDtmParameter, IDtmActiveXInformation, UCOMIPersistStreamInit
    {
        public const string DataTypesNamespace = "x-schema:FDTDataTypesSchema.xml";
        public const string DescriptionNamespace = "http://www.fdt-jip.org/dtmDescription/1.2";
        public const string FunctionsNamespace = "http://www.hartcomm.org/fdtbase/datatypes/fdt-dtm-functions";

        private static readonly List<SimFdt1Dtm> instances = new List<SimFdt1Dtm>();
        private readonly Dictionary<string, string> parameters = new Dictionary<string, string>();
        private bool dirty;

        protected SimFdt1Dtm()
        {
            lock (instances)
            {
                instances.Add(this);
            }
        }

        /// <summary>The stand-in DTMs that the runtime created in this process.</summary>
        public static IList<SimFdt1Dtm> Instances
        {
            get { lock (instances) { return instances.ToList(); } }
        }

        public string SystemTag { get; private set; }

        public bool Released { get; private set; }

        protected IFdtContainer Container { get; private set; }

        protected IDtmEvents Events
        {
            get { return Container as IDtmEvents; }
        }

        /// <summary>The device type: its id, name, classification, and the bus's protocols with their support level.</summary>
        protected abstract Guid DeviceTypeId { get; }

        protected abstract string DeviceTypeName { get; }

        protected abstract string Classification { get; }

        protected abstract string ProtocolSupport { get; }

        /// <summary>The parameters and their values when the DTM is made new.</summary>
        protected abstract IEnumerable<KeyValuePair<string, string>> InitialParameters { get; }

        public string Get(string id)
        {
            lock (parameters)
            {
                string value;
                return parameters.TryGetValue(id, out value) ? value : null;
            }
        }

        /// <summary>A parameter's id when its value changed.</summary>
        public event Action<string> Changed;

        /// <summary>Sets a parameter; a change the DTM makes (its user interface, upload, a function) it reports to its container.</summary>
        public void Set(string id, string value)
        {
            if (Store(id, value))
            {
                Events?.OnParameterChanged(SystemTag, id);
            }
        }

        /// <summary>Stores a parameter's value; true when it changed.</summary>
        private bool Store(string id, string value)
        {
            bool changed;
            lock (parameters)
            {
                changed = Get(id) != value;
                dirty |= changed;
                parameters[id] = value;
            }
            if (changed)
            {
                Changed?.Invoke(id);
            }
            return changed;
        }

        public IList<KeyValuePair<string, string>> Parameters
        {
            get { lock (parameters) { return parameters.ToList(); } }
        }

        // IDtm

        public bool Environment(string systemTag, IFdtContainer container)
        {
            SystemTag = systemTag;
            Container = container;
            return true;
        }

        public bool InitNew(string deviceType)
        {
            return true;
        }

        public bool Config(string userInfo)
        {
            return true;
        }

        /// <summary>Online: here (the communication DTM at the root, whose bus is simulated) without a connection.</summary>
        public virtual bool SetCommunication(IFdtCommunication communication)
        {
            Events?.OnOnlineStateChanged(SystemTag, true);
            return true;
        }

        public bool PrepareToRelease()
        {
            Released = true;
            Events?.OnPreparedToRelease(SystemTag);
            return true;
        }

        public virtual bool PrepareToReleaseCommunication()
        {
            Events?.OnOnlineStateChanged(SystemTag, false);
            Events?.OnPreparedToReleaseCommunication(SystemTag);
            return true;
        }

        public virtual bool ReleaseCommunication()
        {
            return true;
        }

        public bool PrepareToDelete()
        {
            return true;
        }

        public bool SetLanguage(int languageId)
        {
            return true;
        }

        public abstract string GetFunctions(string operationState);

        public abstract bool InvokeFunctionRequest(string invokeId, string functionCall);

        public bool PrivateDialogEnabled(bool enabled)
        {
            return true;
        }

        // IDtmInformation: the FDT 1.2 DTM description with its one device type

        public string GetInformation()
        {
            XNamespace fdt = DescriptionNamespace, types = DataTypesNamespace;
            var id = DeviceTypeId.ToString("B").ToUpperInvariant();
            var version = new XElement(fdt + "VersionInformation", new XAttribute("name", GetType().Name), new XAttribute("vendor", "Simulation"), new XAttribute("version", "1.0"), new XAttribute("date", "2026-12-15"));
            return new XElement(fdt + "FDT", new XAttribute(XNamespace.Xmlns + "fdt", types),
                new XElement(fdt + "DtmInfo", version, new XElement(types + "FdtVersion", new XAttribute("FdtMajorVersion", 1), new XAttribute("FdtMinorVersion", 2), new XAttribute("FdtMicroVersion", 1))),
                new XElement(fdt + "DtmDeviceTypes",
                    new XElement(fdt + "DtmDeviceType", new XAttribute("dtmDevTypeID", id), new XAttribute("deviceTypeID", id), new XAttribute("classificationId", Classification), new XAttribute("classification", Classification), new XAttribute("manufacturerId", "SIM"), new XAttribute("subDeviceType", GetType().Name),
                        new XElement(fdt + "VersionInformation", new XAttribute("name", DeviceTypeName), new XAttribute("productVariant", DeviceTypeName), new XAttribute("vendor", "Simulation"), new XAttribute("version", "1.0"), new XAttribute("date", "2026-12-15")),
                        new XElement(fdt + "SupportedLanguages", new XElement(fdt + "LanguageId", new XAttribute("languageId", 1033))),
                        new XElement(fdt + "BusCategories", SimBus1.Protocols.Select(p =>
                            new XElement(fdt + "BusCategory", new XAttribute("busCategory", p.Key.ToString("B").ToUpperInvariant()), new XAttribute("busCategoryName", p.Value),
                                new XElement(fdt + "CommunicationTypeEntry", new XAttribute("communicationType", ProtocolSupport))))))))
                .ToString(SaveOptions.DisableFormatting);
        }

        // IDtmParameter: the parameters as DTM parameter XML as the runtime reads it: the tag in DeviceDTMInformation,
        // the channels in DEVICE-LIST (Listentry with ChannelID and its BusProtocol), the others as Parameter

        public string GetParameters(string parameterPath)
        {
            return new XElement("FDT",
                new XElement("DeviceDTMInformation", new XAttribute("Tag", Get("Tag") ?? string.Empty)),
                new XElement("DEVICE-LIST", ChannelIds.Select(c => new XElement("Listentry", new XAttribute("ChannelID", c),
                    SimBus1.Protocols.Select(p => new XElement("BusProtocol", new XAttribute("ProtocolId", p.Key.ToString("B").ToUpperInvariant()), new XAttribute("ProtocolName", p.Value)))))),
                Parameters.Select(p => new XElement("Parameter", new XAttribute("id", p.Key), new XAttribute("value", p.Value))))
                .ToString(SaveOptions.DisableFormatting);
        }

        /// <summary>Takes the parameters and the tag of the document; a document with an empty tag is refused (false).</summary>
        public bool SetParameters(string parameterPath, string xmlDocument)
        {
            var document = XElement.Parse(xmlDocument);
            var tag = (string)document.Element("DeviceDTMInformation")?.Attribute("Tag");
            if (tag == string.Empty)
            {
                return false;
            }
            foreach (var parameter in document.Elements("Parameter"))
            {
                Store((string)parameter.Attribute("id"), (string)parameter.Attribute("value"));
            }
            if (tag != null)
            {
                Store("Tag", tag);
            }
            return true;
        }

        // IDtmActiveXInformation

        /// <summary>The ProgID of the control that a function call opens (null: the function has no user interface).</summary>
        public virtual string GetActiveXProgId(string functionCall)
        {
            return null;
        }

        /// <summary>A user interface of the DTM has closed: the container learns it (IDtmEvents.OnApplicationClosed).</summary>
        public void OnUserInterfaceClosed(string invokeId)
        {
            Events?.OnApplicationClosed(invokeId);
        }

        /// <summary>The ids of the DTM's channels (none: a device DTM).</summary>
        protected virtual IEnumerable<string> ChannelIds
        {
            get { return Enumerable.Empty<string>(); }
        }

        // IPersistStreamInit: the parameter store as "id=value" lines, after its length

        public void GetClassID(out Guid pClassID)
        {
            pClassID = GetType().GUID;
        }

        public int IsDirty()
        {
            return dirty ? 0 : 1;
        }

        public void Load(UCOMIStream pStm)
        {
            var length = new byte[4];
            pStm.Read(length, 4, IntPtr.Zero);
            var data = new byte[BitConverter.ToInt32(length, 0)];
            pStm.Read(data, data.Length, IntPtr.Zero);
            lock (parameters)
            {
                parameters.Clear();
                foreach (var line in Encoding.UTF8.GetString(data).Split('\n').Where(l => l.Contains("=")))
                {
                    parameters[line.Substring(0, line.IndexOf('='))] = line.Substring(line.IndexOf('=') + 1);
                }
                dirty = false;
            }
        }

        public void Save(UCOMIStream pStm, bool fClearDirty)
        {
            var data = Encoding.UTF8.GetBytes(string.Join("\n", Parameters.Select(p => p.Key + "=" + p.Value)));
            pStm.Write(BitConverter.GetBytes(data.Length), 4, IntPtr.Zero);
            pStm.Write(data, data.Length, IntPtr.Zero);
            dirty &= !fClearDirty;
        }

        public void GetSizeMax(out long pCbSize)
        {
            pCbSize = 4 + Encoding.UTF8.GetByteCount(string.Join("\n", Parameters.Select(p => p.Key + "=" + p.Value)));
        }

        public void InitNew()
        {
            lock (parameters)
            {
                parameters.Clear();
                foreach (var parameter in InitialParameters)
                {
                    parameters.Add(parameter.Key, parameter.Value);
                }
                dirty = true;
            }
        }

        /// <summary>An FDT 1.2 functions document (DTM functions XML) with the given functions and the id of the default one.</summary>
        protected static string FunctionsXml(int? defaultFunctionId, params XElement[] functions)
        {
            XNamespace fdt = FunctionsNamespace;
            foreach (var element in functions.SelectMany(f => f.DescendantsAndSelf()))
            {
                element.Name = fdt + element.Name.LocalName;
            }
            return new XElement(fdt + "FDT", defaultFunctionId == null ? null : new XAttribute("defaultFunctionId", defaultFunctionId), new XElement(fdt + "Functions", functions)).ToString(SaveOptions.DisableFormatting);
        }
    }
}
