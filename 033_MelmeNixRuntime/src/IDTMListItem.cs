using System;
using System.Collections.Generic;
using System.Drawing;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Exceptions;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// An DTM item which is stored in the list of DTMs. It represents the DTM as long
    /// as there is no DTM proxy available. 
    /// </summary>
    public interface IDTMListItem
    {
        /// <summary>
        /// Gets the unique DTM ID.<p/>
        /// Generation of the DTM ID<p/>
        /// From version V1.0, DTMList creates a unique DTM ID for each DTM instance which is
        /// automatically added to the DTM list.  
        /// </summary>
        /// <remarks>
        /// The unique ID is
        /// comprised of the vendor name, the device name and automatic numbering,
        /// e.g.:<p/>
        /// "Vendor_HART-Modem0", "Vendor_HART-Modem1", ...<p/>
        /// "Profibus_DP-V1-Basic_2", "Profibus_DP-V1-Basic_3", ...<p/>
        /// "Profibus_DP-V1-Advanced_4", "Profibus_DP-V1-Advanced_5", ...<p/>
        /// In case of importing any Frame project from earlier than V1.0, the DTM ID may be not
        /// fit to the new naming rule.
        /// The imported DTM ID has to be managed by the application.<p/>
        /// DTM ID must not be empty, blank, null, etc.<p/>
        /// </remarks>
        /// <value>The unique identification of the DTM.</value>
        string DTMID { get; }

        /// <summary>
        /// Gets a unique and persistent identifier for a DTM in a project. This identifier can be used for correct DTM handling 
        /// during a project ZIP export/import and will be persistent over several Frame session in a project. 
        /// </summary>
        Guid SystemTag { get; }

        /// <summary> 
        /// Gets an arbitrary identification of the DTM.  
        /// <para id="NoEx"/>
        /// </summary> 
        string TAG { get; }

        /// <summary>
        /// Gets the device type info of the DTM instance defined by <see cref="IDTMList.AddDtm(ITypeInfoProvider,string)"/>.  
        /// <para id="NoEx"/>
        /// </summary> 
        ITypeInfoProvider DTMTypeInfo { get; }

        /// <summary>
        /// Gets the original device type info of the DTM instance defined by <see cref="IDTMList.AddDtm(ITypeInfoProvider,string)"/>.
        /// <para id="NoEx"/>
        /// </summary> 
        /// <remarks>
        /// Contains the optionally set original device type info. If no original device type info has
        /// been set it is the same as <see cref="DTMTypeInfo"/>.
        /// </remarks>
        ITypeInfoProvider OriginalTypeInfo { get; }

        /// <summary>
        /// Gets the custom attributes for this DTM item.
        /// </summary>
        ICustomAttributes CustomAttributes { get; }

        /// <summary>
        /// Gets the instance state of this DTM list item.  
        /// <para id="NoEx"/> 
        /// </summary>
        /// <remarks>
        /// The DTM state gives the complete information on what the DTM is currently doing. The DTM
        /// does not allow any loss of information atop of DTM states. E.g. after a download process the
        /// DTM either goes to the offline or one of the online states (depending on it's initial
        /// state).<p/>
        /// In the error states the DTM returns quite timely to it's states from before the error
        /// occurred (the other way round includes the risk of a loss of information).  
        /// </remarks>
        DTMStateEnum DTMState { get; }

        /// <summary>
        /// Gets the large version (32x32 px) of the device icon of the DTM. 
        /// The icon is 8-bit, contains optional transparency and has dimension 32 x 32 Pixel.
        /// </summary>
        Icon DeviceIcon { get; }

        /// <summary>
        /// Gets if this DTM item is installed in the cache or if it is unknown to this frame (e.g. imported from project).
        /// </summary>
        /// <value><c>true</c> if this DTM instance is installed; otherwise, <c>false</c>.</value>
        bool IsInstalled { get; }

        /// <summary>
        /// Opens the specified DTM and returns a running DTM proxy.
        /// If the DTM is already running (DTMState not DTMStateDead) the DTM is simply shortly accessed in
        /// order to return a DTM proxy. This procedure keeps the DTM alive
        /// (since memory optimization is activated on default) and hence,
        /// OpenDTM is the fastest way to get a running DTM proxy. This is not
        /// possible if 
        /// IDTMList.IsMemoryOptimizationEnabled is disabled because each
        /// DTM stays alive until the owning DTM list is disposed. <p/>
        /// 
        /// Each call of the OpenDTM function creates a new unique DTM proxy for the current DTM (running, but shortly accessed). 
        /// You can keep the proxy over several (relative short) accesses. Each proxy will forward any
        /// calls of functions to the DTM. To reduce the overhead of the
        /// Container Framework please keep your proxies over several
        /// accesses until all your functions of your application is finished
        /// with the corresponding DTM. E.g. configuration of a device during
        /// commissioning of a plant.
        /// </summary>
        /// <returns>The requested proxy to access the DTM.</returns>
        IDTMProxy OpenDTM();

        /// <summary>
        /// Gets the active protocols.
        /// </summary>
        IReadOnlyCollection<BusProtocol> GetActiveProtocols();

        /// <summary>
        /// Helper to get a custom bus address.
        /// </summary>
        ICustomBusAddress GetCustomBusAddress(Guid protocolId);
    }
}
