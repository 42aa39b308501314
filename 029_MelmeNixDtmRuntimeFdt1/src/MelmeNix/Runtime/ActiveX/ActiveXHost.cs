using System.Windows.Forms;

namespace MelmeNix.Runtime.ActiveX
{
    /// <summary>
    /// Hosts the ActiveX control of an FDT 1.2 DTM user interface, identified by its class id, in a Windows Forms
    /// control (<see cref="AxHost"/>).
    /// </summary>
    internal class ActiveXHost : AxHost
    {
        public ActiveXHost(string clsId)
            : base(clsId)
        {
        }
    }
}
