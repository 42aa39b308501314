/*
 * Base for child content controls: the second constructor stores the given view model and makes it
 * the data context, so XAML bindings resolve against it.
 */
using QuaneVel.Classes.ViewModel;
using PWUtil.WPF.Controls;

namespace QuaneVel.Controls
{
    public class ctrlBaseUIChildContentWpf : ctrlBaseWpf
    {
        private clsVMUIChildContentBase m_ViewModel;

        public ctrlBaseUIChildContentWpf()
            : base()
        {
        }

        public ctrlBaseUIChildContentWpf(clsVMUIChildContentBase viewmodel)
            : this()
        {
            m_ViewModel = viewmodel;
            this.DataContext = m_ViewModel;
        }

        public clsVMUIChildContentBase ViewModel { get { return m_ViewModel; } }
    }
}
