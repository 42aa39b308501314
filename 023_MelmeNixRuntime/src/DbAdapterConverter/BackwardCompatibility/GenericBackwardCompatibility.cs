/*
 * Wraps objects of unknown type behind the typed legacy database interfaces by calling their
 * members through reflection. GenericBase finds the implementation's interface by name and
 * resolves methods, properties and indexers on it, falling back to the interfaces it inherits.
 * Each Generic wrapper forwards its members by name and wraps returned objects in the matching
 * wrapper. The adapter yields project records, project records yield DTM and topology tables, and
 * tables yield records. Results are cast to the interface's return types, so a returned value of
 * another type fails with an InvalidCastException.
 */
using System;
using System.Collections.Generic;
using MelmeNix.References;

namespace MelmeNix.Runtime.DbAdapterConverter.BackwardCompatibility
{
    /// <summary>
    /// Holds the wrapped object, its runtime type and the interface named at construction, which
    /// every lookup below goes through.
    /// </summary>
    internal class GenericBase
    {
        public GenericBase(object implementation, string interfaceName)
        {
            Implementation = implementation;
            Type = implementation.GetType();
            // GetInterface matches by interface name only, so any interface of that name declared
            // by the implementation is accepted, whatever assembly it comes from.
            IfcType = Type.GetInterface(interfaceName);
        }

        public object Implementation { get; private set; }
        public Type Type { get; private set; }
        public Type IfcType { get; private set; }

        /// <summary>
        /// Resolves methodName on IfcType first and then on the interfaces it inherits, because
        /// GetMethod on an interface type does not search inherited interfaces; the first match
        /// wins. Arguments are passed in the array as given, and Invoke writes out or ref parameter
        /// values back into that array.
        /// </summary>
        public object InvokeMethod(string methodName, object[] arguments)
        {
            System.Reflection.MethodInfo methodInfo = IfcType.GetMethod(methodName);

            if (methodInfo == null)
            {//if not find a public method -> try to find it in the interface list
                Type[] ifcList = IfcType.GetInterfaces();
                foreach (Type type in ifcList)
                {
                    methodInfo = type.GetMethod(methodName);
                    if (methodInfo != null)
                        break;
                }
            }

            if (methodInfo == null)
            {
                string errorMessage = string.Format(System.Globalization.CultureInfo.InvariantCulture,
                    "Could not get method {0} from type {1}", methodName ?? "(null)", IfcType != null ? IfcType.ToString() : "(null)");
                throw new InvalidOperationException(errorMessage);
            }
            System.Reflection.ParameterInfo[] parameterInfos = methodInfo.GetParameters();

            // Checked before invoking, so a wrong count gives an InvalidOperationException instead
            // of the TargetParameterCountException Invoke would raise.
            if (parameterInfos.Length != arguments.Length)
                throw new InvalidOperationException();

            return methodInfo.Invoke(Implementation, arguments);
        }

        /// <summary>
        /// Uses the same lookup order as InvokeMethod, then calls the property's public getter on
        /// the implementation.
        /// </summary>
        public object InvokeGetProperty(string propertyName)
        {
            System.Reflection.PropertyInfo propertyInfo = IfcType.GetProperty(propertyName);

            if (propertyInfo == null)
            {//if not find a public property -> try to find it in the interface list
                foreach (Type type in IfcType.GetInterfaces())
                {
                    propertyInfo = type.GetProperty(propertyName);
                    if (propertyInfo != null)
                        break;
                }
            }

            System.Reflection.MethodInfo getMethodInfo = propertyInfo.GetGetMethod();

            // The getter is invoked with no index arguments, so only non-indexed properties can be
            // read this way.
            return getMethodInfo.Invoke(Implementation, null);
        }

        public object InvokeIndexer(Type type, object[] argument)
        {
            // Indexers are exposed by default as a property named Item; passing the index type
            // picks the overload, e.g. typeof(int) selects this[int] and typeof(string)
            // this[string].
            System.Reflection.PropertyInfo propertyInfo = IfcType.GetProperty("Item", new Type[] { type });

            return propertyInfo.GetValue(Implementation, argument);
        }
    }

    /// <summary>
    /// Adapts a legacy database adapter object; of its members only opening a project record is
    /// forwarded.
    /// </summary>
    internal class GenericDBAdapter : GenericBase, IDBAdapter
    {

        public GenericDBAdapter(object impl)
            : base(impl, "IDBAdapter")
        {
        }


        IDTMCatalogRecord IDBAdapter.GetDTMCatalogRecord()
        {
            throw new NotImplementedException();
        }

        IProjectRecord IDBAdapter.CreateNewProjectRecord(string projectName, UserInformation userInformation)
        {
            throw new NotImplementedException();
        }

        IProjectRecord IDBAdapter.GetProjectRecord(string projectName, UserInformation userInformation, DataAccessModeEnum dataAccessMode, out UserInformation[] competitiveUser)
        {
            // The out parameter has to be assigned before use; it travels to the implementation as
            // the fourth array element.
            competitiveUser = null;
            object projectObject = InvokeMethod("GetProjectRecord", new object[] { projectName, userInformation, DataAccessModeEnum.read, competitiveUser });

            // Each call returns a new wrapper around the project record object the implementation
            // returned.
            return new GenericProjectRecord(projectObject);
        }
    }

    /// <summary>
    /// Wraps one DTM record; lock state, id, locking, unlocking and the load methods are forwarded
    /// by name.
    /// </summary>
    internal class GenericDtmRecord : GenericBase, IDTMRecord, IDBRecord
    {
        public GenericDtmRecord(object implementation)
            : base(implementation, "IDTMRecord")
        {
        }

        DBRecordEvents IDBRecord.Events
        {
            get { throw new NotImplementedException(); }
        }

        bool IDBRecord.IsLocked
        {
            get
            {
                object o = InvokeGetProperty("IsLocked");
                return (bool)o;
            }

        }

        string IDTMRecord.DTMID
        {
            get
            {
                return InvokeGetProperty("DTMID").ToString();
            }
        }

        bool IDBRecord.Lock(UserInformation userInformation, out UserInformation lockedByUser)
        {
            lockedByUser = null;
            // Lock's out parameter is supplied through the argument array; the boolean result is
            // unboxed from the object Invoke returns.
            object result = InvokeMethod("Lock", new object[] { userInformation, lockedByUser });

            return (bool)result;
        }

        void IDBRecord.Unlock()
        {
            InvokeMethod("Unlock", new object[0]);
        }


        void IDBRecord.TriggerDataChangedEvent(string changedData, string changeInfo)
        {
            throw new NotImplementedException();
        }


        void IDTMRecord.SaveEngineeringData(string dtmId, byte[] engineeringData)
        {
            throw new NotImplementedException();
        }

        byte[] IDTMRecord.LoadEngineeringData(string dtmId)
        {
            object result = InvokeMethod("LoadEngineeringData", new object[] { dtmId });
            return (byte[])result;
        }

        void IDTMRecord.SaveDTMData(string dtmId, byte[] configurationData)
        {
            throw new NotImplementedException();
        }

        byte[] IDTMRecord.LoadDTMData(string dtmId)
        {
            object result = InvokeMethod("LoadDTMData", new object[] { dtmId });
            return (byte[])result;
        }

        void IDTMRecord.SaveCustomAttributes(string dtmId, string customAttributesData)
        {
            throw new NotImplementedException();
        }

        string IDTMRecord.LoadCustomAttributes(string dtmId)
        {
            object result = InvokeMethod("LoadCustomAttributes", new object[] { dtmId });
            // A null result stays null; any other value is turned into a string with ToString.
            return result == null ? null : result.ToString();
        }


    }

    /// <summary>
    /// Wraps the DTM table; both indexers and Count are forwarded, and every indexer access builds
    /// a new GenericDtmRecord around the returned object.
    /// </summary>
    internal class GenericDtmTable : GenericBase, IDTMTable
    {
        public GenericDtmTable(object implementation)
            : base(implementation, "IDTMTable")
        {
        }

        IDTMRecord IDTMTable.this[string dtmId]
        {
            get
            {
                // The string overload looks the record up by DTM id, the int overload below by
                // position.
                object result = InvokeIndexer(typeof(string), new object[] { dtmId });
                return new GenericDtmRecord(result);
            }
        }

        IDTMRecord IDTMTable.this[int index]
        {
            get
            {
                object result = InvokeIndexer(typeof(int), new object[] { index });
                return new GenericDtmRecord(result);
            }
        }

        IDTMRecord IDTMTable.Add(string dtmId)
        {
            throw new NotImplementedException();
        }

        void IDTMTable.RemoveDTM(string dtmId)
        {
            throw new NotImplementedException();
        }

        int IDTMTable.Count()
        {
            object result = InvokeMethod("Count", new object[0]);
            return (int)result;
        }
    }

    /// <summary>
    /// Wraps a project record; its DTM and topology table wrappers are created on first access and
    /// reused afterwards, and Dispose is forwarded to the implementation.
    /// </summary>
    internal class GenericProjectRecord : GenericBase, IProjectRecord, IDBRecord, IDisposable
    {
        private GenericDtmTable _genericDtmTable;
        private GenericTopologyTable _genericTopologyTable;

        public GenericProjectRecord(object projectRecordImpl)
            : base(projectRecordImpl, "IProjectRecord")
        {
            // Null marks the tables as not yet fetched; the DTMTable and TopologyTable properties
            // fill them lazily.
            _genericDtmTable = null;
            _genericTopologyTable = null;
        }


        DBRecordEvents IDBRecord.Events
        {
            get { throw new NotImplementedException(); }
        }

        bool IDBRecord.IsLocked
        {
            get
            {
                object result = InvokeGetProperty("IsLocked");
                return (bool)result;
            }
        }

        string IProjectRecord.ProjectName
        {
            get
            {
                return InvokeGetProperty("ProjectName").ToString();
            }
        }

        string IProjectRecord.ProjectID
        {
            get
            {
                object result = InvokeGetProperty("ProjectID");
                return result.ToString();
            }
        }

        IDTMTable IProjectRecord.DTMTable
        {
            get
            {
                // Reflection on DTMTable runs only on the first access; later calls return the
                // same wrapper.
                if (_genericDtmTable == null)
                {
                    object result = InvokeGetProperty("DTMTable");
                    _genericDtmTable = new GenericDtmTable(result);
                }
                return _genericDtmTable;
            }
        }

        ITopologyTable IProjectRecord.TopologyTable
        {
            get
            {
                if (_genericTopologyTable == null)
                {
                    object result = InvokeGetProperty("TopologyTable");
                    _genericTopologyTable = new GenericTopologyTable(result);
                }
                return _genericTopologyTable;
            }
        }

        bool IDBRecord.Lock(UserInformation userInformation, out UserInformation lockedByUser)
        {
            lockedByUser = null;
            object result = InvokeMethod("Lock", new object[] { userInformation, lockedByUser });

            return (bool)result;
        }

        void IDBRecord.Unlock()
        {
            InvokeMethod("Unlock", new object[0]);
        }


        void IDBRecord.TriggerDataChangedEvent(string changedData, string changeInfo)
        {
            // Both strings are passed in order to the implementation's method of the same name.
            InvokeMethod("TriggerDataChangedEvent", new object[] { changedData, changeInfo });
        }

        #region IDisposable members

        void IDisposable.Dispose()
        {
            // Dispose is also found when it is declared on an interface that the record interface
            // inherits, through InvokeMethod's fallback to inherited interfaces.
            InvokeMethod("Dispose", new object[0]);
        }

        #endregion


        void IProjectRecord.SaveEngineeringData(string projectId, byte[] projectData)
        {
            throw new NotImplementedException();
        }

        byte[] IProjectRecord.LoadEngineeringData(string projectId)
        {
            object result = InvokeMethod("LoadEngineeringData", new object[] { projectId });
            return (byte[])result;
        }

        void IProjectRecord.SaveCustomAttributes(string projectId, string xmlCustomAttributes)
        {
            throw new NotImplementedException();
        }

        string IProjectRecord.LoadCustomAttributes(string projectId)
        {
            object result = InvokeMethod("LoadCustomAttributes", new object[] { projectId });
            return result == null ? null : result.ToString();
        }

        void IProjectRecord.DeleteProjectRecord(string projectId)
        {
            throw new NotImplementedException();
        }
    }

    /// <summary>
    /// Wraps one topology record, keyed by node id, forwarding lock state, locking, unlocking and
    /// the load methods.
    /// </summary>
    internal class GenericTopologyRecord : GenericBase, ITopologyRecord, IDBRecord
    {
        public GenericTopologyRecord(object implementation)
            : base(implementation, "ITopologyRecord")
        {
        }

        DBRecordEvents IDBRecord.Events
        {
            get { throw new NotImplementedException(); }
        }

        bool IDBRecord.IsLocked
        {
            get
            {
                object result = InvokeGetProperty("IsLocked");
                return (bool)result;
            }
        }


        string ITopologyRecord.NodeID
        {
            get
            {
                return InvokeGetProperty("NodeID").ToString();
            }
        }

        bool IDBRecord.Lock(UserInformation userInformation, out UserInformation lockedByUser)
        {
            lockedByUser = null;
            object result = InvokeMethod("Lock", new object[] { userInformation, lockedByUser });

            return (bool)result;
        }

        void IDBRecord.Unlock()
        {
            InvokeMethod("Unlock", new object[0]);
        }


        void IDBRecord.TriggerDataChangedEvent(string changedData, string changeInfo)
        {
            throw new NotImplementedException();
        }


        void ITopologyRecord.SaveEngineeringData(string nodeId, byte[] engineeringData)
        {
            throw new NotImplementedException();
        }

        byte[] ITopologyRecord.LoadEngineeringData(string nodeId)
        {
            object result = InvokeMethod("LoadEngineeringData", new object[] { nodeId });
            return (byte[])result;
        }

        void ITopologyRecord.SaveCustomAttributes(string nodeId, string customAttributesData)
        {
            throw new NotImplementedException();
        }

        string ITopologyRecord.LoadCustomAttributes(string nodeId)
        {
            object result = InvokeMethod("LoadCustomAttributes", new object[] { nodeId });
            return result == null ? null : result.ToString();
        }

    }

    /// <summary>
    /// Wraps the topology table; indexers, Remove and Count are forwarded, and each indexer access
    /// returns a new GenericTopologyRecord.
    /// </summary>
    internal class GenericTopologyTable : GenericBase, ITopologyTable
    {
        public GenericTopologyTable(object implementation)
            : base(implementation, "ITopologyTable")
        {
        }

        ITopologyRecord ITopologyTable.this[string nodeId]
        {
            get
            {
                object result = InvokeIndexer(typeof(string), new object[] { nodeId });
                return new GenericTopologyRecord(result);
            }
        }

        ITopologyRecord ITopologyTable.this[int index]
        {
            get
            {
                object result = InvokeIndexer(typeof(int), new object[] { index });
                return new GenericTopologyRecord(result);
            }
        }

        ITopologyRecord ITopologyTable.Add(string nodeId)
        {
            throw new NotImplementedException();
        }

        void ITopologyTable.Remove(string nodeId)
        {
            InvokeMethod("Remove", new object[] { nodeId });
        }

        int ITopologyTable.Count()
        {
            // Count is a method on the interface, not a property, so it goes through InvokeMethod
            // with no arguments and its boxed int result is unboxed.
            object result = InvokeMethod("Count", new object[0]);
            return (int)result;
        }
    }
}
