namespace MelmeNix.Runtime.SessionManagement
{
    using System.Xml;
    using System;

    /// <summary>
    /// This interface provides opportunities to manipulate the to-be-stored information regarding a DTM that caused a crash when running in a child process.
    /// </summary>
    internal interface ISessionDtmSubstitute : IDisposable
    {
        /// <summary>
        /// This method is called once issued - other methods will only be called if this method returns <code>true</code><para />
        /// The sessions provides loading DTM-specific persistent data to analyze what the crashed was about in a managed memory environment.
        /// </summary>
        /// <param name="element">Root-node of a Frame.PropertyBag</param>
        /// <returns><code>true</code> if the storage structure contains required information; otherwise <code>false</code></returns>
        bool Initialize(XmlElement element);

        /// <summary>
        /// Manipulates loaded Frame.PropertyBag information when caching it.
        /// </summary>
        /// <param name="element">Modifies the property bag's content root element's attributes.</param>
        /// <returns><code>true</code> if the storage structure was modified; otherwise <code>false</code></returns>
        bool ModifyXml(XmlElement element);

        /// <summary>
        /// Keeps track of a TypeInfo that is associated with this particular DTM proxy.
        /// </summary>
        TypeInfoProvider DeviceTypeInfo { get; }

        /// <summary>
        /// Tracks-down the number of times this DTM apparently did cause a crash in the current and past sessions.
        /// </summary>
        int Occurrences { get; set; }

        /// <summary>
        /// Count of plug-in windows open at crash time; it feeds the ranking weight.
        /// </summary>
        int OpenedUserInterfaces { get; set; }

        /// <summary>
        /// Time of the last use of the plug-in proxy.
        /// </summary>
        DateTime LastAccess { get; set; }
    }
}
