/*
 * Holds the startup screen's supporter text, taken from the version record, and the PWDC mode
 * flag, both fixed at construction.
 */
namespace QuaneVel.Classes.ViewModel
{
    public class clsVMStartup : clsVMBaseUI
    {
        public clsVMStartup(bool pwdcmode, modVersion.QuaneVelVersion pwver)
        {
            this.SupportedBy = pwver.companymainscreen;
            this.PWDCMode = pwdcmode;
        }

        public  string SupportedBy { get; private set; }
        public  bool PWDCMode { get; private set; }
    }
}
