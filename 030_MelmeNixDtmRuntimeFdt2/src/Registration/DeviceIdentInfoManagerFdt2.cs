using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using Fdt.Dtm;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities;
using MelmeNix.Runtime.Persistence.Utilities;

namespace MelmeNix.DtmRuntime.Fdt2.Registration
{
    /// <summary>
    /// Class provides the functionality to manage the planed updates of the <see cref="DeviceIdentInfo"/> objects as well
    /// as the FDT2 compliant device ident matching.
    /// </summary>
    internal class DeviceIdentInfoManagerFdt2 : BaseAspectsFdt2, IDeviceIdentInfoManagerFdt2
    {
        /// <summary>
        /// The <see cref="IDTMCatalog"/> object.
        /// </summary>
        private readonly IDTMCatalog catalog;

        /// <summary>
        /// The list over current updated <see cref="DeviceIdentInfo"/> objects.
        /// </summary>
        private readonly List<DeviceIdentEntry> currentEntries;

        /// <summary>
        /// The list over planed to be updated <see cref="DeviceIdentInfo"/> objects.
        /// </summary>
        private readonly List<DeviceIdentEntry> plannedEntries;

        /// <summary>
        /// Initializes a new instance of the <see cref="DeviceIdentInfoManagerFdt2"/> class.
        /// </summary>
        /// <param name="baseAspects">The base aspects object.</param>
        /// <param name="catalog">The <see cref="IDTMCatalog"/>.</param>
        public DeviceIdentInfoManagerFdt2( IBaseAspects baseAspects, IDTMCatalog catalog )
            : base( baseAspects )
        {
            this.catalog = catalog;
            currentEntries = new List<DeviceIdentEntry>();
            // Entries are staged in plannedEntries and only become visible to queries and matching
            // after ConfirmUpdate.
            plannedEntries = new List<DeviceIdentEntry>();
        }

        /// <summary>
        /// Adds a group of <see cref="DeviceIdentInfo" /> objects.
        /// </summary>
        /// <param name="deviceIdents">The list of<see cref="DeviceIdentInfo"/> objects.</param>
        /// <param name="deviceTypeId">The device type ID.</param>
        /// <param name="busProtocol">The bus protocol.</param>
        public void AddDeviceIdents( IEnumerable<DeviceIdentInfo> deviceIdents, Guid deviceTypeId, BusProtocol busProtocol )
        {
            foreach( DeviceIdentInfo deviceIdent in deviceIdents )
            {
                plannedEntries.Add( new DeviceIdentEntry( deviceIdent, deviceTypeId, busProtocol ) );
            }
        }

        /// <summary>
        /// Adds a single <see cref="DeviceIdentInfo"/> objects.
        /// </summary>
        /// <param name="deviceIdent">The <see cref="DeviceIdentInfo"/> object.</param>
        /// <param name="deviceTypeId">The device type ID.</param>
        /// <param name="busProtocol">The bus protocol.</param>
        public void AddDeviceIdent( DeviceIdentInfo deviceIdent, Guid deviceTypeId, BusProtocol busProtocol )
        {
            plannedEntries.Add( new DeviceIdentEntry( deviceIdent, deviceTypeId, busProtocol ) );
        }

        /// <summary>
        /// Commits the planed update of one or more <see cref="DeviceIdentInfo"/> objects.
        /// </summary>
        public void ConfirmUpdate()
        {
            // The confirmed set is replaced as a whole, not merged; entries that were not planned
            // again are dropped.
            currentEntries.Clear();
            currentEntries.AddRange( plannedEntries );
            plannedEntries.Clear();
        }

        /// <summary>
        /// Discards the planed update of one or more <see cref="DeviceIdentInfo"/> objects.
        /// </summary>
        public void DiscardUpdate()
        {
            plannedEntries.Clear();
        }

        /// <summary>
        /// Gets a list of <see cref="DeviceIdentInfo"/> objects based on the provided bus protocol and the device type ID.
        /// </summary>
        /// <param name="deviceTypeId">The device type ID.</param>
        /// <param name="busProtocol">The bus protocol.</param>
        /// <returns>A list of <see cref="DeviceIdentInfo"/> objects.</returns>
        public List<DeviceIdentInfo> GetDeviceIdentInfoByCategory( Guid deviceTypeId, BusProtocol busProtocol )
        {
            Guid typeId = deviceTypeId;
            BusProtocol protocol = busProtocol;
            // Only confirmed entries are searched; an entry with a null bus protocol makes
            // HasSameProtocol throw.
            return currentEntries.Where( entry => ( entry.GetDeviceTypeId() == typeId ) && entry.HasSameProtocol( protocol ) ).Select( entry => entry.GetDeviceIdentInfo() ).ToList();
        }

        /// <summary>
        /// Gets the device type ID for the specified <see cref="DeviceIdentInfo"/>.
        /// </summary>
        /// <param name="deviceIdent">The <see cref="DeviceIdentInfo"/> object.</param>
        /// <returns>The device type ID</returns>
        public Guid GetDeviceTypeId( DeviceIdentInfo deviceIdent )
        {
            DeviceIdentInfo identInfo = deviceIdent;
            // Matching is by reference, not by value; an unknown ident gives Guid.Empty.
            return currentEntries.FirstOrDefault( entry => entry.GetDeviceIdentInfo() == identInfo )?.GetDeviceTypeId() ?? Guid.Empty;
        }

        /// <summary>
        /// Gets a list of <see cref="MatchingDeviceResult"/> objects based on the provided <see cref="DeviceScanInfo"/> object.
        /// </summary>
        /// <param name="scanInfo">The <see cref="DeviceScanInfo"/> object.</param>
        /// <returns>The list of <see cref="MatchingDeviceResult"/> objects.</returns>
        public List<MatchingDeviceResult> MatchDeviceScanInfo( DeviceScanInfo scanInfo )
        {
            IKnownTypesAnalyzer knownTypesAnalyzer = UtilitiesFactory.CreateKnownTypesAnalyzer( false );
            List<MatchingDeviceResultFdt2> results = new List<MatchingDeviceResultFdt2>();
            // Entries with the scanned protocol are tried first, so their results claim a device
            // type before cross-protocol HART matches.
            IEnumerable<DeviceIdentEntry> sameProtocolEntries = currentEntries.Where( entry => ( entry.GetBusProtocol() != null ) && ( entry.GetBusProtocol().ProtocolId == scanInfo.ProtocolId ) );
            IEnumerable<DeviceIdentEntry> otherProtocolEntries = currentEntries.Where( entry => ( entry.GetBusProtocol() != null ) && ( entry.GetBusProtocol().ProtocolId != scanInfo.ProtocolId ) );
            // Entries whose bus protocol is null fall into neither group and are never matched.
            List<DeviceIdentEntry> orderedEntries = new List<DeviceIdentEntry>( sameProtocolEntries );
            orderedEntries.AddRange( otherProtocolEntries );

            foreach( DeviceIdentEntry entry in orderedEntries )
            {
                DeviceIdentMatchResult matchResult = new DeviceIdentMatchResult( MatchLevel.NoMatch );

                try
                {
                    if( entry.GetBusProtocol().ProtocolId == scanInfo.ProtocolId )
                    {
                        matchResult = entry.GetDeviceIdentInfo().Match( scanInfo );
                    }
                    else if( BaseAspects.HartBasicAndFskInteroperabilityEnabled
                        && HartOperations.IsHartBasicOrFsk( entry.GetBusProtocol() )
                        && HartOperations.IsHartBasicOrFsk( scanInfo.ProtocolId )
                        && HartOperations.IsHartBasicOrFskDeviceScanInfo( scanInfo ) )
                    {
                        // The scan info is cloned so changing its protocol ID for one entry does
                        // not affect the caller or the later entries.
                        DeviceScanInfo scanInfoCopy = scanInfo.Clone();
                        bool protocolChanged = false;

                        if( HartOperations.IsHartBasic( entry.GetBusProtocol() ) )
                        {
                            protocolChanged = HartOperations.ChangeHartDeviceScanInfoBusProtocolId( scanInfoCopy, HartOperations.HartBasic );
                        }
                        else if( HartOperations.IsHartFsk( entry.GetBusProtocol() ) )
                        {
                            protocolChanged = HartOperations.ChangeHartDeviceScanInfoBusProtocolId( scanInfoCopy, HartOperations.HartFsk );
                        }

                        // If the protocol ID could not be switched, the entry stays at NoMatch.
                        if( protocolChanged )
                        {
                            matchResult = entry.GetDeviceIdentInfo().Match( scanInfoCopy );
                        }
                    }
                }
                catch( Exception )
                {
                    // A failing Match on one entry is treated as no match, so the remaining
                    // entries are still evaluated.
                    matchResult.MatchLevel = MatchLevel.NoMatch;
                }

                if( matchResult.MatchLevel != MatchLevel.NoMatch )
                {
                    IReadOnlyCollection<Type> knownTypes = knownTypesAnalyzer.GetKnownTypes<DeviceIdentInfo>( entry.GetDeviceIdentInfo() );
                    // The lookup key is the Base64 of the serialized ident, the same form stored
                    // in the catalogue's FDTXML column.
                    String serializedIdent = Convert.ToBase64String( new StandardSerializer().Serialize( entry.GetDeviceIdentInfo(), knownTypes ) );
                    String query = String.Format( CultureInfo.InvariantCulture, "DeviceClass/DeviceIdentInfo[FDTXML='{0}']", serializedIdent );

                    foreach( IDeviceIdentificationEntry identificationEntry in catalog.DeviceIdentificationQuery( query, String.Empty ) )
                    {
                        if( identificationEntry.DeviceTypes != null )
                        {
                            Guid deviceTypeId = identificationEntry.DeviceTypes.Id;

                            // At most one result is kept per device type ID; the first match in
                            // the ordering wins.
                            if( ( entry.GetDeviceTypeId() == deviceTypeId ) 
                                && !results.Exists( existing => existing.DeviceIdentificationEntry?.DeviceTypes?.Id == deviceTypeId ) )
                            {
                                results.Add( new MatchingDeviceResultFdt2( matchResult, scanInfo, entry.GetDeviceIdentInfo(), identificationEntry ) );
                            }
                        }
                    }
                }
            }

            // Returned in order of discovery, with same-protocol matches ahead of HART
            // interoperability matches.
            return new List<MatchingDeviceResult>( results );
        }

        /// <summary>
        /// Pairs a device ident with its device type and bus protocol; the values are set once in
        /// the constructor.
        /// </summary>
        private sealed class DeviceIdentEntry
        {
            private DeviceIdentInfo deviceIdentInfo;
            private Guid deviceTypeId;
            private BusProtocol busProtocol;
            
            public DeviceIdentEntry( DeviceIdentInfo deviceIdentInfo, Guid deviceTypeId, BusProtocol busProtocol )
            {
                this.SetDeviceIdentInfo( deviceIdentInfo );
                this.SetDeviceTypeId( deviceTypeId );
                this.SetBusProtocol( busProtocol );
            }
            
            public DeviceIdentInfo GetDeviceIdentInfo()
            {
                return deviceIdentInfo;
            }
            
            private void SetDeviceIdentInfo( DeviceIdentInfo value )
            {
                deviceIdentInfo = value;
            }
            
            public Guid GetDeviceTypeId()
            {
                return deviceTypeId;
            }

            private void SetDeviceTypeId( Guid value )
            {
                deviceTypeId = value;
            }

            public BusProtocol GetBusProtocol()
            {
                return busProtocol;
            }

            private void SetBusProtocol( BusProtocol value )
            {
                busProtocol = value;
            }

            public bool HasSameProtocol( BusProtocol protocol )
            {
                return ( this.GetBusProtocol().ProtocolId == protocol.ProtocolId );
            }
        }
    }
}
