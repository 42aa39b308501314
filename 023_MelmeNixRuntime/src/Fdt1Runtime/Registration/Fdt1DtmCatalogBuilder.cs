namespace MelmeNix.Runtime.Fdt1Runtime.Registration
{
	#region using System

    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Globalization;
    using System.IO;
    using System.Linq;
    using System.Text;
    using System.Threading;
    using System.Xml;
    
    #endregion

	#region using Jig

    using MelmeNix.Basics;
    using MelmeNix.Basics.Constants;
    using MelmeNix.Basics.Interfaces;
    using MelmeNix.Basics.Utilities;
    using MelmeNix.Runtime.ComponentImplementation.Utilities;
	using MelmeNix.Runtime.Exceptions;
	using MelmeNix.Runtime.Fdt2Runtime.Registration;
	using MelmeNix.Runtime.Resources;
	using MelmeNix.Runtime.Tools;
    using Ralronex.Fdt100;
    using Fdt.Dtm;
    using Fdt.Dtm.DeviceClassification;

	#endregion

    /// <summary>
    /// Class to build the DtmCatalog
    /// </summary>
    /// <remarks>
    /// Class is only used internally
    /// </remarks>
    internal class Fdt1DtmCatalogBuilder : BaseAspects, IDisposable
    {
    #region Events
        /// <summary>
        /// BuildProgress event is rised from the registration process when a DTM has been found and read correct.
        /// </summary>
        public event EventHandler<BuildProgressEventArgs> BuildProgress;
        public event BuildFinishedEventHandler BuildFinished;
        public event FoundFdt12xDtmEventHandler FoundDtm;
        public event FoundFdt12xDtmLoadedEventHandler FoundDtmLoaded;
        public event DTMErrorEventHandler DtmError;
        #endregion
        
        #region Private members
        private readonly IDtmInfoReader _dtmInfoReader;
        private readonly DtmSchemaInstaller _dtmSchemaInstaller;
        private readonly string _fdtXmlSchemaPath;
        private Fdt121DeviceIdentificationBuilder _deviceIdentificationBuilder;
        private int _buildProgress;
        #endregion
        
        #region Properties

        public int Fdt1DtmCount
        {
            get
            {
                return _dtmInfoReader.EnumRegisteredDtms();
            }
        }

        /// <summary>
        /// Gets a value indicating whether the registration process has been cancelled.
        /// </summary>
        /// <value>
        /// 	<c>true</c> if the registration process has been cancelled; otherwise, <c>false</c>.
        /// </value>
        /// <remarks>
        /// To cancel the registration set this property to 'true'.
        /// </remarks>
        public bool IsCancel { get; set; }

        /// <summary>
        /// Gets the list of added device type rows from all DTM found in the current session of the build process.
        /// </summary>
        /// <value>The added device type rows.</value>
        /// <remarks>
        /// Please note: only DTMs are added to this list which are currently not registered in the DTM Catalog,
        /// i.e. a relevant new DTM is found! 
        /// </remarks>
        public Dictionary<int, DTMCatalogDataset.DeviceTypeRow> AddedDeviceTypeRows { get; private set; }

        /// <summary>
        /// Gets the found DTM errors for the thrown <see cref="BuildFinishedEventHandler">BuildFinished event</see><br/>
        /// of the <see cref="Fdt1DtmCatalogBuilder.BuildCatalog"/> method.
        /// </summary>
        /// <value>The found DTM errors as List of type string.</value>
        /// <remarks>
        /// The event <see cref="BuildFinishedEventHandler">BuildFinished</see> has only a string message which fails
        /// in form of un-formatted string like:
        /// OemProgId1: FORMAT EXCEPTION (value is NULL)
        /// OemProgId2: FORMAT EXCEPTION (element doesn't exist)
        /// OemProgId3: RUNTIME EXCEPTION (value is NULL)
        /// where the string between ':' and ')' is the message. Get this list and format the output as needed.
        /// </remarks>
        public List<string> Errors { get; private set; }

        /// <summary>
        /// Gets information about all FDT 1.2.x DTMs, which are recognized by MelmeNix,
        /// e. g. setting MelmeNix.key = "DtmSearchAndLoadMode" in the local configuration file =>
        /// registry access for not MelmeNix registered DTMs is permitted or not.
        /// </summary>
        /// <value>The found dtm device types.</value>
        public List<FoundDtmDeviceTypeInfo> FoundDtmDeviceTypes { get; private set; }

        #endregion

        #region Constructors

        protected internal Fdt1DtmCatalogBuilder( BaseAspects baseAspects ) : base( baseAspects )
        {
            _fdtXmlSchemaPath = Settings.FdtXmlSchemaPath;
            _dtmInfoReader = IocContainer.Resolve<IDtmInfoReader>();
            _dtmSchemaInstaller = new DtmSchemaInstaller( this, _fdtXmlSchemaPath );
        }

        #endregion

        #region Methods

        public void Dispose()
        {
            var dtmInfoReader = _dtmInfoReader as IDisposable;
            if ( dtmInfoReader != null )
            {
                dtmInfoReader.Dispose();
            }
            
            GC.SuppressFinalize( this );
        }

		/// <summary>
		/// Cancels this instance.
		/// </summary>
		public void Cancel()
		{
			IsCancel = true;
		}

		/// <summary>
		/// Builds the catalog.
		/// </summary>
		/// <param name="index">The index.</param>
		/// <param name="totalDtmCount">The total DTM cout.</param>
		public void BuildCatalog(ref int index, int totalDtmCount)
		{
			Errors = new List<string>();
			
			DTMCatalogDataset newDtmCatalog = null;

			// Store the current directory, because some DTM change the current directory (of the running process)
			// to the path of the catalog entry they caused
			string appDirectory = Directory.GetCurrentDirectory();

			try
			{
				LogEvent(LogEventTypeEnum.info, DTMCatalogResources.LogInfoDtmCatalogBuildStarted);

				newDtmCatalog = CreateAndInitDataset();

				_deviceIdentificationBuilder = new Fdt121DeviceIdentificationBuilder(this, _fdtXmlSchemaPath,
								newDtmCatalog, _dtmInfoReader);
			
				RaiseBuildProgressEvent( 0, string.Empty );

                // The handler is removed again in the finally block, so repeated builds on the
                // same reader do not forward each error more than once.
                _dtmInfoReader.DtmError += RaiseDtmErrorEvent;
			
				// The count is read once; the loop relies on the reader enumerating exactly this
				// many entries through FirstDtmEntry and NextDtmEntry.
				int count = _dtmInfoReader.EnumRegisteredDtms();

				DtmEntry entry = _dtmInfoReader.FirstDtmEntry();

				AddedDeviceTypeRows = new Dictionary<int, DTMCatalogDataset.DeviceTypeRow>();

				for (int i = 0; i < count; i++)
				{
					string progId = entry.ProgId;
                    bool isDotNetClr2Dtm = entry.IsDotNetClr2Dtm;

                    try
                    {
                        if ( IsCancel )
                        {
                            break;
                        }

                        index++;
                        // Progress is computed from the loop position i, not from the running
                        // index, so it restarts at 0 for each call; totalDtmCount of zero throws
                        // DivideByZeroException, which the inner catch records as an error for
                        // every entry.
                        _buildProgress = i * 100 / totalDtmCount;

                        RaiseBuildProgressEvent(_buildProgress, progId);

                        var foundDtmEventArgs = new FoundFdt12xDtmEventArgs( progId, isDotNetClr2Dtm);

                        RaiseFoundDtmEvent( foundDtmEventArgs );

                        if (foundDtmEventArgs.UseForDTMCatalogue)
                        {
                            try
                            {
                                IDtm dtm;
                                DtmCategory dtmType;
                                string xmlDtmInformation2 = _dtmInfoReader.GetDtmInformationXml( out dtmType, out dtm );

                                using ( var foundDtmLoadedEventArgs = new FoundFdt12xDtmLoadedEventArgs( progId, dtm, isDotNetClr2Dtm ) )
                                {
                                    RaiseFoundDtmLoadedEvent( foundDtmLoadedEventArgs );

                                    if ( foundDtmLoadedEventArgs.UseForDTMCatalogue )
                                    {
                                        // Analyse the xmlInfo string and fill the dataset
                                        // with the data provided from it
                                        DTMCatalogDataset.DeviceTypeRow[] deviceTypeRows =
                                            AddDtmInfoToCatalog(newDtmCatalog, xmlDtmInformation2, progId,
                                                                dtmType == DtmCategory.DeviceDesignerDept);

                                        // A cancel raised during AddDtmInfoToCatalog leaves that
                                        // DTM's rows uncommitted; breaking here skips
                                        // AcceptChanges so the later RejectChanges discards them.
                                        if (IsCancel)
                                        {
                                            break;
                                        }
 
                                        foreach (var deviceTypeRow in deviceTypeRows)
                                        {
                                            // Dictionary.Add throws on a duplicate DeviceTypeID,
                                            // which the catch turns into an error for this DTM and
                                            // rolls back its rows.
                                            AddedDeviceTypeRows.Add(deviceTypeRow.DeviceTypeID, deviceTypeRow);
                                        }

                                        // Enable ADO infrastructure to include the last new DtmInfoRow and the related added rows
                                        newDtmCatalog.AcceptChanges();
                                    }
                                }
                            }
                            catch (Exception dtmException)
                            {
                                string dtmMessage = progId + FrameProjectResources.FrameProjectColon + dtmException.Message;
                                LogEvent(LogEventTypeEnum.exception, dtmMessage, dtmException);
                                Errors.Add(dtmMessage);
                                // RejectChanges rolls back every row added since the last
                                // AcceptChanges, so a failing DTM leaves no partial vendor, device
                                // type or protocol rows behind; this works only because
                                // AcceptChanges runs after each successful DTM.
                                newDtmCatalog.RejectChanges();
                            }
                            
                        }

					    // The reader is advanced only between entries, never past the last one, so
					    // exactly count entries are visited. This call sits inside the try, so
					    // when an earlier step throws, the next entry is not fetched and the
					    // following iteration reprocesses the same entry.
					    if ( i < count - 1 )
					    {
					        entry = _dtmInfoReader.NextDtmEntry();
					    }
					}
					catch (Exception ex)
					{
						string message = progId + FrameProjectResources.FrameProjectColon + ex.Message;
						LogEvent(LogEventTypeEnum.exception, message, ex);
						Errors.Add(message);
					}

					// Check and reset the current directory if DTM caused change the directory  
					if (!appDirectory.Equals(Directory.GetCurrentDirectory()))
					{
						LogEvent(LogEventTypeEnum.warning, DTMCatalogResources.LogWarningDtmHasChangedWorkingDirectory);
						Directory.SetCurrentDirectory(appDirectory);
					}
				}

				// Runs after all DTMs so identification data can be built across every device type
				// registered in this session.
				_deviceIdentificationBuilder.BuildDeviceIdentification();

				DTMCatalogDataset.DTMModificationFlagRow modificationRow;
				DataRowCollection modificationRowCollection = newDtmCatalog.DTMModificationFlag.Rows;
				
				// The flag table holds at most one row; it is created on first use and otherwise
				// reused.
				if (modificationRowCollection.Count == 0 )
				{
					modificationRow = newDtmCatalog.DTMModificationFlag.NewDTMModificationFlagRow();
					newDtmCatalog.DTMModificationFlag.AddDTMModificationFlagRow(modificationRow);
				}
				else
				{
					modificationRow = (DTMCatalogDataset.DTMModificationFlagRow)modificationRowCollection[0];
				}

				// The modification flag is stored in system registry. To handle unit tests in a correct way, the
				// CreateRegistryReader should be overwritten in own classes.
				modificationRow.LastUUID = CreateRegistryReader().ReadDtmModificationFlag();   

				// On cancel the uncommitted rows are rejected and no BuildFinished event is
				// raised, so listeners receive no catalogue for a cancelled build.
				if ( IsCancel )
				{
					LogEvent(LogEventTypeEnum.info, DTMCatalogResources.LogInfoDtmCatalogBuildFinished);
					
					// Only rows added since the last AcceptChanges are rolled back; DTMs already
					// committed in the loop stay in the dataset.
					newDtmCatalog.RejectChanges();
					return;
				}

				// Create the new dtm catalog instance class
				var newCatalog = new DTMCatalogData( this );

				// Only device types added in this session are reported, keyed by DeviceTypeID.
				FoundDtmDeviceTypes = new List<FoundDtmDeviceTypeInfo>();

				// Collect all device types from the newly registered information
				foreach ( DTMCatalogDataset.DeviceTypeRow deviceTypeRow in AddedDeviceTypeRows.Values )
				{
					// Create the new device type info entry
					var deviceTypeInfoEntry = new DTMCatalogData.DeviceTypeInfoEntry( newCatalog, deviceTypeRow );

					var foundDtmDeviceTypeInfo =
						new FoundDtmDeviceTypeInfo( deviceTypeRow.DeviceTypeID, deviceTypeInfoEntry );

					FoundDtmDeviceTypes.Add( foundDtmDeviceTypeInfo );
					}

				// Enable ADO infrastructure to include the last new DtmInfoRow and the related added rows
				newDtmCatalog.AcceptChanges();

				// Failures here are swallowed inside MakeTestFile and never stop the BuildFinished
				// event.
				MakeTestFile(newDtmCatalog);

				// Finally report the built DTM Catalog
				String errorString = String.Join("\n\n", Errors.ToArray());
				RaiseBuildFinishedEvent(newDtmCatalog, errorString);

                LogEvent(LogEventTypeEnum.info, DTMCatalogResources.LogInfoDtmCatalogBuildFinished);
			}
            catch ( COMEnvironmentBrokenException e )
            {
                LogEvent( LogEventTypeEnum.error, e.Message );

                throw;
            }
			catch (ThreadAbortException)
			{
			}
			catch (Exception e)
			{
                string message = DTMCatalogResources.LogExceptionDtmCatalogBuildFailed + Environment.NewLine + e.Message;
				// The dataset may be null if CreateAndInitDataset failed, or may hold partly built
				// rows.
				RaiseBuildFinishedEvent( newDtmCatalog, message );
			}
			finally
			{
				// The finally block runs on every exit path, including cancel and rethrown
				// exceptions.
				_dtmInfoReader.DtmError -= RaiseDtmErrorEvent;
			    _deviceIdentificationBuilder = null;
			}
		}

        /// <summary>
        /// Virtual so a derived class can supply a reader that does not touch the registry.
        /// </summary>
        protected virtual RegistryReader CreateRegistryReader()
        {
            return new RegistryReader();
        }

	    private static DTMCatalogDataset.ProtocolRow FindProtocol( DTMCatalogDataset catalogDataset, Guid protocolId )
	    {
	        return catalogDataset.Protocol.FindByProtocolID( protocolId );
	    }

	    /// <summary>
		/// Creates a new empty catalog dataset and initializes it with known
		/// protocols and device types.
		/// </summary>
		/// <returns></returns>
		private static DTMCatalogDataset CreateAndInitDataset()
		{
			var newDataset = new DTMCatalogDataset();

            // Add new container intern protocols

            Guid protocolId = (Guid)FdtCategories.ProfibusDpv0;
            // The dataset is new and empty here, so these lookups always return null; they keep
            // the seeding idempotent.
            if ( FindProtocol( newDataset, protocolId ) == null)
            {
                DTMCatalogDataset.ProtocolRow profibusDpv0 = newDataset.Protocol.NewProtocolRow();
                profibusDpv0.ProtocolID = protocolId;
                profibusDpv0.Name = HumanReadableNameResolver.GetWellKnownNameForBusCategory(protocolId.ToString("D"));
                newDataset.Protocol.AddProtocolRow(profibusDpv0);
            }

            protocolId = (Guid)FdtCategories.ProfibusDpv1;
            if ( FindProtocol( newDataset, protocolId ) == null)
            {
                DTMCatalogDataset.ProtocolRow profibusDpv1 = newDataset.Protocol.NewProtocolRow();
                profibusDpv1.ProtocolID = protocolId;
                profibusDpv1.Name = HumanReadableNameResolver.GetWellKnownNameForBusCategory( protocolId.ToString( "D" ) );
                newDataset.Protocol.AddProtocolRow(profibusDpv1);
            }

            protocolId = (Guid)FdtCategories.Hart;
            if ( FindProtocol( newDataset, protocolId ) == null)
            {
                DTMCatalogDataset.ProtocolRow hart = newDataset.Protocol.NewProtocolRow();
                hart.ProtocolID = protocolId;
                hart.Name = HumanReadableNameResolver.GetWellKnownNameForBusCategory( protocolId.ToString( "D" ) );
                newDataset.Protocol.AddProtocolRow( hart );
            }
           
            // Add the container intern dtm types
            string[] dtmTypes = Enum.GetNames( typeof(DtmCategory) );
            // One DTMType row per DtmCategory name, so later FindByType lookups by enum name
            // succeed.
            foreach (string dtmType in dtmTypes)
			{       
				if (newDataset.DTMType.FindByType( dtmType ) == null)
				{
					newDataset.DTMType.AddDTMTypeRow(dtmType);
				}
			}
			
			// Avoid the addition of unchanged rows
			newDataset.AcceptChanges();

			return newDataset;
		}

		/// <summary>
		/// Gets an existing or newly created DTMVendorRow.
		/// </summary>
		/// <param name="dtmCatalog"></param>
		/// <param name="name"></param>
		/// <returns></returns>
		private static DTMCatalogDataset.DTMVendorRow GetVendorRow( DTMCatalogDataset dtmCatalog, string name )
		{

			DTMCatalogDataset.DTMVendorDataTable vendorDt = dtmCatalog.DTMVendor;

			// First search in memory
			DTMCatalogDataset.DTMVendorRow vendorRow =
				vendorDt.FirstOrDefault( v => string.Compare( v.Name, name, StringComparison.InvariantCultureIgnoreCase ) == 0 );
			if (vendorRow == null)
			{
				vendorRow = vendorDt.NewDTMVendorRow();
				vendorRow.Name = name;
				vendorDt.AddDTMVendorRow( vendorRow );
			}

			return vendorRow;
		}
	
		/// <summary>
		/// Gets an existing or newly created DeviceVendorRow.
		/// </summary>
		/// <param name="dtmCatalog"></param>
		/// <param name="name"></param>
		/// <returns></returns>
		private static DTMCatalogDataset.DeviceVendorRow GetDeviceVendorRow( DTMCatalogDataset dtmCatalog, string name )
		{

			DTMCatalogDataset.DeviceVendorDataTable vendorDt = dtmCatalog.DeviceVendor;

			// First search in memory
			DTMCatalogDataset.DeviceVendorRow vendorRow =
				vendorDt.FirstOrDefault( v => string.Compare( v.Name, name, StringComparison.InvariantCultureIgnoreCase ) == 0 );
			if (vendorRow == null)
			{
				vendorRow = vendorDt.NewDeviceVendorRow();
				vendorRow.Name = name;
				vendorDt.AddDeviceVendorRow( vendorRow );
			}

			return vendorRow;
		}
	
				
		/// <summary>
		/// Gets an existing DeviceClassificationRow.
		/// </summary>
		/// <param name="dtmCatalog"></param>
		/// <param name="classification"></param>
		/// <returns></returns>
		private static DTMCatalogDataset.DeviceClassificationRow GetClassificationRow(DTMCatalogDataset dtmCatalog,
			DTMClassification classification)
		{
			// First match by name, ignoring case; otherwise fall back to the numeric enum value as
			// ClassificationId. The result may be null.
			for (int i = 0, count = dtmCatalog.DeviceClassification.Count; i < count; i++)
			{
				DTMCatalogDataset.DeviceClassificationRow deviceClassificationRow = dtmCatalog.DeviceClassification[i];

                int iComp = string.Compare(deviceClassificationRow.Classification, classification.ToString(), StringComparison.OrdinalIgnoreCase);
				if (iComp == 0)
				{
					return deviceClassificationRow;
				}
			}

			DTMCatalogDataset.DeviceClassificationRow deviceClassificationRow2 =
				dtmCatalog.DeviceClassification.FindByClassificationID((int)classification);
			return deviceClassificationRow2;
		}

      

		/// <summary>
		/// Gets an existing or newly adds a DTMTypeRow to the catalog.
		/// </summary>
		/// <param name="dtmCatalog"></param>
		/// <param name="type"></param>
		/// <returns></returns>
		private static DTMCatalogDataset.DTMTypeRow GetOrAddDtmTypeRow(DTMCatalogDataset dtmCatalog, DtmCategory type)
		{
			string typeAsString = type.ToString();
			DTMCatalogDataset.DTMTypeRow dtmTypeRow = dtmCatalog.DTMType.FindByType( typeAsString );

			if (dtmTypeRow != null)
			{
				return dtmTypeRow;
			}

			DTMCatalogDataset.DTMTypeRow newDtmTypeRow = dtmCatalog.DTMType.AddDTMTypeRow( typeAsString );
			
			return newDtmTypeRow;
		}

		/// <summary>
		/// Gets an existing or newly creates a DataSetFormatRow
		/// </summary>
		/// <param name="dtmCatalog"></param>
		/// <param name="formatId"></param>
		/// <param name="description"></param>
		/// <returns></returns>
		private static DTMCatalogDataset.DataSetFormatRow GetDataSetFormatRow( DTMCatalogDataset dtmCatalog,
			Guid formatId,
			 string description )
		{
			DTMCatalogDataset.DataSetFormatRow formatRow =
				dtmCatalog.DataSetFormat.FindByFormatID( formatId );
			if (formatRow == null)
			{
				formatRow = dtmCatalog.DataSetFormat.NewDataSetFormatRow();
				formatRow.FormatID = formatId;
				formatRow.Description = description;
				dtmCatalog.DataSetFormat.AddDataSetFormatRow( formatRow );
			}

			return formatRow;
		}

		/// <summary>
		/// Gets or creates a ProtocolRow
		/// </summary>
		/// <param name="dtmCatalog"></param>
		/// <param name="protocolId"></param>
		/// <param name="name"></param>
		/// <returns></returns>
		private static DTMCatalogDataset.ProtocolRow GetProtocolRow( DTMCatalogDataset dtmCatalog,
			Guid protocolId,
			 string name )
		{
			DTMCatalogDataset.ProtocolRow protocolRow =
				dtmCatalog.Protocol.FindByProtocolID( protocolId );
			if (protocolRow == null)
			{
				protocolRow = dtmCatalog.Protocol.NewProtocolRow();
				protocolRow.Name = name;
				protocolRow.ProtocolID = protocolId;
				dtmCatalog.Protocol.AddProtocolRow( protocolRow );
			}

			return protocolRow;
		}

		/// <summary>
		/// Creates the DTM info row.
		/// </summary>
		/// <param name="dtmCatalog">The DTM catalog.</param>
		/// <param name="name">The name.</param>
		/// <returns></returns>
		private static DTMCatalogDataset.DTMInfoRow CreateDtmInfoRow( DTMCatalogDataset dtmCatalog, string name )
		{
			// 1) Create an empty row in the DtmInfo table
			DTMCatalogDataset.DTMInfoRow dtmInfoRow = dtmCatalog.DTMInfo.NewDTMInfoRow();
			dtmInfoRow.Name = name;
			dtmInfoRow.FDTXML = String.Empty;
			dtmCatalog.DTMInfo.AddDTMInfoRow( dtmInfoRow );
			return dtmInfoRow;
		}
		
		/// <summary>
		/// Creates the device classification row.
		/// </summary>
		/// <param name="dtmCatalog">The DTM catalog.</param>
		/// <param name="deviceTypeRow">The device type row.</param>
		/// <param name="dtmDeviceType">Type of the DTM device.</param>
		private static void CreateDeviceClassificationRow( DTMCatalogDataset dtmCatalog,
			DTMCatalogDataset.DeviceTypeRow deviceTypeRow, XmlElement dtmDeviceType )
		{
			// Create a DeviceClassificationRow entry, add it and assign it to the DeviceTypeRow.

			DTMClassification classification = DTMClassification.notSpecified;

            XmlAttribute classificationAttribute = dtmDeviceType.GetAttributeNode("classificationId");

            if (classificationAttribute != null)
            {
                // Case-insensitive parse; an unknown value throws ArgumentException and fails the
                // whole DTM.
                classification =
                    (DTMClassification) Enum.Parse(typeof(DTMClassification),
                                                   classificationAttribute.Value, true);
            }
            // Stores the ClassificationId name when a mapping exists, otherwise the
            // DTMClassification name.
            ClassificationId? check = EnumConverter.ConvertDtmClassificationtoClassificationId(classification);

			dtmCatalog.DeviceClassification.AddDeviceClassificationRow(
                check != null ? check.ToString() : classification.ToString(), null, deviceTypeRow);
		}
		/// <summary>
		/// Creates a supported protocol row.
		/// </summary>
		/// <param name="dtmCatalog">The DTM catalog.</param>
		/// <param name="deviceTypeRow">The device type row.</param>
		/// <param name="protocolRow">The protocol row.</param>
		private static void CreateSupportedProtocolRow( DTMCatalogDataset dtmCatalog,
			DTMCatalogDataset.DeviceTypeRow deviceTypeRow, DTMCatalogDataset.ProtocolRow protocolRow )
		{
			DTMCatalogDataset.SupportedProtocolsRow supportedProtocols = dtmCatalog.SupportedProtocols.NewSupportedProtocolsRow();
			supportedProtocols.ProtocolRow = protocolRow;
			supportedProtocols.ProtocolID = protocolRow.ProtocolID;
			supportedProtocols.DeviceTypeRow = deviceTypeRow;
			dtmCatalog.SupportedProtocols.AddSupportedProtocolsRow( supportedProtocols );
		}
				
		
		/// <summary>
		/// Creates a required protocol row.
		/// </summary>
		/// <param name="dtmCatalog">The DTM catalog.</param>
		/// <param name="deviceTypeRow">The device type row.</param>
		/// <param name="protocolRow">The protocol row.</param>
		private static void CreateRequiredProtocolRow( DTMCatalogDataset dtmCatalog,
			DTMCatalogDataset.DeviceTypeRow deviceTypeRow, DTMCatalogDataset.ProtocolRow protocolRow )
		{
			DTMCatalogDataset.RequiredProtocolsRow requiredProtocol = dtmCatalog.RequiredProtocols.NewRequiredProtocolsRow();
			requiredProtocol.ProtocolRow = protocolRow;
			requiredProtocol.ProtocolID = protocolRow.ProtocolID;
			requiredProtocol.DeviceTypeRow = deviceTypeRow;
			dtmCatalog.RequiredProtocols.AddRequiredProtocolsRow( requiredProtocol );
		}

		/// <summary>
		/// Sets the type of the DTM for a device.
		/// </summary>
		/// <param name="dtmCatalog">The DTM catalog.</param>
		/// <param name="deviceTypeRow">The device type row.</param>
		/// <param name="dtmDeviceType">Type of the DTM device.</param>
		/// <param name="progId"></param>
		private DtmCategory SetDtmTypeForDevice( DTMCatalogDataset dtmCatalog,
			DTMCatalogDataset.DeviceTypeRow deviceTypeRow, XmlNode dtmDeviceType, string progId )
		{
			// 4) Handle "dt:type" attribute
			//------------------------------
            DtmCategory dtmType = XmlFunctions.GetDtmType( progId, dtmDeviceType.OuterXml, this );
            
			DTMCatalogDataset.DTMTypeRow dtmTypeRow = GetOrAddDtmTypeRow(dtmCatalog, dtmType);
			deviceTypeRow.DTMTypeRow = dtmTypeRow;
			deviceTypeRow.Type = dtmType.ToString();
			
			return dtmType;
		}

		/// <summary>
		/// Creates the device identification rows.
		/// </summary>
		/// <param name="dtmCatalog">The DTM catalog.</param>
		/// <param name="deviceTypeRow">The device type row.</param>
		/// <param name="dtmDeviceType">Type of the DTM device.</param>
		private static void CreateDeviceIdentificationRows( DTMCatalogDataset dtmCatalog,
			DTMCatalogDataset.DeviceTypeRow deviceTypeRow, XmlElement dtmDeviceType )
		{
			// 5) For each RequiredProtocol in DeviceTypeRow:
			//	 a) Determine DeviceIdentification node
			//   b) For each Protocol in DeviceIdentificationNode insert DeviceIdentificationRow
			//      I.e. for every required protocol one device identification node has to exist

			string manufacturerName = string.Empty;
			string deviceTypeId = string.Empty;
			string subDeviceType = string.Empty;

			// 1) Determine the manufacturer ID
			XmlAttribute manufacturerIdAttribute = dtmDeviceType.GetAttributeNode( "manufacturerId" );
			XmlAttribute xAttribute = dtmDeviceType.GetAttributeNode( "deviceTypeId" );	/* e.g. 0x00A (temperature) */
			XmlAttribute xAttribute2 = dtmDeviceType.GetAttributeNode( "subDeviceType" );

			if (manufacturerIdAttribute != null)
			{
				manufacturerName = manufacturerIdAttribute.Value;
			}
			if (xAttribute != null)
			{

				string deviceType = xAttribute.Value;
				// Required protocol rows must already exist, so this must run after
				// CreateDeviceProtocolRows.
				DTMCatalogDataset.RequiredProtocolsRow[] requiredProtocols = deviceTypeRow.GetRequiredProtocolsRows();
				if (requiredProtocols != null)
				{
					foreach (DTMCatalogDataset.RequiredProtocolsRow requiredProtocol in requiredProtocols)
					{
						Guid protocol = requiredProtocol.ProtocolID;
						//Profibus dpv0 or dpv1?
						if (protocol.CompareTo((Guid)FdtCategories.ProfibusDpv0) == 0 ||
							protocol.CompareTo((Guid)FdtCategories.ProfibusDpv1) == 0)
						{
							int devTypeAsNumber;
							// For PROFIBUS a decimal type id is rewritten as four lowercase hex
							// digits, e.g. "42" becomes "002a"; any other text is only lowercased.
							// This is applied once, for the first DPV0 or DPV1 entry only.
							if ( Int32.TryParse( deviceType, out devTypeAsNumber ))
							{
								deviceType = devTypeAsNumber.ToString( "x4", CultureInfo.InvariantCulture );
							}
							else if ( deviceType != null )
							{
								deviceType = deviceType.ToLower( CultureInfo.InvariantCulture );
							}
							break;
						}
					}
				}
				deviceTypeId = deviceType;
			}

			// ba-1310 
			// The IdentNodeXml is built as an XML document string
			string identNodeXml =
				@"<?xml version='1.0' ?><FDT xmlns='x-schema:DTMDeviceTypeIdentSchema.xml' xmlns:ident='x-schema:DTMIdentSchema.xml' xmlns:fdt='x-schema:FDTDataTypesSchema.xml'>" +
				"  <DeviceIdentifications>" +
				"    <DeviceIdentification ident:idDTMSupportLevel='specificSupport' xmlns:ident='x-schema:DTMIdentSchema.xml'>" +
				"      <IdBusProtocol ident:protocolSpecificName='not applicable' />" +
				"      <IdBusProtocolVersion ident:protocolSpecificName='not applicable' />" +
				"      <IdManufacturer ident:protocolSpecificName='not applicable' ident:value='{0}'/>" +
				"      <IdTypeID ident:protocolSpecificName='not applicable' ident:value='{1}'/>" +
				"      <IdSoftwareRevision ident:protocolSpecificName='not applicable' />" +
				"      <IdHardwareRevision ident:protocolSpecificName='not applicable' />" +
				"    </DeviceIdentification>" +
				"  </DeviceIdentifications>" +
				"</FDT>";

            // The values are inserted unescaped; a quote or angle bracket in an attribute would
            // make this XML malformed.
            identNodeXml = string.Format(identNodeXml, manufacturerName, deviceTypeId);

			if (xAttribute2 != null)
			{
				subDeviceType = xAttribute2.Value;
			}

			DTMCatalogDataset.RequiredProtocolsRow[] deviceRequiredProtocols = deviceTypeRow.GetRequiredProtocolsRows();
			// With no required protocol, one identification row with an empty ProtocolID is still
			// added, so every device type has at least one.
			if (deviceRequiredProtocols.Length == 0)
			{
				//We can't loop, so do it like this:
				DTMCatalogDataset.DeviceIdentificationRow newRow = dtmCatalog.DeviceIdentification.NewDeviceIdentificationRow();
				newRow.FDTXML = String.Empty;
                newRow.FDTXmlType = identNodeXml;
				newRow.ProtocolID = Guid.Empty;
				newRow.DeviceTypeRow = deviceTypeRow;
				newRow.SubDeviceType = subDeviceType;
			    dtmCatalog.DeviceIdentification.AddDeviceIdentificationRow( newRow );
			}
			else
			{
				foreach (DTMCatalogDataset.RequiredProtocolsRow deviceRequiredProtocol in deviceRequiredProtocols)
				{
					DTMCatalogDataset.DeviceIdentificationRow newRow = dtmCatalog.DeviceIdentification.NewDeviceIdentificationRow();
					newRow.FDTXML = String.Empty;
                    newRow.FDTXmlType = identNodeXml;
					newRow.ProtocolID = deviceRequiredProtocol.ProtocolID;
					newRow.DeviceTypeRow = deviceTypeRow;
					newRow.SubDeviceType = subDeviceType;
					dtmCatalog.DeviceIdentification.AddDeviceIdentificationRow( newRow );
				}
			}
		}

        /// <summary>
        /// Creates the device icon.
        /// </summary>
        /// <param name="deviceTypeRow">The device type row.</param>
        /// <param name="dtmDeviceType">Type of the DTM device.</param>
        /// <param name = "namespaceManager"></param>
        /// <param name = "isBlockDevice"></param>
		private void CreateDeviceIcon(DTMCatalogDataset.DeviceTypeRow deviceTypeRow, XmlNode dtmDeviceType, XmlNamespaceManager namespaceManager, bool isBlockDevice)
		{

			deviceTypeRow.DeviceIcon = string.Empty;
			XmlNodeList nodeList = dtmDeviceType.SelectNodes( isBlockDevice ? "bdt:BlockIcon" : "fdt:DeviceIcon", namespaceManager );

			// With no icon element the icon stays an empty string, never null.
			if (null == nodeList || nodeList.Count == 0)
			{
				return;
			}

			foreach (XmlNode node in nodeList)
			{
                XmlAttributeCollection xac = node.Attributes;

                if (xac != null)
                {
                    XmlAttribute attribute2 = xac["deviceGraphicState"];
                    // Only icons without a state or with state "device" are taken; the first
                    // usable one wins.
                    if ( attribute2 != null && attribute2.Value != "device")
                    {
                        continue;
                    }
                }
                // xac is dereferenced here even when it was null above.
                XmlAttribute attribute = xac[isBlockDevice ?"fdt:path" : "path"];
                if ( attribute != null )
                {
                    string elementValue = attribute.Value;
                    // A relative path with backslashes is anchored at C:\ and doubled separators
                    // are collapsed, e.g. "dir\\icon.ico" becomes "C:\dir\icon.ico".
                    if (elementValue.Contains(@"\") && ! elementValue.Contains(@":\"))
                    {
                        elementValue= @"C:\" + elementValue;

                        while ( elementValue.Contains(@"\\") )
                        {
                            elementValue= elementValue.Replace(@"\\", @"\"); 
                        }
                    }
                    try
                    {
                        // avoid Exceptions from Uri constructor 
                        // escape-able string to avoid UriFormatException
                        elementValue = new Uri(elementValue).LocalPath;
                    }
                    catch (UriFormatException)
                    {
                        string warnMessage = string.Format(CultureInfo.InvariantCulture,
                                DTMCatalogResources.UriFormatExceptionDeviceIcon,
                                attribute.Value);
                        LogEvent(LogEventTypeEnum.error, warnMessage);
                        // On a malformed URI the raw attribute value is stored unchanged.
                        elementValue = attribute.Value;
                    }   
                    deviceTypeRow.DeviceIcon = elementValue;
                    return;
                }
			}
        }

		/// <summary>
		/// Creates the device protocol rows.
		/// </summary>
		/// <param name="dtmCatalog">The DTM catalog.</param>
		/// <param name="deviceTypeRow">The device type row.</param>
		/// <param name="dtmDeviceType">Type of the DTM device.</param>
		/// <param name="namespaceManager"></param>
		private void CreateDeviceProtocolRows(DTMCatalogDataset dtmCatalog,
			DTMCatalogDataset.DeviceTypeRow deviceTypeRow, XmlNode dtmDeviceType, XmlNamespaceManager namespaceManager)
		{
			XmlNode elementBusCategories = dtmDeviceType.SelectSingleNode( "fdt:BusCategories", namespaceManager );
			if (null == elementBusCategories)
			{
				return;
			}

			XmlNodeList nodeListBusCategory = elementBusCategories.SelectNodes( "fdt:BusCategory", namespaceManager );
			if (null == nodeListBusCategory || nodeListBusCategory.Count == 0)
			{
				return;
			}

			foreach (XmlNode nodeBusCategory in nodeListBusCategory)
			{
				XmlElement busCategoryElement = nodeBusCategory as XmlElement;
				if (null != busCategoryElement)
				{
					XmlAttribute busCategoryAttribute = busCategoryElement.GetAttributeNode( "busCategory" );
					if (null == busCategoryAttribute)
					{
						string message =string.Format(CultureInfo.InvariantCulture,
							DTMCatalogResources.RuntimeFrameExceptionTagNotFoundInXmlDescription,
						                              "fdt:BusCategory");
						throw new RuntimeFrameException(this, message);
					}

					// Determine protocol information
					var protocolId = new Guid( busCategoryAttribute.Value );
					string name = HumanReadableNameResolver.GetWellKnownNameForBusCategory( protocolId.ToString( ) );
					// The resolver returns the GUID string itself for unknown categories; then the
					// DTM's own busCategoryName is used, and the GUID again if that is empty.
					if (name == protocolId.ToString())
					{
						XmlAttribute busCategoryNameAttribute = busCategoryElement.GetAttributeNode( "busCategoryName" );
						if (busCategoryNameAttribute != null)
                        {
							name = busCategoryNameAttribute.Value;
                        }
						if (name.Length == 0)
                        {
							name = protocolId.ToString();
                        }
                    }

					// Create the ProtocolRow, if not exists
					DTMCatalogDataset.ProtocolRow protocolRow = GetProtocolRow( dtmCatalog, protocolId, name );

					// Following procedure was proposed by the FDT Group.
					// The list of supported protocols may only be set for Communication DTMs. Gateway DTMs don't support
					// protocols!
					bool support = deviceTypeRow.DTMTypeRow.Type == DtmCategory.InterfaceCommunicationDtm.ToString( );
					if (support)
					{
						CreateSupportedProtocolRow( dtmCatalog, deviceTypeRow, protocolRow );
						continue;
					}

					// Create DeviceProtocolRow by reading the CommunicationTypeEntry elements within the BusCategory element
					bool requiredFound = false;
					XmlNodeList nodeListCommunicationTypeEntry = busCategoryElement.SelectNodes(
						"fdt:CommunicationTypeEntry", namespaceManager );
					if (null != nodeListCommunicationTypeEntry && nodeListCommunicationTypeEntry.Count > 0)
					{
						foreach (XmlNode nodeCommunicationTypeEntry in nodeListCommunicationTypeEntry)
						{
							XmlElement communicationTypeEntryElement = nodeCommunicationTypeEntry as XmlElement;
							if (null != communicationTypeEntryElement)
							{
								XmlAttribute communicationType = 
									communicationTypeEntryElement.GetAttributeNode( "communicationType" );
								if (null == communicationType)
								{
									string message = string.Format(CultureInfo.InvariantCulture, 
										DTMCatalogResources.RuntimeFrameExceptionTagNotFoundInXmlDescription,
                                                                   "fdt:CommunicationTypeEntry/communicationType");
									throw new RuntimeFrameException(this, message);
								}
								switch (communicationType.Value)
								{
								case "supported":
									CreateSupportedProtocolRow( dtmCatalog, deviceTypeRow, protocolRow );
									requiredFound = true;
									break;
								case "required":
									CreateRequiredProtocolRow( dtmCatalog, deviceTypeRow, protocolRow );
									requiredFound = true;
									break;
								default:
									break;
								}
							}
						}
					}

					// There is one case left: there are no CommunicationTypeEntries.
					// As common sense we assume that the DTM requires this protocol then
					if (!requiredFound)
					{
						CreateRequiredProtocolRow( dtmCatalog, deviceTypeRow, protocolRow );
					}
				}
			}
		}

        /// <summary>
        /// Creates the data set formats.
        /// </summary>
        /// <param name="dtmCatalog">The DTM catalog.</param>
        /// <param name="deviceTypeRow">The device type row.</param>
        /// <param name="dtmDeviceType">Type of the DTM device.</param>
        /// <param name="namespaceManager"></param>
        private void CreateDataSetFormats(DTMCatalogDataset dtmCatalog,
            DTMCatalogDataset.DeviceTypeRow deviceTypeRow, XmlNode dtmDeviceType, XmlNamespaceManager namespaceManager)
        {
            // <fdt:DataSetFormats>
            //   <fdt:Current dataSetID="68BA8241-EAE3-474a-B6BD-FA2F072FB2C4" description="DataType + Scaling + Unit + Vendor specific encoding"/>
            //   <fdt:Supported dataSetID="68BA8241-EAE3-474a-B6BD-FA2F072FB2C4" description="DataType + Scaling + Unit + Vendor specific encoding"/>
            // </fdt:DataSetFormats>

            CreateCurrentDataSetFormat(dtmCatalog, deviceTypeRow, dtmDeviceType, namespaceManager);
            CreateSupportedDataSetFormat(dtmCatalog, deviceTypeRow, dtmDeviceType, namespaceManager);
        }

	    /// <summary>
        /// Creates the data set format for the dt:Current element.
        /// </summary>
        /// <param name="dtmCatalog">The DTM catalog.</param>
        /// <param name="deviceTypeRow">The device type row.</param>
        /// <param name="dtmDeviceType">Type of the DTM device.</param>
        /// <param name="namespaceManager"></param>
		private void CreateCurrentDataSetFormat(DTMCatalogDataset dtmCatalog,
			DTMCatalogDataset.DeviceTypeRow deviceTypeRow, XmlNode dtmDeviceType, XmlNamespaceManager namespaceManager)
		{
			XmlNode elementCurrent = dtmDeviceType.SelectSingleNode( "fdt:DataSetFormats/fdt:Current", namespaceManager );
			if (null == elementCurrent)
			{
				return;
			}

			XmlAttribute dataSetIdAttribute = elementCurrent.Attributes["dataSetID"];
			if (null == dataSetIdAttribute)
			{
				string message = string.Format(CultureInfo.InvariantCulture,
						DTMCatalogResources.RuntimeFrameExceptionTagNotFoundInXmlDescription,
						                       "fdt:DataSetFormats/fdt:Current");
				throw new RuntimeFrameException( this, message );
			}
			Guid dataSetId = new Guid( dataSetIdAttribute.Value );
			XmlAttribute descriptionAttribute = elementCurrent.Attributes["description"];
			string description = descriptionAttribute != null ? descriptionAttribute.Value : string.Empty;
			DTMCatalogDataset.DataSetFormatRow formatRow = GetDataSetFormatRow( dtmCatalog, dataSetId, description );
			deviceTypeRow.DataSetFormatRow = formatRow;
		}

        /// <summary>
        /// Creates the data set format for the dt:Supported element.
        /// </summary>
        /// <param name="dtmCatalog">The DTM catalog.</param>
        /// <param name="deviceTypeRow">The device type row.</param>
        /// <param name="dtmDeviceType">Type of the DTM device.</param>
        /// <param name="namespaceManager"></param>
		private void CreateSupportedDataSetFormat(DTMCatalogDataset dtmCatalog,
			DTMCatalogDataset.DeviceTypeRow deviceTypeRow, XmlNode dtmDeviceType, XmlNamespaceManager namespaceManager)
		{
			XmlNodeList nodeListSupported = dtmDeviceType.SelectNodes( "fdt:DataSetFormats/fdt:Supported", namespaceManager );
			if (null == nodeListSupported || nodeListSupported.Count == 0)
			{
				return;
			}

			foreach (XmlNode nodeSupported in nodeListSupported)
			{
				XmlAttribute dataSetIdAttribute = nodeSupported.Attributes["dataSetID"];
				if (null == dataSetIdAttribute)
				{
                    string message = string.Format(CultureInfo.InvariantCulture,
                            DTMCatalogResources.RuntimeFrameExceptionTagNotFoundInXmlDescription,
						    "fdt:DataSetFormats/fdt:Supported/dataSetID");
                    throw new RuntimeFrameException(this, message);
				}
				Guid dataSetId = new Guid( dataSetIdAttribute.Value );
				XmlAttribute descriptionAttribute = nodeSupported.Attributes["description"];
				string description = descriptionAttribute != null ? descriptionAttribute.Value : string.Empty;
				DTMCatalogDataset.DataSetFormatRow formatRow = GetDataSetFormatRow( dtmCatalog, dataSetId, description );
				XmlAttribute levelOfSupportAttribute = nodeSupported.Attributes["levelOfSupport"];
				// A missing levelOfSupport is stored as "partial".
				string levelOfSupport = levelOfSupportAttribute != null ? levelOfSupportAttribute.Value : "partial";
				var newRow = dtmCatalog.SupportedDataSetFormats.NewSupportedDataSetFormatsRow( );
				newRow.DataSetFormatRow = formatRow;
				newRow.DeviceTypeRow = deviceTypeRow;
				newRow.FormatID = dataSetId;
				newRow.SupportLevel = levelOfSupport;
				dtmCatalog.SupportedDataSetFormats.AddSupportedDataSetFormatsRow( newRow );
			}
		}

		/// <summary>
		/// Adds the DTM info XML to the catalog.
		/// </summary>
		/// <param name="dtmCatalog">The DTM catalog.</param>
		/// <param name="xmlDtmInfo">The XML of the IDtmInformation.GetInformation method.</param>
		/// <param name="dtmProgId">The DTM ProgId.</param>
        /// <param name="isBlockDevice">if set to <c>true</c> [is block device].</param>
		private DTMCatalogDataset.DeviceTypeRow[] AddDtmInfoToCatalog( DTMCatalogDataset dtmCatalog,
			string xmlDtmInfo, string dtmProgId, bool isBlockDevice )
		{
            // Empty input fails here; the exception is caught per DTM by BuildCatalog.
            if (string.IsNullOrEmpty(xmlDtmInfo))
			{
                throw new ArgumentException("DTM specific information - retrieved via Ralronex.Fdt100.IDtmInformation.GetInformation() - cannot be null or empty!");
			}

			try
			{
				XmlNamespaceManager namespaceManager;
			    XmlDocument doc = FDTValidator.ValidateXmlDataDocument( xmlDtmInfo, out namespaceManager );

                DTMCatalogDataset.DeviceTypeRow[] deviceTypeRows =
                    AddDtmInfoToCatalog(dtmCatalog, doc, namespaceManager, dtmProgId, isBlockDevice);
                return deviceTypeRows;
			}
			catch (Exception e)
			{
                // Every parsing failure below is wrapped into one causal exception naming this
                // step.
                throw RuntimeFrameException.GetCausalException(
						this, DTMCatalogResources.RuntimeFrameExpectionAddDtmInfoToCatalogFailed, e );
			}
		}

        /// <summary>
        /// Adds the DTM info XML to the catalog.
        /// </summary>
        /// <param name="dtmCatalog">The DTM catalog.</param>
        /// <param name="xmlNode">The XML node with DTM information</param>
        /// <param name="namespaceManager">The namespace manager</param>
        /// <param name="dtmProgId">The DTM ProgId.</param>
        /// <param name="isBlockDevice">if set to <c>true</c> [is block device].</param>
        private DTMCatalogDataset.DeviceTypeRow[] AddDtmInfoToCatalog( DTMCatalogDataset dtmCatalog,
                                       XmlNode xmlNode, XmlNamespaceManager namespaceManager,
                                       string dtmProgId, bool isBlockDevice )
        {
            // These prefixes must match the XPath expressions used by every Create method; the
            // block prefixes exist only when isBlockDevice is set.
            namespaceManager.AddNamespace("dtm", "x-schema:DTMInformationSchema.xml");
            namespaceManager.AddNamespace("fdt", "x-schema:FDTDataTypesSchema.xml");
            if ( isBlockDevice )
            {
                namespaceManager.AddNamespace("btm", "x-schema:BtmInformationSchema.xml");
                namespaceManager.AddNamespace("bdt", "x-schema:BtmDataTypesSchema.xml");    
            }

            // Select the DtmInfo element to extract vendor name and name of DTM
            string dtmInfoNodeXPath = isBlockDevice ? "btm:FDT/btm:BtmInfo" : "dtm:FDT/dtm:DtmInfo";
             
            XmlNode xmlNodeDtmInfo = xmlNode.SelectSingleNode( dtmInfoNodeXPath, namespaceManager );
			if (null == xmlNodeDtmInfo)
			{
				string message =string.Format(CultureInfo.InvariantCulture,
						DTMCatalogResources.RuntimeFrameExceptionTagNotFoundInXmlDescription,
						                             dtmInfoNodeXPath);
				throw new RuntimeFrameException(this, message);
			}
			
			string schemaPathsNodeName = isBlockDevice ? "btm:DtmSchemaPaths" : "dtm:DtmSchemaPaths";

            // Always after the DTM is registered the DTMs Xml-Schema is to be copied and registered
			XmlNode xmlNodeDtmSchemaPaths = xmlNodeDtmInfo.SelectSingleNode( schemaPathsNodeName, namespaceManager );
			if ( xmlNodeDtmSchemaPaths != null )
			{
				// Reinstall the DTM schema files from the paths given by the DTM
				foreach (XmlNode xmlNodeDtmSchemaPath in xmlNodeDtmSchemaPaths.ChildNodes)
				{
					if (xmlNodeDtmSchemaPath != null && !(xmlNodeDtmSchemaPath is XmlComment))
					{
						var xmlNodeDtmSchemaPathAttributes = xmlNodeDtmSchemaPath.Attributes;

						// A schema path element without these attributes throws
						// NullReferenceException and fails the DTM.
						string busCategory = xmlNodeDtmSchemaPathAttributes["fdt:busCategory"].Value;
						string pathValue = xmlNodeDtmSchemaPathAttributes["fdt:path"].Value;

						try
						{
						    var sourcePathUri = new Uri( pathValue );

                            // Schemas are reinstalled before any rows are built, so they are
                            // installed even if the DTM later fails.
                            _dtmSchemaInstaller.ReinstallSchemas( busCategory , sourcePathUri.LocalPath, false );
						}
						catch (UriFormatException)
						{
							string warnMessage = string.Format( CultureInfo.InvariantCulture, 
													DTMCatalogResources.UriFormatExceptionSchemaPath, 
													dtmProgId, pathValue);
							LogEvent(LogEventTypeEnum.error, warnMessage);
							throw new RuntimeFrameException(this, warnMessage);
						}
					}
				}
			}

            // Next create the DTM dataset
			DTMCatalogDataset.DeviceTypeRow[] deviceTypeRows = AddDtmInfoToCatalog( dtmCatalog, xmlNodeDtmInfo, dtmProgId,namespaceManager, isBlockDevice);

            return deviceTypeRows;
        }
		
	
		/// <summary>
		/// Creates the device languages.
		/// </summary>
		/// <param name="dtmCatalog">The DTM catalog.</param>
		/// <param name="deviceTypeRow">The device type row.</param>
		/// <param name="dtmDeviceType">Type of the DTM device.</param>
		/// <param name="namespaceManager"></param>
		private void CreateDeviceLanguages(DTMCatalogDataset dtmCatalog,
			DTMCatalogDataset.DeviceTypeRow deviceTypeRow, XmlNode dtmDeviceType, XmlNamespaceManager namespaceManager)
		{
			// Evaluate the supported languages and create the Supplier Languages table and
			// the junction table between DeviceType table and Supplier Languages table (SupplierLanguages)
			XmlElement languageIdList = (XmlElement)dtmDeviceType.SelectSingleNode( "fdt:SupportedLanguages",
				namespaceManager );

			if (null == languageIdList)
			{
				string message = string.Format(CultureInfo.InvariantCulture, 
					DTMCatalogResources.RuntimeFrameExceptionTagNotFoundInXmlDescription,
                                               "fdt:SupportedLanguages");
				throw new RuntimeFrameException(this, message);
			}
			
			XmlNodeList nodeList = languageIdList.SelectNodes( "fdt:LanguageId", namespaceManager );
			if (null == nodeList || 0 == nodeList.Count)
			{
				return;
			}

			foreach (XmlNode node in nodeList)
			{
				var languageIdElement = node as XmlElement;
				if (null != languageIdElement)
				{
					DTMCatalogDataset.LanguagesRow languageRow = dtmCatalog.Languages.NewLanguagesRow();
					XmlAttribute languageNameAttribute = languageIdElement.GetAttributeNode( "languageId" );
					if (null == languageNameAttribute)
					{
						string message = string.Format(CultureInfo.InvariantCulture,
							DTMCatalogResources.RuntimeFrameExceptionTagNotFoundInXmlDescription,
							                              "fdt:LanguageId/languageId");
						throw new RuntimeFrameException(this, message);
					}

					languageRow.LCID = languageNameAttribute.Value;
					languageRow.DeviceTypeRow = deviceTypeRow;
					dtmCatalog.Languages.AddLanguagesRow( languageRow );
				}
			}
		}

		/// <summary>
		/// Sets the device type information derived from the dt:DtmDeviceType element of the DTM information.
		/// </summary>
		/// <param name="dtmCatalog">The DTM catalog.</param>
		/// <param name="deviceTypeRow">The dtmCatalog device type row.</param>
		/// <param name="dtmDeviceType">The DTM device type DTMs dtmInfo element.</param>
		/// <param name="namespaceManager"></param>
		private void SetDeviceTypeVersionInformation(DTMCatalogDataset dtmCatalog,
			DTMCatalogDataset.DeviceTypeRow deviceTypeRow, XmlElement dtmDeviceType, XmlNamespaceManager namespaceManager)
		{
            // 0) Version information (id, ver, name, version, date): Fill into DeviceType table row
			//-------------------------------------------------------------------------------------

            XmlAttribute xmlAttribute = dtmDeviceType.GetAttributeNode("dtmDevTypeID");

            // A missing id gives Guid.Empty; a malformed one throws FormatException.
            deviceTypeRow.ID = xmlAttribute != null ? new Guid(xmlAttribute.Value) : Guid.Empty;

		    XmlAttribute xaDeviceTypeIdVersion = dtmDeviceType.GetAttributeNode( "dtmDevTypeIDVersion" );
		    int deviceTypeIdVersion;
		    // A missing or non-numeric version is stored as "0".
		    if ((xaDeviceTypeIdVersion == null) || !int.TryParse( xaDeviceTypeIdVersion.Value, out deviceTypeIdVersion ))
            {
		        deviceTypeIdVersion = 0;
            }
		    deviceTypeRow.IDVersion = deviceTypeIdVersion.ToString( CultureInfo.InvariantCulture );
			
			XmlElement versionInformation = (XmlElement)dtmDeviceType.SelectSingleNode( "fdt:VersionInformation",
				namespaceManager );
			if (null == versionInformation)
			{
				string message = string.Format(CultureInfo.InvariantCulture, 
					DTMCatalogResources.RuntimeFrameExceptionTagNotFoundInXmlDescription,
				                      "fdt:VersionInformation");
				throw new RuntimeFrameException(this, message);
			}

			// The vendor row (at least the Name field)
			XmlAttribute vendorAttribute = versionInformation.GetAttributeNode( "vendor" );
			// An absent vendor becomes "unknown"; an empty one is logged but still stored as an
			// empty-named vendor.
			string vendor = vendorAttribute != null ? vendorAttribute.Value : "unknown";
			vendor = vendor.Trim();
			if (string.IsNullOrEmpty(vendor))
			{
				LogEvent( LogEventTypeEnum.error, DTMCatalogResources.LogErrorAttributeVendorOfDtmDeviceTypeIsEmpty );
			}
			DTMCatalogDataset.DeviceVendorRow deviceVendorRow = GetDeviceVendorRow(dtmCatalog, vendor);
			deviceTypeRow.DeviceVendorRow = deviceVendorRow;
			deviceTypeRow.Vendor = deviceVendorRow.Name;

			// The device type row
			XmlAttribute nameAttribute = versionInformation.GetAttributeNode( "name" );
			if (null == nameAttribute)
			{
				string message = string.Format(CultureInfo.InvariantCulture,
						DTMCatalogResources.RuntimeFrameExceptionTagNotFoundInXmlDescription,
						                       "fdt:VersionInformation/name");
				throw new RuntimeFrameException(this, message);
			}
			deviceTypeRow.Name = nameAttribute.Value;
			XmlAttribute versionAttr = versionInformation.GetAttributeNode( "version" );
			deviceTypeRow.Version = versionAttr != null ? versionAttr.Value : string.Empty;
			XmlAttribute dateAttribute = versionInformation.GetAttributeNode( "date" );
			deviceTypeRow.Date = dateAttribute != null ? dateAttribute.Value : string.Empty;
		}

		/// <summary>
		/// Creates complete device type row from the DTM information.
		/// </summary>
		/// <param name="dtmCatalog">The DTM catalog.</param>
		/// <param name="dtmInfoRow">The DTM info row.</param>
		/// <param name="progId">The DTM ProgId.</param>
		/// <param name="dtmInformation">The DTM information.</param>
		/// <param name="namespaceManager"></param>
        /// <param name="dtmDeviceType">The dt:DtmDeviceType element of the DTM information</param>
		private DTMCatalogDataset.DeviceTypeRow CreateDeviceTypeRowWithFullInfos(DTMCatalogDataset dtmCatalog,
			DTMCatalogDataset.DTMInfoRow dtmInfoRow, string progId,
			XmlNode dtmInformation, XmlElement dtmDeviceType, XmlNamespaceManager namespaceManager, bool isBlockDevice)
		{
			var deviceTypeRow = dtmCatalog.DeviceType.NewDeviceTypeRow();
			deviceTypeRow.FDTXML = dtmDeviceType.OuterXml;

			SetDeviceTypeVersionInformation(dtmCatalog, deviceTypeRow, dtmDeviceType, namespaceManager);

			CreateDeviceClassificationRow(dtmCatalog, deviceTypeRow, dtmDeviceType);

			// Add to dtmCatalog, because we setup Device[Protocol|Identification]Rows in next steps.
			// These steps need to find existing and related Device[Protocol|Identification]Rows
			// => Rows MUST know their relationship!
			dtmCatalog.DeviceType.AddDeviceTypeRow( deviceTypeRow );

            // Evaluate the supported languages and create the Supplier Languages table and
            // the junction table between DeviceType table and Supplier Languages table (SupplierLanguages)
            CreateDeviceLanguages( dtmCatalog, deviceTypeRow, dtmDeviceType, namespaceManager );

			CreateDeviceIcon(deviceTypeRow, dtmDeviceType, namespaceManager, isBlockDevice);
			SetDtmTypeForDevice(dtmCatalog, deviceTypeRow, dtmDeviceType, progId);
            CreateDeviceProtocolRows( dtmCatalog, deviceTypeRow, dtmDeviceType, namespaceManager );
            // Identification rows read the required protocols, so this must follow
            // CreateDeviceProtocolRows.
            CreateDeviceIdentificationRows(dtmCatalog, deviceTypeRow, dtmDeviceType);
			CreateDataSetFormats(dtmCatalog, deviceTypeRow, dtmDeviceType, namespaceManager);

			// Create or get a fdt version row
			FDTVersion fdtVersion = DTMCatalogData.GetFDTVersion(dtmInformation, namespaceManager);
			// Any version other than 1.2.x throws NotSupportedException and fails the DTM after
			// its rows are partly built; BuildCatalog rolls them back.
			ValidateSupportedFdtVersion( progId, fdtVersion );

			DTMCatalogDataset.FdtVersionRow fdtVersionRow = GetOrAddFdtVersion(dtmCatalog, fdtVersion.ConvertToNetVersion());
			dtmInfoRow.FdtVersion = fdtVersionRow.FdtVersionID;

			deviceTypeRow.DTMInfoRow = dtmInfoRow;

			return deviceTypeRow;
		}

        private  void ValidateSupportedFdtVersion(string progId, FDTVersion supportedFdtVersion)
        {
            // Only FDT 1.2.x versions are allowed!
            if ( supportedFdtVersion.IsFdt12X == false )
            {
                string message = "DTM with ProgID '" + progId + "' - " + RuntimeFrameResources.ArgumentExceptionSupportedVersionOfCatalogEntryIsWrong;
                LogEvent( LogEventTypeEnum.error, message );
                throw new NotSupportedException( message );
            }
        }

		/// <summary>
		/// Handles the creation of complete device type row from an analysed DTM information.
		/// </summary>
		/// <param name="dtmCatalog">The DTM catalog.</param>
		/// <param name="dtmInfoRow">The DTM info row.</param>
		/// <param name="progId">The DTM ProgId.</param>
		/// <param name="dtmInformation">The DTM information.</param>
        /// <param name="dtmDeviceType">The dt:DtmDeviceType element of the DTM information</param>
		/// <param name="namespaceManager"></param>
        /// <param name="isBlockDevice"></param>
		private DTMCatalogDataset.DeviceTypeRow CreateFullDeviceTypeForIDtmInformation2(DTMCatalogDataset dtmCatalog,
			DTMCatalogDataset.DTMInfoRow dtmInfoRow, string progId,
			XmlNode dtmInformation, XmlElement dtmDeviceType, XmlNamespaceManager namespaceManager, bool isBlockDevice)
		{
			var deviceTypeRow = dtmCatalog.DeviceType.NewDeviceTypeRow();
			deviceTypeRow.FDTXML = dtmDeviceType.OuterXml;

			SetDeviceTypeVersionInformation(dtmCatalog, deviceTypeRow, dtmDeviceType, namespaceManager);

			CreateDeviceClassificationRow(dtmCatalog, deviceTypeRow, dtmDeviceType);

			// Add to dtmCatalog, because we setup Device[Protocol|Identification]Rows in next steps.
			// These steps need to find existing and related Device[Protocol|Identification]Rows
			// => Rows MUST know their relationship!
			dtmCatalog.DeviceType.AddDeviceTypeRow( deviceTypeRow );

            // Evaluate the supported languages and create the Supplier Languages table and
            // the junction table between DeviceType table and Supplier Languages table (SupplierLanguages)
            CreateDeviceLanguages( dtmCatalog, deviceTypeRow, dtmDeviceType, namespaceManager );

			CreateDeviceIcon(deviceTypeRow, dtmDeviceType, namespaceManager, isBlockDevice);
			DtmCategory dtmType = SetDtmTypeForDevice(dtmCatalog, deviceTypeRow, dtmDeviceType, progId);
            CreateDeviceProtocolRows( dtmCatalog, deviceTypeRow, dtmDeviceType, namespaceManager );
			CreateDataSetFormats(dtmCatalog, deviceTypeRow, dtmDeviceType, namespaceManager);

			// Create or get a fdt version row
			FDTVersion fdtVersion = DTMCatalogData.GetFDTVersion(dtmInformation, namespaceManager);
			ValidateSupportedFdtVersion( progId, fdtVersion );
			// Registered only after the version check, so unsupported DTMs never reach the
			// identification builder.
			_deviceIdentificationBuilder.RegisterDeviceType(deviceTypeRow, dtmInformation, dtmDeviceType, 
							namespaceManager, dtmType, fdtVersion);

			DTMCatalogDataset.FdtVersionRow fdtVersionRow = GetOrAddFdtVersion(dtmCatalog, fdtVersion.ConvertToNetVersion());
			dtmInfoRow.FdtVersion = fdtVersionRow.FdtVersionID;
		
			deviceTypeRow.DTMInfoRow = dtmInfoRow;

			return deviceTypeRow;
		}

		/// <summary>
        /// Adds the DtmInfo XML strings to the dataset dtmCatalog.
		/// </summary>
		/// <param name="dtmCatalog">The DTM catalog.</param>
		/// <param name="dtmInfo">The dt:FDT/dt:DtmInfo element of the DTM information.</param>
		/// <param name="dtmProgId">The DTM ProgId.</param>
		/// <param name="namespaceManager"></param>
        /// <param name="isBlockDevice"></param>
		private DTMCatalogDataset.DeviceTypeRow[] AddDtmInfoToCatalog( DTMCatalogDataset dtmCatalog,
					XmlNode dtmInfo, string dtmProgId, XmlNamespaceManager namespaceManager, bool isBlockDevice)
		{
			// Add the input data of the "dt:VersionInformation" element of the dtm information XML document
			// i.e. add a DtmInfoRow to the DTMInfo table
			XmlElement versionInformation = (XmlElement)dtmInfo.SelectSingleNode( "fdt:VersionInformation", namespaceManager );
			if (null == versionInformation)
			{
				string message = string.Format(CultureInfo.InvariantCulture, 
					DTMCatalogResources.RuntimeFrameExceptionTagNotFoundInXmlDescription,
                                               "fdt:VersionInformation");
				throw new RuntimeFrameException(this, message);
			}	
						
			XmlAttribute xaVendor = versionInformation.GetAttributeNode( "vendor" );

			var vendor = xaVendor != null ? xaVendor.Value : "unknown";
			vendor = vendor.Trim();
			if (string.IsNullOrEmpty(vendor))
			{
				LogEvent( LogEventTypeEnum.error, DTMCatalogResources.LogErrorAttributeVendorOfDtmInfoIsEmpty );
			}
				DTMCatalogDataset.DTMVendorRow vendorRow = GetVendorRow(dtmCatalog, vendor);

			XmlAttribute xaName = versionInformation.GetAttributeNode( "name" );
			// A missing name attribute throws NullReferenceException here and fails the DTM.
			DTMCatalogDataset.DTMInfoRow dtmInfoRow = CreateDtmInfoRow(dtmCatalog, xaName.Value);
			dtmInfoRow.FDTXML = dtmInfo.InnerXml;
			dtmInfoRow.Vendor = vendorRow.Name;
			dtmInfoRow.DTMVendorRow = vendorRow;
			// The version-independent ProgId is stored, so all versions of a DTM share one key.
			dtmInfoRow.ProgID = ProgIdHelper.GetVersionIndependentProgId(dtmProgId);
			XmlAttribute xaVersion = versionInformation.GetAttributeNode( "version" );
			dtmInfoRow.Version = xaVersion != null ? xaVersion.Value : string.Empty;
			XmlAttribute xaDate = versionInformation.GetAttributeNode( "date" );
			dtmInfoRow.Date = xaDate != null ? xaDate.Value : string.Empty;
			string xPath = isBlockDevice ? "// btm:BtmBlockTypes/bdt:BtmBlockType" : "// dtm:DtmDeviceTypes/fdt:DtmDeviceType";

            XmlNodeList nodeListDtmDeviceType = dtmInfo.SelectNodes(xPath, namespaceManager);
			
			// We can only add information to the log, because some DTMs don't
			// support the standardized DtmDeviceType elements and rely on ProgIds only
			if (nodeListDtmDeviceType == null || nodeListDtmDeviceType.Count == 0)
			{
				LogEvent( LogEventTypeEnum.info, DTMCatalogResources.LogInfoNoDeviceTypesFound);
				LogEvent( LogEventTypeEnum.info, dtmInfo.OuterXml );
			}

            var deviceTypes = new List <DTMCatalogDataset.DeviceTypeRow>() ;

			if (nodeListDtmDeviceType != null && nodeListDtmDeviceType.Count > 0)
			{
				// Per-type progress appears only when there are several types, e.g. "Prog.Id
				// (2/3)", reusing the current percentage.
				bool showPerDTMTypeProgressInfo = nodeListDtmDeviceType.Count > 1;
				int deviceTypeNumberCount = 1;

				foreach (XmlNode nodeDtmDeviceType in nodeListDtmDeviceType)
				{
					if ( IsCancel )
					{
						break;
					}

					if ( showPerDTMTypeProgressInfo )
					{
						string message =
							string.Format( "{0} ({1}/{2})", dtmProgId, deviceTypeNumberCount++, nodeListDtmDeviceType.Count );

						RaiseBuildProgressEvent( _buildProgress, message );
					}

					var dtmDeviceTypeElement = nodeDtmDeviceType as XmlElement;
					if (null != dtmDeviceTypeElement)
					{
						// The reader decides per device type which builder runs; only the
						// IDtmInformation2 path registers with the identification builder.
						if ( _dtmInfoReader.CheckForIDtmInformation2( ))
						{
                            DTMCatalogDataset.DeviceTypeRow deviceTypeRow = CreateFullDeviceTypeForIDtmInformation2( dtmCatalog, dtmInfoRow, dtmProgId,
							                                            dtmInfo, dtmDeviceTypeElement, namespaceManager, isBlockDevice );
                            if (deviceTypeRow != null)
                            {
                                deviceTypes.Add(deviceTypeRow);
                            }
						}
						else
						{
                            DTMCatalogDataset.DeviceTypeRow deviceTypeRow = CreateDeviceTypeRowWithFullInfos( dtmCatalog, dtmInfoRow, dtmProgId, dtmInfo,
							                                           dtmDeviceTypeElement, namespaceManager, isBlockDevice);
                            if (deviceTypeRow != null)
                            {
                                deviceTypes.Add(deviceTypeRow);
                            }
                        }
					}
				}
			}
	
            return deviceTypes.ToArray();
		}

		/// <summary>
		/// Gets the existing or newly added referred fdtVersion row.
		/// </summary>
		/// <param name="dtmCatalog">The DTM catalog.</param>
		/// <param name="version">The version.</param>
		private DTMCatalogDataset.FdtVersionRow GetOrAddFdtVersion( DTMCatalogDataset dtmCatalog, Version version )
		{
			// The Version fields are compared directly, but stored with -1 mapped to 0, so a
			// two-part version such as 1.2 never matches its stored row and a new row is added
			// each time. Build and revision are also passed in swapped order to AddFdtVersionRow.
			DTMCatalogDataset.FdtVersionRow result =
					dtmCatalog.FdtVersion.FirstOrDefault( row => row.Major == version.Major && 
                                                                 row.Minor == version.Minor && 
                                                                 row.Revision == version.Revision && 
                                                                 row.Build == version.Build);
				
			if (result != null)
			{
				// FDT version exists
				return result;
			}

			// Create and add new FDTVersionRow
			DTMCatalogDataset.FdtVersionRow fdtVersionRow = 
				dtmCatalog.FdtVersion.AddFdtVersionRow(
					version.Major,
					version.Minor,
					version.Build == -1 ? 0 : version.Build,
					version.Revision == -1 ? 0 : version.Revision);
			
			return fdtVersionRow;
		}

		/// <summary>
		/// Gets the ident attribute value.
		/// </summary>
		/// <param name="xPath">The x path.</param>
		/// <param name="node">The node.</param>
		/// <param name="namespaceManager"></param>
		private string GetIdentAttributeValue( string xPath, XmlNode node, XmlNamespaceManager namespaceManager)
		{
			// Form: <ident:IdBusProtocol ident:protocolSpecificName="not applicable" />
			var element = node.SelectSingleNode( xPath, namespaceManager ) as XmlElement;
			if (null == element)
			{
				string message = string.Format(CultureInfo.InvariantCulture, 
                        DTMCatalogResources.LogWarningElementOrAttributeNotFoundInDeviceIdentXml,
						                       xPath);
				LogEvent( LogEventTypeEnum.warning, message );
				return string.Empty;
			}
			
			// Note: When the node has child nodes the attribute has context sensitive information.
			// Such a device identification element, then, is not well-described by one expression (e.g. range 0x0000 - 0xFFFF).
			// We use it here only for information - avoid forbidden char set - string.
			if (element.HasChildNodes)
			{
				// Elements with children describe a range or context rather than one value, so a
				// marker string stands in for them.
				return "REGEXP";
			}
			
			XmlAttribute valueAttribute = element.Attributes["ident:value"];
		
			if ( valueAttribute == null)
			{
				return string.Empty;
			}

			return valueAttribute.Value;
		}

        /// <summary>
        /// Raises the build progress event.
        /// Ensures that the event is thread safe.
        /// </summary>
		/// <param name="progress">The progress.</param>
		/// <param name="message">The message.</param>
		private void RaiseBuildProgressEvent( int progress, string message )
        {
            // The delegate is copied first so an unsubscribe between the null check and the call
            // cannot cause a NullReferenceException.
            EventHandler<BuildProgressEventArgs> buildProgressEvent = BuildProgress;
            if (buildProgressEvent != null)
            {
                buildProgressEvent(this, new BuildProgressEventArgs(progress, message));
            }
        }

        private void RaiseBuildFinishedEvent( DTMCatalogDataset dtmCatalog, string message )
        {
            BuildFinishedEventHandler buildFinishedEvent = BuildFinished;
            if (buildFinishedEvent != null)
            {
                buildFinishedEvent( this, dtmCatalog, message );
            }
        }

        private void RaiseFoundDtmEvent( FoundFdt12xDtmEventArgs foundDtmEventArgs )
        {
            FoundFdt12xDtmEventHandler foundDtmEvent = FoundDtm;
            if ( foundDtmEvent != null )
            {
                foundDtmEvent( this, foundDtmEventArgs );
            }
            
        }

        private void RaiseFoundDtmLoadedEvent( FoundFdt12xDtmLoadedEventArgs foundDtmLoadedEventArgs)
        {
            FoundFdt12xDtmLoadedEventHandler foundDtmLoadedEvent = FoundDtmLoaded;
            if ( foundDtmLoadedEvent  != null)
            {
                foundDtmLoadedEvent( this , foundDtmLoadedEventArgs ); 
            }
        }

        private void RaiseDtmErrorEvent( object sender, string dtmId, string message )
        {
            DTMErrorEventHandler dtmErrorEvent = DtmError;
            if ( dtmErrorEvent != null )
            {
                dtmErrorEvent( sender, dtmId, message );
            }
        }

        private void MakeTestFile(DataSet dtmCatalog)
        {
            try
            {
                bool isCreationActive = Settings.GetSetting("configuration/appSettings/testinstances/add[@key = \"MakeCatalogXMLFile\"]", false);
                if(isCreationActive)
                {
                    string testXmlPath = Settings.GetSetting("configuration/appSettings/directorypaths/add[@key = \"TestXMLPath\"]", null);
                    var pathBuilder = new StringBuilder(testXmlPath);
                    // A missing TestXMLPath setting throws here; the exception is swallowed by the
                    // catch below.
                    if (!testXmlPath.EndsWith("\\", StringComparison.OrdinalIgnoreCase))
                    {
                        pathBuilder.Append("\\");
                    }
            
                    string testXmlFile = Settings.GetSetting("configuration/appSettings/testinstances/add[@key = \"CatalogXMLFile\"]", null);
                    string filePath = pathBuilder.Append(testXmlFile).ToString();
                    
					dtmCatalog.WriteXml(filePath, XmlWriteMode.WriteSchema);
                }
            }
            catch (Exception)
            {
                // do nothing
            }
        }
		#endregion
	}
}
