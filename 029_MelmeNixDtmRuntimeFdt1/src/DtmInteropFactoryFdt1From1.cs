namespace MelmeNix.DtmRuntime.Fdt1
{
    using System;
    
    using Fdt.Dtm;
    using global::Ralronex.Fdt100;
    using MelmeNix.Runtime;
    using MelmeNix.Runtime.Exceptions;
    using ElveLin.Interfaces;
    using IDtm = Ralronex.Fdt100.IDtm;
    
    /// <summary>
    /// Fdt1 specific dtm interop factory.
    /// <para>Creates interop objects for communication with fdt1 dtms and container from a
    /// fdt1 container.</para>
    /// </summary>
    public class DtmInteropFactoryFdt1From1 : IDtmInteropFactory, IDtmInteropFactoryFdt1
    {        
        #region ctors

        /// <summary>
        /// Initializes a new instance of the <see cref="DtmInteropFactoryFdt1From1"/> class.
        /// </summary>
        public DtmInteropFactoryFdt1From1()
        {
        }

        #endregion

        #region public_properties

        /// <summary>
        /// Marks this factory as serving containers of FDT version 1.
        /// </summary>
        int IDtmInteropFactory.SourceFdtVersion => 1;

        #endregion

        #region public_methods

        /// <summary>
        /// Initializes the interop factory with specified aspects used by the
        /// parent container.
        /// </summary>
        /// <param name="baseAspects">
        /// The aspects composition that is used for initialization.
        /// </param>
        public void Initialize(IBaseAspects baseAspects)
        {
            //for now there are no specific aspects
        }

        /// <summary>
        /// Determines whether a type provider such as a Device Type Manager can
        /// be used to replace another type provider <paramref name="oldType"/>, according to
        /// the currently used Dataset Format.
        /// </summary>
        /// <param name="oldType">
        /// The instance of a type provider which is to be replaced by the instance
        /// specified with <paramref name="newType"/>.
        /// </param>
        /// <param name="newType">
        /// The instance of a type provider that may be used to replace the object
        /// <paramref name="oldType"/>.
        /// </param>
        /// <param name="errorMessage">
        /// An optional error message if <paramref name="newType"/> cannot be used
        /// to replace <paramref name="oldType"/>.
        /// </param>
        /// <returns>
        /// True if <paramref name="newType"/> may be used to replace <paramref name="oldType"/>;
        /// otherwise false.
        /// </returns>
        public bool ValidateReplaceOnDatasetFormat(ITypeInfoProvider oldType, ITypeInfoProvider newType, out string errorMessage)
        {
            // Both types must be FDT 1 providers; any other provider throws instead of returning
            // false.
            var oldTypeFdt1 = oldType as ITypeInfoProviderFdt1 ?? throw new ArgumentException(String.Format("argument must be of type {0}", typeof(ITypeInfoProviderFdt1)), "oldType");
            var newTypeFdt1 = newType as ITypeInfoProviderFdt1 ?? throw new ArgumentException(String.Format("argument must be of type {0}", typeof(ITypeInfoProviderFdt1)), "newType");

            // Replacement needs the same ProgId, compared ignoring case, and the same dataset
            // format ID.
            if (!IsSameProgId(oldTypeFdt1, newTypeFdt1) ||
                !CheckDataSetFormatsAreEqual(oldType.CurrentDataSetFormat, newTypeFdt1))
            {
                errorMessage = "Device Type Manager does not match old one";

                return false;
            }

            errorMessage = string.Empty;
            return true;
        }

        #endregion

        #region DtmInteropFactoryFdt1 Implementation

        /// <summary>   
        /// Sets the active session object for the device type manager.
        /// </summary>
        /// 
        /// <param name="dtm">Fdt container this operation is called from.</param>
        /// <param name="sessionKey">Session identifier</param>
        /// 
        /// <returns>Interop object created for active session.</returns> 
        IDtm IDtmInteropFactoryFdt1.Adapt(IDtmContainer dtm, Guid sessionKey)
        {
            // Any non-FDT 1 container, including null, throws InvalidOperationException; the
            // session key is not used.
            var fdt1Dtm = dtm as IDtmContainerFdt1;

            if ((dtm is IDtmContainerFdt1) == false)
            {
                throw new InvalidOperationException("dtm parameter is no IDtmContainerFdt1");
            }
            
            // Every session receives the same DTM object the container holds.
            return fdt1Dtm.Fdt12XDtmObject;
        }

        /// <summary>   
        /// Set the communication object for a specific session and channel distribution.
        /// </summary>
        /// 
        /// <param name="channel">Master container this operation is called from.</param> 
        /// 
        /// <param name="sessionKey">Unique key for active session.</param>
        /// 
        /// <returns>Session communication object used in dtm</returns>
        IFdtCommunication IDtmInteropFactoryFdt1.Adapt(ICommChannelContainer channel, Guid sessionKey)
        {
            if (channel == null)
            {
                throw new ArgumentNullException("channel parameter is null!");
            }

            var fdt1Chn = channel as ICommChannelContainerFdt1;

            if ((channel as ICommChannelContainerFdt1) == null)
            {
                throw new InvalidOperationException("dtm parameter is no IDtmContainerFdt1");
            }

            // The session key is ignored, so all sessions share the container's communication
            // channel.
            return fdt1Chn.Fdt1CommunicationChannel;
        }

        #endregion

        #region private_methods

        private bool CheckDataSetFormatsAreEqual(DatasetFormat oldDataSetFormat, ITypeInfoProviderFdt1 newType)
        {
            DatasetFormat newDataSetFormat = newType.CurrentDataSetFormat;

            if (oldDataSetFormat == null || newDataSetFormat == null)
            {
                // Two missing formats count as equal; one missing and one present do not.
                return oldDataSetFormat == newDataSetFormat;
            }

            // Only the IDs are compared; other format properties may differ.
            return oldDataSetFormat.Id == newDataSetFormat.Id;
        }

        /// <summary>
        /// Checks whether both types have the same DTM ProgId.
        /// </summary>
        private bool IsSameProgId(ITypeInfoProviderFdt1 oldType, ITypeInfoProviderFdt1 newType)
        {
            return string.Compare(newType.DtmProgId, oldType.DtmProgId, StringComparison.InvariantCultureIgnoreCase) == 0;
        }

        #endregion
    }
}
