using System;

using System.Windows;

using QuaneVel.Classes.ViewModel;

using JALREFEN.Enumerations;
using JALREFEN.Interfaces;
using PWUtil.WPF.Classes.General;

namespace QuaneVel.Windows
{
    /// <summary>
    /// About dialog
    /// </summary>
    public partial class wpfAbout : wndPWBaseWindow
    {
        /// <summary>
        /// show dialog
        /// </summary>
        /// <param name="parent">parent window</param>
        /// <returns>result dialog</returns>
        public static bool FactoryShowDialog(Window parent)
        {
            // DialogResult stays null unless something sets it. HasValue guards against that, and
            // null counts as false.
            bool RetVal = false;

            wpfAbout dlg = new wpfAbout();
            dlg.Owner = parent;
            dlg.ShowDialog();
            if (dlg.DialogResult.HasValue == true)
                RetVal = dlg.DialogResult.Value;

            //bring QuaneVel to front
            if (parent != null)
                clsWPFWindowHelper.BringWindowToFront(parent);

            return RetVal;
        }

        /// <summary>
        /// Constructor contains implicitly QuaneVelUIKernel
        /// </summary>
        private wpfAbout()
            : this(null)
        { }

        /// <summary>
        /// constructor
        /// </summary>
        /// <param name="src">parent node of the window to open</param>
        internal wpfAbout(IQuaneVelDescriptor src)
            : base("{D42A1F8F-2DD8-4259-A8DF-CECA50B7F371}", src, QuaneVelEnumUserinterfaceType.ABOUT, "")
        {
            InitializeComponent();

            AddTranslateControl(this);
            AddTranslateControl(lblApplicationDirectory);
            AddTranslateControl(lblToolsDirectory);
            AddTranslateControl(lblSchemaDirectory);
            AddTranslateControl(lblCopyrightInfo);
            AddTranslateControl(btOk);
            SetLanguage(((TorneRo.App)Application.Current).MainLanguage);

            //init Viewmodel
            DataContext = new clsVMAbout();
        }

        /// <summary>
        /// callback on window handle created
        /// </summary>
        /// <param name="e"></param>
        protected override void OnSourceInitialized(EventArgs e)
        {
            clsWindowHelper.RemoveIcon(this);
        }

        protected override void OnClosed(EventArgs e)
        {
            // Runs after the window has closed, so clearing DataContext releases the view model
            // from the bindings.
            base.OnClosed(e);

            //clear binding
            DataContext = null;
        }
    }
}
