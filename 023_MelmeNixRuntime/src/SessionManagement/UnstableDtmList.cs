/*
 * Keeps a persistent table of device types with crash statistics, loaded from an XML file at
 * construction and rewritten in full after every Add, Remove or Clear. Each entry holds crash and
 * opened-UI counts plus a crash risk, and adding a type already present merges into its ranking. A
 * type counts as unstable when its ranking's CausesSureCrash returns true, and DTMs lists just
 * those. Load(XmlNodeList) turns session substitute elements into rankings, using the same element
 * and attribute names as SessionDtmSubstitute.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.IO;
using System.Xml;
using MelmeNix.Common;
using MelmeNix.Runtime.Resources;
using DTMType = MelmeNix.Common.DTMType;

namespace MelmeNix.Runtime.SessionManagement {
  internal class UnstableDtmList : MarshalByRefObject, IInternalUnstableDtmList {
    /// <summary>
    /// ".xml" is appended unless the name already ends with it, ignoring case: "involvedDTMs"
    /// becomes "involvedDTMs.xml", while "List.XML" stays as is.
    /// </summary>
    public UnstableDtmList(string location, string name) {
      if(name.Length < ".xml".Length ||
        String.Compare(".xml", 
          name.Substring( name.Length - ".xml".Length),
          StringComparison.OrdinalIgnoreCase) != 0) {
        name = name + ".xml";
      }
      m_location = Path.Combine(location, name);

      m_unstableDtms = new SortedList<TypeInfoProvider, IDtmRanking>();
      Load();
    }
    #region destructor
    [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes", Justification = "A finalizer should not throw any exceptions.")]
    ~UnstableDtmList() {
      try {
        Dispose(false);
      } catch(Exception) {
        return;
      }
    }

    #endregion

    #region properties

    /// <summary>
    /// Returns an empty array after disposal.
    /// </summary>
    public TypeInfoProvider [] DTMs {
      get {
        if(m_unstableDtms == null) {
          return new TypeInfoProvider[0];
        }
        List<TypeInfoProvider> unstableDtms = new List<TypeInfoProvider>();
        foreach(TypeInfoProvider key in m_unstableDtms.Keys) {
          if(IsUnstable(key)) {
            unstableDtms.Add(key);
          }
        }
        TypeInfoProvider [] result = unstableDtms.ToArray();
        return result;
      }
    }

    #endregion

    #region public methods

    /// <summary>
    /// The default ranking adds no crashes or UIs and a risk of 1.0. It gives a new entry risk 1.0
    /// and moves an existing risk halfway to 1.0, for example from 0.5 to 0.75.
    /// </summary>
    public void Add( TypeInfoProvider info ) {
      Ranking ranking = new Ranking(0, 0, 1.0f);
      Add(info, ranking);
    }

    public void Add(TypeInfoProvider info, IDtmRanking ranking) {
      if(info == null) {
        return;
      }
      if(ranking == null) {
        return;
      }

      if(m_unstableDtms.ContainsKey(info) == false) {
        m_unstableDtms.Add(info, ranking);
      } else {
        IDtmRanking oldRanking = m_unstableDtms[info];
        oldRanking.InvolvedCrashes += ranking.InvolvedCrashes;
        oldRanking.InvolvedUserInterfaces += ranking.InvolvedUserInterfaces;
        float oldRisk = oldRanking.CrashRisk;
        float newRisk = ranking.CrashRisk;
        // A zero risk on either side yields the other value; otherwise the two are averaged. Old
        // 0.4 with new 0.0 stays 0.4, and old 0.4 with new 0.8 becomes 0.6.
        float risk = ((oldRisk == 0.0f) ? newRisk : (newRisk == 0.0f) ? oldRisk : ((oldRisk + newRisk) / 2.0f));
        oldRanking.CrashRisk = risk;
      }
      Store();
    }

    /// <summary>
    /// The file is rewritten even when the type was not in the list.
    /// </summary>
    public void Remove(TypeInfoProvider info) {
      if(info == null) {
        return;
      }
      if(m_unstableDtms.ContainsKey(info)) {
        m_unstableDtms.Remove(info);
      }
      Store();
    }

    public void Clear() {
      if(m_unstableDtms != null) {
        m_unstableDtms.Clear();
      }

      Store();
    }

    public bool IsUnstable(TypeInfoProvider info) {
      if(m_unstableDtms.ContainsKey(info) == false) {
        return false;
      }
      IDtmRanking result = m_unstableDtms[info];
      return result.CausesSureCrash();
    }

    #endregion

    #region IDisposable Members

    public void Dispose() {
      Dispose(true);

      GC.SuppressFinalize(this);
    }

    #endregion

    #region IInternalUnstableDtmList Members

    /// <summary>
    /// Substitutes are built without a dictionary, so nothing is registered. Elements that fail to
    /// initialize or have no occurrences are skipped.
    /// </summary>
    public void Load(XmlNodeList list) {
      foreach(XmlNode node in list) {
        SessionDtmSubstitute substitute = new SessionDtmSubstitute(null);
        if(substitute.Initialize(node as XmlElement)) {
          int occurences = substitute.Occurrences;
          if(occurences > 0) {
            int guiIn = substitute.OpenedUserInterfaces;
            // Risk is the share of occurrences with an opened UI, capped at 1.0: 1 UI over 3
            // occurrences gives about 0.333, and 5 over 3 gives 1.0. Each element counts as one
            // crash.
            float risk = (guiIn <= occurences) ? (((float)guiIn) / ((float)occurences)) : 1.0f;
            Add(substitute.DeviceTypeInfo, new Ranking(1, guiIn, risk));
          }
        }
      }
    }
    #endregion

    #region private

    /// <summary>
    /// The finalizer path only drops the table; explicit dispose clears it first.
    /// </summary>
    private void Dispose(bool disposing) {
      if(disposing == false) {
        m_unstableDtms = null;
        return;
      }
      if(m_unstableDtms != null) {
        m_unstableDtms.Clear();
        m_unstableDtms = null;
      }
    }

    /// <summary>
    /// Keys must be Fdt12xTypeInfoProvider for the casts. The whole document replaces the file
    /// through SaveData, and write failures are ignored.
    /// </summary>
    private void Store() {
      XmlDocument doc = new XmlDocument();
      XmlElement mainNode = doc.CreateElement(SessionResources.Unstable);
      doc.AppendChild(mainNode);
      foreach(TypeInfoProvider key in m_unstableDtms.Keys) {
        XmlElement node = doc.CreateElement(SessionResources.DTM);
        IDtmRanking ranking = m_unstableDtms[key];
        node.SetAttribute(SessionResources.ID, ((Fdt12xTypeInfoProvider)key).DtmProgId);
        node.SetAttribute(SessionResources.Type, key.DTMType.ToString());
        node.InnerXml = ((Fdt12xTypeInfoProvider)key).XmlDeviceTypeInfo;
        node.SetAttribute(SessionResources.InvolvedCrashs, ranking.InvolvedCrashes.ToString(CultureInfo.InvariantCulture));
        node.SetAttribute(SessionResources.InvolvedGUIs, ranking.InvolvedUserInterfaces.ToString(CultureInfo.InvariantCulture));
        node.SetAttribute(SessionResources.Risk, ranking.CrashRisk.ToString(CultureInfo.InvariantCulture));
        node.SetAttribute(SessionResources.FdtVersion, key.SupportedFDTVersion.ToString());
        mainNode.AppendChild(node);
      }

      SessionUtility.SaveData(m_location, doc.OuterXml);
    }

    /// <summary>
    /// A missing or unreadable file leaves the table empty. Only DTM elements carrying all three
    /// count attributes are read, and one that fails to parse is skipped without affecting the
    /// rest.
    /// </summary>
    private void Load() {
      try {
        XmlDocument doc = new XmlDocument();
        doc.Load(m_location);
        if(doc.DocumentElement == null) {
          return;
        }

        XmlNodeList list = doc.DocumentElement.GetElementsByTagName(SessionResources.DTM);
        // Each loaded entry goes through Add, which merges duplicates and rewrites the file once
        // per entry.
        foreach(XmlNode node in list) {
          XmlAttributeCollection c = node.Attributes;
          XmlNode involvedCrash = c.GetNamedItem(SessionResources.InvolvedCrashs);
          if(involvedCrash != null) {
            XmlNode involvedGUI = c.GetNamedItem(SessionResources.InvolvedGUIs);
            if(involvedGUI != null) {
              XmlNode risk = c.GetNamedItem(SessionResources.Risk);
              if(risk != null) {
                try {
                  int involvedCrashes = Int32.Parse(involvedCrash.Value, CultureInfo.InvariantCulture);
                  int involvedUIs = Int32.Parse(involvedGUI.Value, CultureInfo.InvariantCulture);
                  float dtmRisk = Single.Parse(risk.Value, CultureInfo.InvariantCulture);
                  // Entries without an FdtVersion attribute are read as FDTVersion.FdtVersion12.
                  XmlNode fdtVersionName = c.GetNamedItem(SessionResources.FdtVersion);
                  //This is for downward compatibility
                  FDTVersion supportedFdtVersion = (fdtVersionName != null) ? FDTVersion.Parse(fdtVersionName.Value) : FDTVersion.FdtVersion12;
                  IDtmRanking newRanking = new Ranking(involvedCrashes, involvedUIs, dtmRisk);
                  TypeInfoProvider newType = SessionDtmSubstitute.GetDeviceTypeInfo(node as XmlElement, supportedFdtVersion);
                  Add(newType, newRanking);
                } catch {
                }
              }
            }
          }
        }
      } catch {
      }
    }

    private IDictionary<TypeInfoProvider, IDtmRanking> m_unstableDtms;

    private readonly string m_location;

    #endregion //private methods
  }
}
