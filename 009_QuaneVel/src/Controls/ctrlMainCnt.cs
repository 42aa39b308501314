/*
 * A WPF container bound to a clsVMMainCnt view model: it registers itself with the view model once
 * loaded, forwards language changes to it, and allows closing by default.
 */
namespace QuaneVel.Controls
{
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Markup;

    using PWUtil.Language.Classes;
    using PWUtil.WPF.Controls;

    using QuaneVel.Classes.ViewModel;

    public class ctrlMainCnt : ctrlBaseWpf
    {
        public ctrlMainCnt(clsVMMainCnt viewmodel)
        {
            ViewModel = viewmodel;
            DataContext = ViewModel;
        }

        public clsVMMainCnt ViewModel { get; private set; }
        protected override void OnLoaded()
        {
            base.OnLoaded();
            if (ViewModel != null)
            {
                ViewModel.SetMainCntCtrl(this);
            }
        }
        /// <summary>
        /// Returns true so closing proceeds; derived controls can override it to veto.
        /// </summary>
        internal virtual bool PrepareClose()
        {
            return true;
        }
        public override void SetLanguage(Language language)
        {
            base.SetLanguage(language);
            if (ViewModel != null)
            {
                ViewModel.SetLanguage(language);
            }
        }
    }
}
