/*
 * Finds COM classes registered under the FDT component categories and answers category queries by
 * ProgID. FindDtmsInRegistry scans every CLSID key once, keeps classes that implement at least one
 * listed category and caches them by ProgID together with all their category names.
 * EnumClassesOfCategory and IsClassOfCategory fill that cache on first use, and ClearCache drops
 * it so the next query scans again. EnumClassesOfCategory builds a ProgID list that GetFirstProgId
 * and GetNextProgId then walk as a cursor, so it must be called before them. GetFdtCatIdFrom maps
 * symbolic category names to CATID strings, and unknown names match nothing.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.Win32;
using MelmeNix.Runtime.ComponentImplementation.Utilities;
using MelmeNix.Runtime.Utilities;

namespace MelmeNix.DtmRuntime.Fdt1.Registration
{
    /// <summary>
    /// Allows to enumerate clsids of FDT CATIDs.
    /// </summary>
    internal class FdtCategoryManager : IFdtCategoryManager
    {
        #region FDT CATIDS

        /// <summary>
        /// CATID strings are kept upper case with braces. FindDtmsInRegistry upper-cases the stored
        /// category names, so the case-sensitive Contains in IsClassOfCategory can match them.
        /// </summary>
        private const string CatIdFdtDtm = "{036D1490-387B-11D4-86E1-00E0987270B9}";
        private const string CatIdFdtDevice = "{036D1491-387B-11D4-86E1-00E0987270B9}";
        private const string CatIdFdtModule = "{036D1492-387B-11D4-86E1-00E0987270B9}";
        private const string CatIdFdtChannel = "{036D1493-387B-11D4-86E1-00E0987270B9}";
        private const string CatIdFdtCommunication = "{036D1494-387B-11D4-86E1-00E0987270B9}";
        private const string CatIdFdtPresentationactivexcontrol = "{036D1495-387B-11D4-86E1-00E0987270B9}";
        private const string CatIdFdtPresentation = "{036D1496-387B-11D4-86E1-00E0987270B9}";
        private const string CatIdFdtProfibusDpv0 = "{036D1497-387B-11D4-86E1-00E0987270B9}";
        private const string CatIdFdtHart = "{036D1498-387B-11D4-86E1-00E0987270B9}";
        private const string CatIdFdtProfibusDpv1 = "{036D1499-387B-11D4-86E1-00E0987270B9}";
        private const string CatIdFdtDtmNetClr20 = "{15E5ED7E-7D14-4E1C-9F83-C5C07730153F}";
        private const string CatIdFdtBtm = "{036D1690-387B-11D4-86E1-00E0987270B9}";
        private const string CatIdFdtBtmNetClr20 = "{1A94F371-D62B-40E2-8A96-BCD4EEFE6C82}";

        #endregion

        /// <summary>
        /// Guards the cache reference. C# lock is re-entrant, so FindDtmsInRegistry taking it again
        /// on the thread that already holds it does not block.
        /// </summary>
        readonly object _foundDtmsLock = new object();
        /// <summary>
        /// Registry scan cache keyed by ProgID; null means it has not been scanned yet or was
        /// cleared.
        /// </summary>
        IDictionary<string, FdtDtmInfo> _listOfFoundDtms;
        /// <summary>
        /// Result of the last EnumClassesOfCategory call, with _index as the cursor into it. Both
        /// are per instance and are not guarded by the lock.
        /// </summary>
        IList<string> _listOfFoundProgIds;
        int _index;

        public void EnumClassesOfCategory(string catIdSymbolicName)
        {
            // The list is replaced before the name check, so an unknown symbolic name leaves an
            // empty list and GetFirstProgId returns null.
            _listOfFoundProgIds = new List<string>();

            string fdtCatId = GetFdtCatIdFrom(catIdSymbolicName);
            if (string.IsNullOrEmpty(fdtCatId))
            {
                return;
            }

            lock (_foundDtmsLock)
            {
                if (_listOfFoundDtms == null)
                {
                    FindDtmsInRegistry();
                }

                foreach (var dtmInfo in _listOfFoundDtms)
                {
                    foreach (var category in dtmInfo.Value.ImplementedCategories)
                    {
                        // The comparison ignores case. One match is enough to add the ProgID once,
                        // so the inner loop breaks.
                        if (!category.Equals(fdtCatId, StringComparison.InvariantCultureIgnoreCase)) { continue; }

                        _listOfFoundProgIds.Add(dtmInfo.Key);
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Resets the cursor and returns the first ProgID, or null when the list is empty. For
        /// example, with two ProgIDs, GetFirstProgId returns the first, GetNextProgId returns the
        /// second, and every further GetNextProgId returns null because _index keeps growing past
        /// Count.
        /// </summary>
        public string GetFirstProgId()
        {
            string progid = null;
            _index = 0;
            if (_index < _listOfFoundProgIds.Count)
            {
                progid = _listOfFoundProgIds[_index];
            }

            return progid;
        }

        public string GetNextProgId()
        {
            string progid = null;
            _index++;
            if (_index < _listOfFoundProgIds.Count)
            {
                progid = _listOfFoundProgIds[_index];
            }

            return progid;
        }

        /// <summary>
        /// Checks one ProgID against the cache, so a ProgID the scan did not find returns false.
        /// The dictionary uses the default string comparer, so the case of the ProgID must match
        /// exactly.
        /// </summary>
        public bool IsClassOfCategory(string progId, string catIdSymbolicName)
        {
            string fdtCatId = GetFdtCatIdFrom(catIdSymbolicName);
            if (string.IsNullOrEmpty(fdtCatId))
            {
                return false;
            }

            lock (_foundDtmsLock)
            {
                if (_listOfFoundDtms == null)
                {
                    FindDtmsInRegistry();
                }

                // The null check covers a scan that returned early because the CLSID key could not
                // be opened.
                if (_listOfFoundDtms != null && _listOfFoundDtms.ContainsKey(progId))
                {
                    return _listOfFoundDtms[progId].ImplementedCategories.Contains(fdtCatId);
                }
            }

            return false;
        }

        /// <summary>
        /// Drops only the scan cache; the ProgID list from the last enumeration is kept.
        /// </summary>
        public void ClearCache()
        {
            lock (_foundDtmsLock)
            {
                _listOfFoundDtms = null;
            }
        }

        /// <summary>
        /// Gets FDT CatID from symbolic CatID string.
        /// </summary>
        /// <param name="catIdSymbolicName"></param>
        /// <returns>Formatted CatID String.</returns>
        static string GetFdtCatIdFrom(string catIdSymbolicName)
        {
            string catId;

            // Matches the symbolic names exactly and case-sensitively. Any other value maps to an
            // empty string, which callers treat as no category.
            switch (catIdSymbolicName)
            {
                case "CATID_FDT_DTM":
                    catId = CatIdFdtDtm;
                    break;
                case "CATID_FDT_DTM_NET_CLR2.0":
                    catId = CatIdFdtDtmNetClr20;
                    break;
                case "CATID_FDT_BTM":
                    catId = CatIdFdtBtm;
                    break;
                case "CATID_FDT_BTM_NET_CLR2.0":
                    catId = CatIdFdtBtmNetClr20;
                    break;
                case "CATID_FDT_DEVICE":
                    catId = CatIdFdtDevice;
                    break;
                case "CATID_FDT_MODULE":
                    catId = CatIdFdtModule;
                    break;
                case "CATID_FDT_CHANNEL":
                    catId = CatIdFdtChannel;
                    break;
                case "CATID_FDT_PRESENTATIONACTIVEXCONTROL":
                    catId = CatIdFdtPresentationactivexcontrol;
                    break;
                case "CATID_FDT_PRESENTATION":
                    catId = CatIdFdtPresentation;
                    break;
                case "CATID_FDT_COMMUNICATION":
                    catId = CatIdFdtCommunication;
                    break;
                case "CATID_FDT_PROFIBUS_DPV0":
                    catId = CatIdFdtProfibusDpv0;
                    break;
                case "CATID_FDT_HART":
                    catId = CatIdFdtHart;
                    break;
                case "CATID_FDT_PROFIBUS_DPV1":
                    catId = CatIdFdtProfibusDpv1;
                    break;
                default:
                    catId = string.Empty;
                    break;
            }

            return catId;
        }

        /// <summary>
        /// Gets true if the given progId is registered in a certain category, found by enumeration of clsids and checking given progId.
        /// </summary>
        /// <param name="progId"></param>
        /// <param name="fdtCatId"></param>
        /// <returns></returns>
        bool IsClassOfCategoryByEnumeratedClsid(string progId, string fdtCatId)
        {
            // Walks every CLSID and returns the category result for the first one whose ProgID
            // default value equals progId; returns false when none matches or the CLSID key is
            // missing. A 64-bit process reads the 32-bit registrations under Wow6432Node, and any
            // other process reads HKEY_CLASSES_ROOT\CLSID.
            using (var clids = EnvironmentHelper.Is64BitProcess
                                   ? Registry.LocalMachine.OpenSubKey("SOFTWARE\\Wow6432Node\\Classes\\CLSID")
                                   : Registry.ClassesRoot.OpenSubKey("CLSID"))
            {
                if (clids == null) { return false; }
                var keys = clids.GetSubKeyNames();
                foreach (var key in keys)
                {
                    using (var progIdKey = clids.OpenSubKey(string.Format("{0}\\ProgID", key)))
                    {
                        if (progIdKey == null) { continue; }
                        // GetValue(null, ...) reads the key's default value, and Equals on the
                        // string compares ordinally and case-sensitively.
                        object pid = progIdKey.GetValue(null, string.Empty);
                        if (!pid.Equals(progId)) { continue; }
                        return IsClsidInCategory(key, fdtCatId);
                    }
                }
            }
            return false;
        }


        /// <summary>
        /// Gets true if the given progId is registered in a certain category, found 
        /// via the CLSID for given progId.
        /// </summary>
        /// <param name="progId"></param>
        /// <param name="fdtCatId"></param>
        /// <returns></returns>
        bool? IsClassOfCategoryByProgIdDirectly(string progId, string fdtCatId)
        {
            // Looks the ProgID up in HKEY_CLASSES_ROOT and follows its CLSID default value. It
            // returns null when the ProgID key, its CLSID subkey or the value is missing, which
            // callers can tell apart from false, meaning resolved but not in the category.
            using (var proIdKey = Registry.ClassesRoot.OpenSubKey(progId))
            {
                if (proIdKey == null) { return null; }
                using (var clsidKey = proIdKey.OpenSubKey("CLSID"))
                {
                    if (clsidKey == null) { return null; }
                    var clsidValue = clsidKey.GetValue(null, string.Empty) as string;
                    if (string.IsNullOrEmpty(clsidValue)) { return null; }
                    return IsClsidInCategory(clsidValue, fdtCatId);
                }
            }
        }

        /// <summary>
        /// A class is in the category when the subkey CLSID\{clsid}\Implemented Categories\{catid}
        /// exists; the subkey's values are not read. The registry view is chosen the same way as in
        /// the CLSID scans.
        /// </summary>
        bool IsClsidInCategory(string clsid, string fdtCatId)
        {
            string impCatPath = string.Format("CLSID\\{0}\\Implemented Categories\\{1}", clsid, fdtCatId);
            using (var impCatKey = EnvironmentHelper.Is64BitProcess
                                       ? Registry.LocalMachine.OpenSubKey("SOFTWARE\\Wow6432Node\\Classes\\" + impCatPath)
                                       : Registry.ClassesRoot.OpenSubKey(impCatPath))
            {
                return impCatKey != null;
            }
        }

        void FindDtmsInRegistry()
        {
            // All thirteen categories are searched, and a class implementing any one of them is
            // cached.
            var searchedCatIdClasses = new Dictionary<string, Guid>
                {
                    { "CATID_FDT_DTM", new Guid(CatIdFdtDtm) },
                    { "CATID_FDT_DEVICE", new Guid(CatIdFdtDevice) },
                    { "CATID_FDT_MODULE", new Guid(CatIdFdtModule)  },
                    { "CATID_FDT_CHANNEL", new Guid(CatIdFdtChannel)  },
                    { "CATID_FDT_BTM", new Guid(CatIdFdtBtm) },
                    { "CATID_FDT_COMMUNICATION", new Guid(CatIdFdtCommunication)  },
                    { "CATID_FDT_PRESENTATIONACTIVEXCONTROL", new Guid(CatIdFdtPresentationactivexcontrol) },
                    { "CATID_FDT_PRESENTATION", new Guid(CatIdFdtPresentation)   },
                    { "CATID_FDT_PROFIBUS_DPV0", new Guid(CatIdFdtProfibusDpv0)   },
                    { "CATID_FDT_HART", new Guid(CatIdFdtHart)  },
                    { "CATID_FDT_PROFIBUS_DPV1", new Guid(CatIdFdtProfibusDpv1) },
                    { "CATID_FDT_DTM_NET_CLR2.0", new Guid(CatIdFdtDtmNetClr20) },
                    { "CATID_FDT_BTM_NET_CLR2.0", new Guid(CatIdFdtBtmNetClr20) }
                };

            var dtmInfoDict = new Dictionary<string, FdtDtmInfo>();

            using (var clsIds = EnvironmentHelper.Is64BitProcess ? Registry.LocalMachine.OpenSubKey(@"SOFTWARE\Wow6432Node\Classes\CLSID") : Registry.ClassesRoot.OpenSubKey("CLSID"))
            {
                if (clsIds == null)
                {
                    // Returning here leaves _listOfFoundDtms unset.
                    return;
                }

                // enumerate all clsids of the given type 
                string[] keys = clsIds.GetSubKeyNames();
                foreach ( string key in keys )
                {
                    // A registry error on one CLSID is swallowed, so the scan continues with the
                    // next key.
                    try
                    {
                        using (var clsidKey = clsIds.OpenSubKey(string.Format("{0}\\Implemented Categories", key)))
                        {
                            if ( clsidKey == null )
                            {
                                continue;
                            }

                            foreach ( var searchedCat in searchedCatIdClasses ) 
                            { 
                                
                                // ToString("B") gives the braced form. Registry key lookup ignores
                                // case, so lower-case hex matches the stored key name.
                                using ( var catKey = clsidKey.OpenSubKey( string.Format( "{0}", searchedCat.Value.ToString( "B" ) ) ) ) 
                                {
                                    // if category stringified guid matches with searched one
                                    if ( catKey != null )
                                    {
                                        using ( var progIdKey = clsIds.OpenSubKey( string.Format( "{0}\\ProgID", key ) ) )
                                        {
                                            if ( progIdKey != null ) 
                                            {
                                                // Reads the default value of the ProgID subkey.
                                                // Classes with a missing or empty ProgID, and any
                                                // later CLSID with a ProgID already seen, are not
                                                // cached.
                                                var progIdVal = progIdKey.GetValue( null, string.Empty ).ToString();
                                                progIdKey.Close();
                                                if ( !string.IsNullOrEmpty( progIdVal ) && !dtmInfoDict.ContainsKey( progIdVal ) ) 
                                                {
                                                    // create new entry
                                                    List<string> catNames = new List<string>( clsidKey.GetSubKeyNames() );
                                                    // Upper-casing lets IsClassOfCategory match the
                                                    // upper-case constants with a plain Contains. The
                                                    // stored names include every implemented category of
                                                    // the class, not only the FDT ones.
                                                    catNames = catNames.Select(x => x.ToUpper()).ToList();

                                                    var newEntry = new FdtDtmInfo( key, progIdVal, catNames );
                                                    dtmInfoDict.Add( progIdVal, newEntry );
                                                    // break here is necessary, since all categories match here
                                                    break;
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                    catch
                    {
                    }
                }

                clsIds.Close();
            }

            lock (_foundDtmsLock)
            {
                // The finished dictionary is published in one assignment, so readers under the
                // lock never see a half-filled cache.
                _listOfFoundDtms = dtmInfoDict;
            }
        }
    }
}
