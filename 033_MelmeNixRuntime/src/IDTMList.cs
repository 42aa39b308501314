using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using Fdt.Frame.ImportExport;
using MelmeNix.Runtime.Exceptions;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// The IDTMList interface represents a list of DTM instances.
    /// </summary>
    public interface IDTMList : IEnumerable<IDTMListItem>
    {
        /// <summary>
        /// Gets whether some DTM of this list is running (online or in zero-current).
        /// </summary>
        bool HasRunningDtm { get; }

        /// <summary>
        /// Gets or sets whether memory optimization is enabled. For details see <see cref="IDTMListItem.OpenDTM"/>.
        /// </summary>
        bool IsMemoryOptimizationEnabled { get; set; }

        /// <summary>
        /// Gets the events for this DTM list
        /// </summary>
        IDtmListEvents Events { get; }

        /// <summary>
        /// Gets the DTM with the specified DTM ID.
        /// <para id="NoEx"/>
        /// </summary>
        /// <param name="dtmId">The DTM ID of the DTM.</param>
        /// <returns>
        /// The requested DTM from the DTM list.
        /// </returns>
        IDTMListItem this[string dtmId] { get; }

        /// <summary>
        /// Gets the DTM with the specified index.
        /// <para id="NoEx"/>
        /// </summary>
        /// <param name="index">The index of a DTM in the DTM list.</param>
        /// <returns>
        /// The requested DTM from the DTM list.
        /// </returns>
        /// <exception cref="IndexOutOfRangeException">If <paramref name="index"/> is less than 0 or greater than <see cref="Count()"/>.</exception>
        IDTMListItem this[int index] { get; }

        /// <summary>
        /// Returns the number of DTMs within the list of DTMs.
        /// </summary>
        /// <returns>
        /// Number of DTMs.
        /// </returns>
        int Count();

        /// <summary>
        /// Determines whether the list of DTMs contains a specific element.
        /// </summary>
        /// <param name="dtmId">The DTM ID of the DTM to locate in the DTMs.</param>
        /// <returns>
        /// true if the DTM is found in the DTM list; otherwise, false.
        /// </returns>
        bool Contains(string dtmId);

        /// <summary>
        /// Creates a new instance of a DTM defined by a <paramref name="dtmDeviceTypeInfo"/>
        /// and adds this DTM instance to this list.
        /// </summary>
        /// <param name="dtmDeviceTypeInfo">The device type info of this DTM.</param>        
        /// <returns>
        /// The added DTM.
        /// </returns>
        IDTMListItem AddDtm(ITypeInfoProvider dtmDeviceTypeInfo);

        /// <summary>
        /// Creates a new instance of a DTM defined by a <paramref name="dtmDeviceTypeInfo"/>
        /// and adds this DTM instance to this list.
        /// </summary>
        /// <param name="dtmDeviceTypeInfo">The device type info of this DTM.</param>
        /// <param name="dtmId">The specific DTM ID to use.</param>
        /// <returns>
        /// The added DTM.
        /// </returns>
        /// <exception cref="ArgumentException">If <paramref name="dtmId"/> is empty or a DTM with this ID already exists in the list.</exception>
        IDTMListItem AddDtm(ITypeInfoProvider dtmDeviceTypeInfo, string dtmId);

        /// <summary> 
        /// Removes the specified DTM item from this list of DTMs.  
        /// <para id="NoEx"/>
        ///</summary>
        /// <param name="dtmId"> ID of the DTM, which shall be removed.</param> 
        /// <param name="forced">forced = false: Check if DTM could be removed.
        /// forced = true: Do not check if DTM could be removed, DTM is killed instantly.</param>
        /// <exception cref="ArgumentException">If <paramref name="dtmId"/> is empty or a DTM with this ID doesn't exist in the list.</exception>
        /// <exception cref="DTMException">If <paramref name="forced"/> is false and the DTM denies removing.</exception>
        void RemoveDTM(string dtmId, bool forced);

        /// <summary> 
        /// Imports a DTM 
        /// with adding them to the list with unique DTMIDs.
        ///</summary>
        /// <param name="dtmNode"> Reference to the first DtmNode wich includes all the DtmNodes.</param> 
        ///<returns>
        /// The recreated DTM.
        /// </returns>
        IDTMListItem ImportDTM(DtmNode dtmNode);

        /// <summary> 
        /// Imports a DTM 
        /// with adding them to the list with unique DTMIDs.
        ///</summary>
        /// <param name="dtmNode"> Reference to the first DtmNode wich includes all the DtmNodes.</param>
        ///<param name="behavior">Specifies the behavior for this operation.</param>
        /// <returns>
        /// The recreated DTM.
        /// </returns> 
        IDTMListItem ImportDTM(DtmNode dtmNode, ImportBehavior behavior);

        /// <summary> 
        /// Gets the corresponding DTM type info defined in given DTM catalog for the 
        /// importing DTM in this DtmList.<p/>
        ///</summary>
        /// <param name="dtmNode"> Reference to the first DtmNode which includes all the DtmNodes.</param> 
        /// <returns>
        /// Device type info of this DTM.
        /// </returns>
        /// <exception cref="RuntimeFrameException">If no matching DTM was found.</exception>
        ITypeInfoProvider GetTypeInfoProvider(DtmNode dtmNode);

        /// <summary> 
        /// Exports a DTM.
        ///</summary>
        /// <param name="dtmId"> ID of the DTM, which shall be exported.</param> 
        ///<returns>
        /// The export data of the DTM.
        /// </returns>
        /// <exception cref="ArgumentException">If <paramref name="dtmId"/> is empty or a DTM with this ID doesn't exist in the list.</exception>
        DtmNode ExportDTM(string dtmId);

        /// <summary>
        /// Returns all DTMs in this list which are in any running state e.g. state is 
        /// offline, online, downParameterizing,...
        /// </summary>
        /// <returns>the list of running DTMs (never null)</returns> 
        ReadOnlyCollection<IDTMListItem> GetRunningItems();

        /// <summary>
        /// Terminates all DTMs and prepares for exit.  
        /// </summary>
        /// <param name="forced">forced = false: Check if DTM could be removed.
        /// forced = true: Do not check if DTM could be removed, DTM is killed instantly. </param>
        /// <exception cref="RuntimeFrameException">If <paramref name="forced"/> is true and one or more DTM deny exit.</exception> 
        void DisposeAllDTMs(bool forced);

        /// <summary>
        /// Terminates the DTM and prepares for exit.
        /// </summary>
        /// <param name="dtmId">The DTM ID of the DTM, which shall be terminated.</param>
        /// <param name="forced">forced = false: Check if DTM could be removed.
        /// forced = true: Do not check if DTM could be removed, DTM is killed instantly. </param>
        /// <exception cref="ArgumentException">If <paramref name="dtmId"/> is empty or a DTM with this ID doesn't exist in the list.</exception>
        /// <exception cref="RuntimeFrameException">If <paramref name="forced"/> is true and the DTM denies to end.</exception> 
        void DisposeDTM(string dtmId, bool forced);
        
        /// <summary>
        /// Terminates the DTM and prepares for exit. If the template folder is set,
        /// the template shold be used to upload all parameters.
        /// </summary>
        /// <param name="dtmId">The DTM ID of the DTM, which shall be terminated.</param>
        /// <param name="forced">forced = false: Check if DTM could be removed.
        /// forced = true: Do not check if DTM could be removed, DTM is killed instantly. </param>
        /// <param name="callPrepareToRelease"> True if PrepareToRelease should be called.</param>
        /// <exception cref="ArgumentException">If <paramref name="dtmId"/> is empty or a DTM with this ID doesn't exist in the list.</exception>
        /// <exception cref="RuntimeFrameException">If <paramref name="forced"/> is true and the DTM denies to end.</exception> 
        void DisposeDTM(string dtmId, bool forced, bool callPrepareToRelease);

        /// <summary> 
        /// Removes all currently unused DTMs.
        /// Unused does not mean that the DTM has been never opened or the GUI has been closed.
        /// For more details have a look at <see cref="IDTMListItem.OpenDTM"/>, 
        /// "Memory optimization" and <see cref="IDTMProxyBase.IsGUIOpened"/>.
        /// <para id="NoEx"/>
        ///</summary>
        void DisposeAllUnusedDTMs();
    }
}
