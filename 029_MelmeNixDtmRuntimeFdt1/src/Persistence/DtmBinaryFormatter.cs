using Ralronex.COMInterop;
using MelmeNix.DtmRuntime.Fdt1.Resources;
using MelmeNix.Interop;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Exceptions;

namespace MelmeNix.DtmRuntime.Fdt1.Persistence
{
    /// <summary>
    /// Picks the COM persistence interface by probing the DTM, and returns the format used so the
    /// same path can be taken on load.
    /// </summary>
    internal class DtmBinaryFormatter : BaseAspectsFdt1
    {
        #region constructor
        public DtmBinaryFormatter(IBaseAspects baseAspects) : base(baseAspects)
        {
        }
        #endregion

        #region serialization interface methods
        /// <summary>
        /// Serialization of DTM data.
        /// </summary>
        /// <param name="dtm">DTM instance to serialize.</param>
        /// <returns>Serialized data.</returns>
        public byte[] Serialize(Ralronex.Fdt100.IDtm dtm)
        {
            DtmPersistenceFormat persitenceFormat;
            return Serialize(dtm, out persitenceFormat);
        }

        /// <summary>
        /// Serialization of DTM data.
        /// </summary>
        /// <param name="dtm">DTM instance to serialize.</param>
        /// <param name="persistenceFormat">Persistence Format after serialization. </param>
        /// <returns>Serialized data.</returns>
        public byte[] Serialize(Ralronex.Fdt100.IDtm dtm, out DtmPersistenceFormat persistenceFormat)
        {
            // By default the object's dirty flag is cleared after saving.
            return Serialize(dtm, true, out persistenceFormat);
        }

        /// <summary>
        /// Serialization of DTM data.
        /// </summary>
        /// <param name="dtm">DTM instance to serialize.</param>
        /// <param name="failOnDynamicdataMembers">Fail on Dynamic Data Members.</param>
        /// <param name="persistenceFormat">Persistence Format after serialization.</param>
        /// <returns>Serialized data.</returns>
        public byte[] Serialize(Ralronex.Fdt100.IDtm dtm, bool failOnDynamicdataMembers, out DtmPersistenceFormat persistenceFormat)
        {
            //Serialization Lvl 10 and 11
            var newPersistenceStreamInit = dtm as Ralronex.COMInterop.UCOMIPersistStreamInit;
            // The probe order matters: stream persistence is tried first, then the container's
            // property bag, then the RalroNex property bag. An object that implements several of
            // them always uses the first match.
            if (newPersistenceStreamInit != null)
            {
                persistenceFormat = DtmPersistenceFormat.PersistStream;
                return SerializeStream(newPersistenceStreamInit, failOnDynamicdataMembers);
            }

            //RalroNex Serialization 12
            //Lazy fdt
            var legacyPropertyBag = dtm as MelmeNix.Interop.UCOMIPersistPropertyBag;
            if (legacyPropertyBag != null)
            {
                persistenceFormat = DtmPersistenceFormat.PersistPropertyBag;
                return SerializePropertyBag(legacyPropertyBag, failOnDynamicdataMembers);
            }

            //RalroNex Serialization 12
            var oldPersistenceBag = dtm as Ralronex.COMInterop.UCOMIPersistPropertyBag;
            
            if (oldPersistenceBag != null)
            {
                persistenceFormat = DtmPersistenceFormat.PersistPropertyBag;
                return SerializePropertyBag(oldPersistenceBag, failOnDynamicdataMembers);
            }

            //no interface could be resolved; unknown at the moment cause a) persistence lvl different .. or
            //because default constructor has never been called to set persistence lvl. 
            throw new RuntimeFrameException(this, DtmContainerResources.DTMBinaryFormatter002);
        }

        /// <summary>
        /// Deserialization of DTM data.
        /// </summary>
        /// <param name="dtm">DTM instance to deserialize to.</param>
        /// <param name="buffer">Serialized Data.</param>
        public void Deserialize(Ralronex.Fdt100.IDtm dtm, byte[] buffer)
        {
            
            //Serialization Lvl 10 and 11
            var newPersistenceStreamInit = dtm as Ralronex.COMInterop.UCOMIPersistStreamInit;
            if (newPersistenceStreamInit != null)
            {
                DeserializeStream(newPersistenceStreamInit, buffer);
                return;
            }
            
            //RalroNex Serialization 12
            //Lazy fdt
            var oldPersistenceBag = dtm as MelmeNix.Interop.UCOMIPersistPropertyBag;
            if (oldPersistenceBag != null)
            {
                DeserializePropertyBag(oldPersistenceBag, buffer);
                return;
            }
    
            //RalroNex Serialization 12
            var legacyPersistenceBag = dtm as Ralronex.COMInterop.UCOMIPersistPropertyBag;
            if (legacyPersistenceBag != null)
            {
                DeserializePropertyBag(legacyPersistenceBag, buffer);
                return;
            }

            //no interface could be resolved; unknown at the moment cause a) persistence lvl different .. or
            //because default constructor has never been called to set persistence lvl. 
            throw new RuntimeFrameException(this, DtmContainerResources.DTMBinaryFormatter004);
        }
        #endregion

        #region serialization methods
        /// <summary>
        /// Serialized DTM data by using IPersistStramInit.
        /// </summary>
        /// <param name="ps">IPersistStreamInit interface.</param>
        /// <param name="bClearDirty">clearDirty flag</param>
        /// <returns>Serialized data.</returns>
        /// <exception cref="RuntimeFrameException">serialization error.</exception>
        private byte[] SerializeStream(Ralronex.COMInterop.UCOMIPersistStreamInit ps, bool bClearDirty)
        {
            try
            {
                long size = 0;
                try
                {
                    // GetSizeMax is optional for COM objects. If it fails, the stream starts at
                    // size 0 and is expected to grow while saving.
                    ps.GetSizeMax(out size);
                }
                catch
                {
                }

                // A value above int.MaxValue wraps around when cast to int.
                using (var uComStream = new UComStream((int)size))
                {
                    // The second argument is documented as a clearDirty flag, but the caller
                    // passes failOnDynamicdataMembers into it.
                    ps.Save(uComStream, bClearDirty);
                    return uComStream.ToArray();
                }
            }
            catch (System.Exception ex)
            {
                throw RuntimeFrameException.GetCausalException(this, DtmContainerResources.DTMBinaryFormatter003, ex);
            }
        }

        /// <summary>
        /// Serialized DTM data by using IPersistPropertyBag.
        /// </summary>
        /// <param name="ps">IPersistPropertyBag interface.</param>
        /// <param name="bClearDirty">clearDirty flag</param>
        /// <returns>Serialized data.</returns>
        /// <exception cref="RuntimeFrameException">serialization error.</exception>
        private byte[] SerializePropertyBag(Ralronex.COMInterop.UCOMIPersistPropertyBag ps, bool bClearDirty)
        {
            try
            {
                using (var pb = new UComPropertyBagRalroNex())
                {
                    // The third argument asks the object to save all properties.
                    ps.Save(pb, bClearDirty, true);
                    return pb.Buffer;
                }
            }
            catch (System.Exception ex)
            {
                throw RuntimeFrameException.GetCausalException(this, DtmContainerResources.DTMBinaryFormatter003, ex);
            }
        }

        private byte[] SerializePropertyBag(MelmeNix.Interop.UCOMIPersistPropertyBag ps, bool bClearDirty)
        {
            try
            {
                using (var pb = new UComPropertyBagPrivate())
                {
                    ps.Save(pb, bClearDirty, true);
                    return pb.Buffer;
                }
            }
            catch (System.Exception ex)
            {
                throw RuntimeFrameException.GetCausalException(this, DtmContainerResources.DTMBinaryFormatter003, ex);
            }
        }

        /// <summary>
        /// Deserialize by using IPersistStreamInit.
        /// </summary>
        /// <param name="ps">IPersistStainInit interface.</param>
        /// <param name="buffer">Serialized data.</param>
        private void DeserializeStream(Ralronex.COMInterop.UCOMIPersistStreamInit ps, byte[] buffer)
        {
            try
            {
                using (var stream = new UComStream(buffer))
                {
                    ps.Load(stream);
                }
            }
            catch (System.Exception ex)
            {
                throw RuntimeFrameException.GetCausalException(this, DtmContainerResources.DTMBinaryFormatter005, ex);
            }
        }

        /// <summary>
        /// Deserialize By using IPersistPropertyBag.
        /// </summary>
        /// <param name="ps">IPersistPropertyBag interface</param>
        /// <param name="buffer">Serialized data</param>
        private void DeserializePropertyBag(Ralronex.COMInterop.UCOMIPersistPropertyBag ps, byte[] buffer)
        {
            try
            {
                using (var pb = new UComPropertyBagRalroNex(buffer))
                {
                    // The same bag is passed both as the property source and as the error log.
                    ps.Load(pb, pb);
                }
            }
            catch (System.Exception ex)
            {
                throw RuntimeFrameException.GetCausalException(this, DtmContainerResources.DTMBinaryFormatter005, ex);
            }
        }

        private void DeserializePropertyBag(MelmeNix.Interop.UCOMIPersistPropertyBag ps, byte[] buffer)
        {
            try
            {
                using (var pb = new UComPropertyBagPrivate(buffer))
                {
                    ps.Load(pb, pb);
                }
            }
            catch (System.Exception ex)
            {
                throw RuntimeFrameException.GetCausalException(this, DtmContainerResources.DTMBinaryFormatter005, ex);
            }
        }
        #endregion
    }
}
