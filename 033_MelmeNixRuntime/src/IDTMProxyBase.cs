namespace MelmeNix.Runtime
{
    /// <summary>
    /// These are basic functions which are always available within a DTMProxy. It is the base interface
    /// to which the host communicates with the DTM. This is the
    /// internal communication interface between the Container Framework
    /// and the DTM. It brings together the common functions which can be
    /// called by the DTM Container Framework on a DTM (but not vice 
    /// versa). Please note: you must not call many of these functions
    /// directly from the application. Therefore these functions are
    /// separated from the DTMProxy interface.
    /// </summary>
    public interface IDTMProxyBase
    {
        /// <summary>
        /// Gets the DTM ID of the DTM.
        /// </summary>
        /// <remarks>
        /// The DTM ID is a unique identifier of this DTM instance within the Frame DTM list. This is 
        /// the same ID which was used to create this this DTM instance (see IDTMList.AddDTM function) or which 
        /// was provided within the project data while creating a DTM instance (like during Import function of the 
        /// DTM List).  
        /// </remarks>
        string DTMID { get; }

        /// <summary>
        /// Gets or sets a tag of the DTM, e.g. for identification in a device topology.
        /// </summary>
        /// <exception cref="RuntimeFrameException">If this dtm denies to set the tag (e.g. is Online).</exception>
        string TAG { get; set; }

        /// <summary>
        /// Gets indicator, if the DTM is currently busy.
        /// A DTM is busy whenever the FDTCancel function is not available,
        /// e.g. while performing an upload or download, scanning for hardware,
        /// showing an own modal dialog, etc. .
        /// </summary>
        bool IsBusy { get; }

        /// <summary>
        /// Gets indicator, if one or more DTM GUIs are opened.
        /// </summary>
        bool IsGUIOpened { get; }

        /// <summary>
        /// Gets the TypeInfo provider of this DTM instance. This is the type info of the DTM
        /// it's runtime representation represents like created with <see cref="Fdt.Dtm.IDeviceType.CreateInstance()"/>.
        /// </summary>
        ITypeInfoProvider DTMDeviceTypeInfo { get; }

        /// <summary>
        /// Gets an ID of the OS process in which the DTM instance is running or a non-zero
        /// counter number if it is not running in a separate OS process. The ID/number is unique
        /// between all instances of DTMProxy on the computer.
        /// </summary>
        int DTMProcessID { get; }
        #region Common FDT functions available via Proxy class

        /// <summary>
        /// Requests the DTM instance to save it's data  
        /// from the runtime representation into persistent storage , e.g. a project.<p/>
        /// Note: you may force a save throughout the life cycle of the DTM by calling this function.
        /// </summary>
        /// <exception cref="DTMException">If the DTM is currently busy.</exception>
        void Save();
        #endregion
    }
}
