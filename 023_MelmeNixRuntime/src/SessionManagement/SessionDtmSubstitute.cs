/*
 * Represents one device-type entry of a session and moves it between an object and an XML element;
 * the entry carries an occurrence count, an opened-UI count and a last-access time. Initialize
 * reads an element, ModifyXml writes one back, and GetDeviceTypeInfo builds a type-info object
 * from the element's type, ID and inner XML, which UnstableDtmList also uses. When built with a
 * dictionary and type info, the constructor registers the instance in that shared dictionary under
 * its type info, and Dispose(true) removes it again.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.Xml;
using Fdt.Dtm;
using MelmeNix.Common;
using MelmeNix.Runtime.Resources;
using DTMType = MelmeNix.Common.DTMType;

namespace MelmeNix.Runtime.SessionManagement {
  internal sealed class SessionDtmSubstitute : ISessionDtmSubstitute {
#region constructor

    /// <summary>
    /// Assign runs last, after DeviceTypeInfo and the dictionary are set. With a null dictionary or
    /// null info nothing is registered, and a second instance for the same info makes the
    /// dictionary's Add throw out of the constructor.
    /// </summary>
    public SessionDtmSubstitute(IDictionary<TypeInfoProvider, ISessionDtmSubstitute> dictionary, TypeInfoProvider info) {
      Occurrences = 0;
      OpenedUserInterfaces = 0;
      DeviceTypeInfo = info;

      m_dictionary = dictionary;
      DeviceTypeInfo = info;
      LastAccess = DateTime.Now;
      Assign();
    }

    public SessionDtmSubstitute(IDictionary<TypeInfoProvider, ISessionDtmSubstitute> dictionary) :
      this(dictionary, null) {
    }
#endregion

#region destructor

    [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes",
      Justification = "A finalizer should not throw any exceptions.")]
    ~SessionDtmSubstitute() {
      try {
        Dispose(false);
      } catch (Exception) {
        return;
      }
    }

#endregion

#region properties

    public int Occurrences { get; set; }
    public int OpenedUserInterfaces { get; set; }
    public TypeInfoProvider DeviceTypeInfo { get; private set; }
    public DateTime LastAccess { get; set; }

#endregion

#region methods

    /// <summary>
    /// The type attribute is first parsed, ignoring case, as a DtmCategory. If that throws
    /// ArgumentException, it is read as a legacy DTMType and converted, and a failure there reaches
    /// the caller.
    /// </summary>
    public static TypeInfoProvider GetDeviceTypeInfo(XmlElement element, FDTVersion supportedFdtVersion) {
      DtmCategory dtmCat;
      string type = element.GetAttribute(SessionResources.Type);
      try {
        dtmCat = (DtmCategory)Enum.Parse(typeof(DtmCategory), type, true);
      } catch(ArgumentException) {
        DTMType deviceTypeOld = (DTMType)Enum.Parse(typeof(DTMType), type, true);
        dtmCat = EnumConverter.ConvertDtmTypeToDtmCategory(deviceTypeOld);
      }

      Fdt12xTypeInfoProvider deviceType = new Fdt12xTypeInfoProvider(dtmCat,
        element.GetAttribute(SessionResources.ID),
          element.InnerXml, supportedFdtVersion);
      return deviceType;
    }

    public void Dispose() {
      Dispose(true);

      GC.SuppressFinalize(this);
    }

    /// <summary>
    /// Returns false instead of throwing when the element is null or any attribute is missing or
    /// malformed. Properties set before the failing step keep their new values.
    /// </summary>
    public bool Initialize(XmlElement element) {
      try {
        string fdtVersionText = element.GetAttribute(SessionResources.FdtVersion);
        DeviceTypeInfo = GetDeviceTypeInfo(element, FDTVersion.Parse(fdtVersionText));
        Occurrences = Int32.Parse(element.GetAttribute(SessionResources.Occurences), CultureInfo.InvariantCulture);
        OpenedUserInterfaces = Int32.Parse(element.GetAttribute(SessionResources.OpenedGUIs), CultureInfo.InvariantCulture);
        LastAccess = DateTime.Parse(element.GetAttribute(SessionResources.LastAccess), CultureInfo.InvariantCulture);
        return true;
      } catch {
        return false;
      }
    }

    /// <summary>
    /// Entries with no occurrences are not written. The casts require the type info to be an
    /// Fdt12xTypeInfoProvider, and any failure yields false, possibly with the element partly
    /// written.
    /// </summary>
    public bool ModifyXml(XmlElement element) {
      if(Occurrences <= 0) {
        return false;
      }

      try {
        element.SetAttribute(SessionResources.ID, ((Fdt12xTypeInfoProvider)DeviceTypeInfo).DtmProgId);
        element.SetAttribute(SessionResources.Type, DeviceTypeInfo.DTMType.ToString());
        element.InnerXml = ((Fdt12xTypeInfoProvider)DeviceTypeInfo).XmlDeviceTypeInfo;
        element.SetAttribute(SessionResources.Occurences, Occurrences.ToString(CultureInfo.InvariantCulture));
        element.SetAttribute(SessionResources.OpenedGUIs, OpenedUserInterfaces.ToString(CultureInfo.InvariantCulture));
        element.SetAttribute(SessionResources.LastAccess, LastAccess.ToString(CultureInfo.InvariantCulture));
        element.SetAttribute(SessionResources.FdtVersion, DeviceTypeInfo.SupportedFDTVersion.ToString());
        return true;
      } catch {
        return false;
      }
    }

    public bool Assign() {
      if(m_dictionary == null || DeviceTypeInfo == null) {
        return false;
      }

      m_dictionary.Add(DeviceTypeInfo, this);
      return true;
    }

#endregion

#region private

    /// <summary>
    /// On the finalizer path the shared dictionary is only dereferenced and never accessed. On
    /// explicit dispose this entry is removed first, so the dictionary no longer maps to this
    /// instance.
    /// </summary>
    private void Dispose(bool disposing) {
      if(disposing == false) {
        m_dictionary = null;
        return;
      }
      if(m_dictionary != null) {
        if(DeviceTypeInfo != null && m_dictionary.ContainsKey(DeviceTypeInfo)) {
          m_dictionary.Remove(DeviceTypeInfo);
        }
        m_dictionary = null;
      }
    }

    private IDictionary<TypeInfoProvider, ISessionDtmSubstitute> m_dictionary;

#endregion //private methods
  }
}
