/*
 * Builds the read-only data for an About view from a version record, an INI-mapped vendor icon,
 * the registry and the host application, all computed once in the constructor. The version record
 * is filled first, then the title, version text, company icon and directory paths are derived from
 * it and from the environment. The licence command hands off to a help routine and reports any
 * exception through the debug helper, so it never throws.
 */
using System;
using System.Windows.Forms;
using System.Windows.Input;
using System.Windows.Interop;
using System.Windows.Media.Imaging;

namespace QuaneVel.Classes.ViewModel
{
    public class clsVMAbout : clsVMBaseUI
    {
        /// <summary>
        /// Konstruktor
        /// </summary>
        public clsVMAbout()
        {
            modVersion.QuaneVelVersion Ver = new modVersion.QuaneVelVersion();
            this.CommandLicenceInfo = new PWUtil.WPF.Classes.General.clsCommand(this.CommandLicenceInfo_Action);

            // Fills Ver in place; Title and the company properties below read its fields, so this
            // call must come before them.
            modVersion.LoadVersion(ref Ver, "");

            string ShortVersion = "6.3.0.29";
            string[] VersionParts = "6.3.0.29".Split(new char[] { '.' });

            if (VersionParts.Length >= 2)
            {
                ShortVersion = VersionParts[0] + "." + VersionParts[1];
            }

#pragma warning disable WPF0012 // Die neu definierte LocalizationKey-Eigenschaft "Title" sollte eine UIPropertyMetadata-Instanz verwenden, da deren WPF-Version älter ist als 4.0.
            this.Title = "QuaneVel " + ShortVersion + " " + Ver.version + " " + Ver.typ + " " + Ver.patch;
#pragma warning restore WPF0012 // Die neu definierte LocalizationKey-Eigenschaft "Title" sollte eine UIPropertyMetadata-Instanz verwenden, da deren WPF-Version älter ist als 4.0.

            this.Version = "Version 6.3.0.29 .NET " + System.Environment.Version.ToString();

            this.CompanyName = Ver.company;
            this.CompanyContact = Ver.contact;

            string FilePath;
            System.Drawing.Icon Navigation = null;

            // Looks up the company name in the VENDORICONS section of ICONS.INI; a null or empty
            // result skips the icon and leaves CompanyIcon null.
            FilePath = PWUtil5.clsInifile.GetSettingIni(PWApp.PWPO.SystemInformation.Path + "\\ICONS\\ICONS.INI", "VENDORICONS", Ver.company, "");

            if (!string.IsNullOrEmpty(FilePath))
            {
                // A relative INI entry is resolved under the ICONS folder; Path.Combine returns a
                // rooted entry unchanged.
                FilePath = System.IO.Path.Combine(PWApp.PWPO.SystemInformation.Path, "ICONS", FilePath);

                if (System.IO.File.Exists(FilePath) == true)
                {
                    // Any failure while extracting the icon is swallowed, so CompanyIcon simply
                    // stays null.
                    try
                    {
                        Navigation = System.Drawing.Icon.ExtractAssociatedIcon(FilePath);
                    }
                    catch
                    {
                    }
                }
            }

            if (Navigation != null)
            {
                this.CompanyIcon = Imaging.CreateBitmapSourceFromHIcon(Navigation.Handle, System.Windows.Int32Rect.Empty, BitmapSizeOptions.FromEmptyOptions());
                // Freezing makes the bitmap immutable so bindings can share it across threads.
                this.CompanyIcon.Freeze();
            }

            this.ApplicationDirectory = Application.StartupPath;
            // Reads the PATH value from the machine registry key, falling back to the startup
            // folder.
            this.ToolsDirectory = PWUtil5.clsRegistry.GetRegValue(Microsoft.Win32.Registry.LocalMachine, PWApp.PWPO.SystemInformation.LocalMachineRegistryPath, "", "PATH", Application.StartupPath).ToString();
            this.XMLSchemaDirectory = PWApp.PWPO.SystemInformation.XMLSchemaPath;

            // Assumes the current WPF application is a TorneRo.App; otherwise the cast
            // throws.
            this.PWDCMode = ((TorneRo.App)System.Windows.Application.Current).PWDCMode;
        }

        public  string ApplicationDirectory { get; private set; }
        public  string CompanyContact { get; private set; }
        public  BitmapSource CompanyIcon { get; private set; }
        public  string CompanyName { get; private set; }
        public  ICommand CommandLicenceInfo { get; private set; }
        public bool PWDCMode { get; private set; }
        public  string Title { get; private set; }
        public  string ToolsDirectory { get; private set; }
        public  string Version { get; private set; }
        public  string XMLSchemaDirectory { get; private set; }

        private void CommandLicenceInfo_Action(object parameter)
        {
            try
            {
                PWUtil5.PWDebug.TraceIn();

                QuaneVel.Classes.clsHelp.ShowLicenceInfo();

                PWUtil5.PWDebug.TraceOut(null);
            }
            catch (Exception e)
            {
                // Exceptions are shown here instead of propagating, so TraceOut is skipped on
                // failure.
                PWUtil5.PWDebug.ShowException(e);
            }
        }
    }
}
