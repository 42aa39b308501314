/*
 * Wraps a UI view model as an entry of a window list, copying its commands, form flag and image
 * and deriving a display name and icon from its source. Only clsVMQuaneVelUI instances get a name
 * and icon; a project node's catalogue object or an information object supplies them, with a
 * fallback name and a packaged default icon. The item subscribes to the wrapped view model's
 * PropertyChanged to re-raise AdvancedCaption changes, and Dispose removes that subscription.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Interop;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using JALREFEN.Interfaces;
using PWUtil.WPF.Interfaces;

namespace QuaneVel.Classes.ViewModel
{
    public class clsVMWindowListItem : clsViewModelBase
    {
        private PropertyChangedEventHandler m_PropertyChangedCallback;
        private clsVMBaseUI m_VmUi;

        public clsVMWindowListItem(clsVMBaseUI vmui)
        {
            this.m_VmUi = vmui;
            this.CommandCloseUI = vmui.CommandCloseUI;
            this.CommandShowUI = vmui.CommandShowUI;
            this.IsFormsUI = vmui.IsFormsUI;
            
            if (vmui is clsVMQuaneVelUI)
            {
                System.Drawing.Icon icon = null;

                if (((clsVMQuaneVelUI)vmui).Source is IQuaneVelProjectNode)
                {
                    // CatalogueObject must be non-null here, otherwise reading its Icon throws.
                    IQuaneVelCatalogueNode TmpCatalogueNode = (((clsVMQuaneVelUI)vmui).Source as IQuaneVelProjectNode).CatalogueObject;
                    icon = TmpCatalogueNode.Icon;
                    this.Name = TmpCatalogueNode.Name;
                }
                else if (((clsVMQuaneVelUI)vmui).Source is IQuaneVelInfomation)
                {
                    IQuaneVelInfomation TmpInfo = ((clsVMQuaneVelUI)vmui).Source as IQuaneVelInfomation;
                    this.Name = TmpInfo.Name;
                    icon = TmpInfo.Icon;
                }
                else
                {
                    this.Name = "QuaneVel Window";
                }

                if (icon == null)
                {
                    //Use the QuaneVel icon as default
                    icon = new System.Drawing.Icon(System.Windows.Application.GetResourceStream(new Uri(@"pack://application:,,,/PrileVo;component\Resources\QuaneVel.ico")).Stream);
                }

                // Only vmui of type clsVMQuaneVelUI gets an Icon; for all others Icon stays null.
                if (icon != null)
                {
                    this.Icon = Imaging.CreateBitmapSourceFromHIcon(icon.Handle, System.Windows.Int32Rect.Empty, BitmapSizeOptions.FromEmptyOptions());
                    this.Icon.Freeze();
                }
            }

            // Copied once; only AdvancedCaption changes are forwarded later, so a later UIImage
            // change on vmui is not reflected here.
            this.UIImage = vmui.UIImage;

            // Kept in a field so Dispose detaches this same handler; while attached, the wrapped
            // view model keeps this item reachable.
            this.m_PropertyChangedCallback = new PropertyChangedEventHandler(this.VmUi_PropertyChanged);
            vmui.PropertyChanged += this.m_PropertyChangedCallback;
        }
        
        protected override bool Dispose(bool disposing)
        {
            if (disposing == true)
            {
                this.m_VmUi.PropertyChanged -= this.m_PropertyChangedCallback;
            }

            return base.Dispose(disposing);
        }

        public string AdvancedCaption
        {
            get
            {
                // Read live from the wrapped view model rather than copied, which is why its
                // change notifications are forwarded.
                return this.m_VmUi.AdvancedCaption;
            }
        }

        public ICommand CommandCloseUI { get; private set; }

        public ICommand CommandShowUI { get; private set; }

        public bool IsFormsUI { get; private set; }

        public string Name { get; private set; }

        public ImageSource Icon { get; private set; }

        public System.Windows.Controls.Image UIImage { get; private set; }

        private void VmUi_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // Other property names are ignored.
            if (e.PropertyName == "AdvancedCaption")
            {
                this.OnPropertyChanged("AdvancedCaption");
            }
        }
    }
}
