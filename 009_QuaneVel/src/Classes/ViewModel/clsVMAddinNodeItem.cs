/*
 * A grid row for one add-in. It copies the add-in descriptor's load-at-start flag and load state
 * into bindable properties, and it offers commands that open the add-in's about and options
 * dialogs. The constructor reads the first checked and loaded values from the descriptor. Only for
 * a loaded add-in that has a wrapper does it ask the wrapper whether the two custom UI types are
 * supported. Setting IsLoaded loads or unloads through the descriptor, works out the support flags
 * again and announces every property that depends on them. MatchSearchText and MatchColumn test
 * the row against a search text or a list of allowed column values.
 */
using JALREFEN.Enumerations;
using JALREFEN.EventArgs;
using PWUtil5;
using PWUtil.WPF.Classes.GridControl;
using PWUtil.WPF.Classes.ViewModel;
using PWUtil.WPF.Classes.Data;
using PWUtil.WPF.Interfaces;
using System;
using System.Collections.Generic;
using PWUtil.WPF.Classes.General;
using PWUtil.WPF.Interfaces.Data;
using System.Windows;
using System.Windows.Input;
using System.Windows.Controls;
using System.Linq;
using PWUtil.WPF.Controls;
using PWUtil.WPF.Interfaces.Parser;
using PWUtil.WPF.Classes.General.Troubleshooting;

namespace QuaneVel.Classes.ViewModel
{
    public class clsVMAddinNodeItem : clsVMGridRowItemBase
    {
        public clsVMAddinNodeItem(clsVMAddinManager addinmanager, clsAddinDesc catnode)
        {
            AddinManager = addinmanager;
            AddinDesc = catnode;

            // An AddinState of 1 checks the box, and any other value leaves it unchecked.
            // IsChecked writes only 1 or 0 back.
            m_IsChecked = AddinDesc.AddinState == 1;
            m_IsLoaded = AddinDesc.Loaded;

            CommandOptions = new clsCommand(CommandOptions_Action);
            CommandAbout = new clsCommand(CommandAbout_Action);

            // For an add-in that is not loaded, both support flags stay false until the IsLoaded
            // setter works them out again.
            if (m_IsLoaded)
            {
                clsAddinWrapper wrapper = AddinDesc.GetAddinWrapper();
                if (wrapper != null)
                {
                    // Custom1 stands for the about dialog and Custom2 for the options dialog, the
                    // same two types that CommandAbout_Action and CommandOptions_Action open.
                    m_AboutSupported = wrapper.UserInterfaceSupported(QuaneVelEnumUserinterfaceType.QuaneVelEnumUserinterfaceTypCustom1, "");
                    m_OptionsSupported = wrapper.UserInterfaceSupported(QuaneVelEnumUserinterfaceType.QuaneVelEnumUserinterfaceTypCustom2, "");
                }
            }
        }

        public clsVMAddinManager AddinManager { get; private set; }

        public clsAddinDesc AddinDesc { get; private set; }

        public string Caption
        {
            get
            {
                return AddinDesc.Name;
            }
        }
        public ICommand CommandAbout { get; private set; }
        public ICommand CommandOptions { get; private set; }

        /// <summary>
        /// This flag is only set in the constructor and in the IsLoaded setter, which raises the
        /// change notice for IsAboutDialogEnabled.
        /// </summary>
        bool m_AboutSupported = false;
        public bool IsAboutDialogEnabled { get { return m_AboutSupported; } }

        bool m_IsChecked = false;

        public bool IsChecked
        {
            get
            {
                return m_IsChecked;
            }
            set
            {
                if (m_IsChecked != value)
                {
                    m_IsChecked = value;
                    // The new value is written straight through to the descriptor, so unchecking
                    // stores 0.
                    AddinDesc.AddinState = m_IsChecked ? 1 : 0;

                    OnPropertyChanged("IsChecked");
                }
            }
        }

        bool m_IsLoaded = false;

        public bool IsLoaded
        {
            get
            {
                return m_IsLoaded;
            }
            set
            {
                if (m_IsLoaded != value)
                {
                    // The stored flag comes from the result of the load or unload call, not from
                    // the requested value. For example, setting true while LoadAddin returns false
                    // leaves IsLoaded false, and an unload that returns false keeps it true.
                    if (m_IsLoaded)
                    {
                        m_IsLoaded = !AddinDesc.UnloadAddin();
                    }
                    else
                    {
                        m_IsLoaded = AddinDesc.LoadAddin();
                    }

                    if (m_IsLoaded)
                    {
                        clsAddinWrapper wrapper = AddinDesc.GetAddinWrapper();
                        if (wrapper != null)
                        {
                            m_AboutSupported = wrapper.UserInterfaceSupported(QuaneVelEnumUserinterfaceType.QuaneVelEnumUserinterfaceTypCustom1, "");
                            m_OptionsSupported = wrapper.UserInterfaceSupported(QuaneVelEnumUserinterfaceType.QuaneVelEnumUserinterfaceTypCustom2, "");
                        }
                        else
                        {
                            m_AboutSupported = false;
                            m_OptionsSupported = false;

                        }
                    }
                    else
                    {
                        m_AboutSupported = false;
                        m_OptionsSupported = false;
                    }

                    // The notices are raised whenever the requested value differed, even if the
                    // load or unload failed, so bound controls read the actual state again. State,
                    // StateText and both dialog flags depend on the load state, so they are
                    // announced together.
                    OnPropertyChanged("IsLoaded");
                    OnPropertyChanged("StateText");
                    OnPropertyChanged("State");
                    OnPropertyChanged("IsAboutDialogEnabled");
                    OnPropertyChanged("IsOptionsDialogEnabled");
                }
            }
        }

        bool m_OptionsSupported = false;
        public bool IsOptionsDialogEnabled { get { return m_OptionsSupported; } }

        public bool IsProtected
        {
            get
            {
                return AddinDesc.ProtectedFlag;
            }

        }
        /// <summary>
        /// A protected add-in reports LoadedProtected when loaded and NotLoadedProtected when not.
        /// </summary>
        public enumAddinLoadState State
        {
            get
            {
                // NotLoaded is only kept for an add-in that is neither protected nor loaded.
                enumAddinLoadState ret = enumAddinLoadState.NotLoaded;

                if (IsProtected)
                {
                    if (IsLoaded)
                    {
                        ret = enumAddinLoadState.LoadedProtected;
                    }
                    else
                    {
                        ret = enumAddinLoadState.NotLoadedProtected;
                    }
                }
                else
                {
                    if (IsLoaded)
                    {
                        ret =  enumAddinLoadState.Loaded;
                    }
                }
                return ret;

            }
        }

        public string StateText
        {
            get
            {
                // The text is taken from the State value through GetDescription, so it changes
                // whenever State changes.
                return State.GetDescription();
            }
        }

        public string Vendor
        {
            get
            {
                return AddinDesc.Manufacturer;
            }
        }

        /// <summary>
        /// With no column given, both caption and vendor are searched; with a column given, only
        /// that one is searched, and any other column gives false. The match is a substring test
        /// that ignores case, so an empty search text matches any field that is not null.
        /// </summary>
        public bool MatchSearchText(enumAddinNodeColumn? column, string searchtext)
        {
            bool ret = false;
            //find caption
            if (!column.HasValue || column == enumAddinNodeColumn.ColumnAddin)
            {
                if (Caption != null && Caption.IndexOf(searchtext, StringComparison.OrdinalIgnoreCase) >= 0)
                {
                    ret = true;
                }
            }
            if (!column.HasValue || column == enumAddinNodeColumn.ColumnVendor)
            {
                if (Vendor != null && Vendor.IndexOf(searchtext, StringComparison.OrdinalIgnoreCase) >= 0)
                {
                    ret = true;
                }
            }


            return ret;

        }

        /// <summary>
        /// Only LoadAtStart, State and Vendor can match. Any other column, or a null Vendor, leaves
        /// val null and returns false. Contains compares with Equals, so boxed bool and enum values
        /// match by value; for example, a list holding true matches every checked row.
        /// </summary>
        public bool MatchColumn(enumAddinNodeColumn column, List<object> filterlist)
        {
            bool ret = false;
            object val = null;
            switch (column)
            {
                case enumAddinNodeColumn.ColumnLoadAtStart:
                    val = IsChecked;
                    break;
                case enumAddinNodeColumn.ColumnState:
                    val = State;
                    break;
                case enumAddinNodeColumn.ColumnVendor:
                    val = Vendor;
                    break;
                default:
                    break;
            }

            if (val != null)
            {
                if (filterlist.Contains(val))
                {
                    ret = true;
                }
            }
            return ret;
        }

        private void CommandAbout_Action(object parameter)
        {
            try
            {
                PWDebug.TraceIn();

                // The wrapper is fetched when the command runs; without one, the click does
                // nothing. Exceptions are shown through PWDebug and are not passed on to the
                // command caller.
                clsAddinWrapper wrapper = AddinDesc.GetAddinWrapper();
                if (wrapper != null)
                {
                    wrapper.ShowModalUI(QuaneVelEnumUserinterfaceType.QuaneVelEnumUserinterfaceTypCustom1, "");
                }

                PWDebug.TraceOut();
            }
            catch (Exception x)
            {
                PWDebug.ShowException(x);
            }
        }
        private void CommandOptions_Action(object parameter)
        {
            try
            {
                PWDebug.TraceIn();

                // Same pattern as the about command, but it opens the Custom2 (options) UI.
                clsAddinWrapper wrapper = AddinDesc.GetAddinWrapper();
                if (wrapper != null)
                {
                    wrapper.ShowModalUI(QuaneVelEnumUserinterfaceType.QuaneVelEnumUserinterfaceTypCustom2, "");
                }

                PWDebug.TraceOut();
            }
            catch (Exception x)
            {
                PWDebug.ShowException(x);
            }
        }
    }
}
