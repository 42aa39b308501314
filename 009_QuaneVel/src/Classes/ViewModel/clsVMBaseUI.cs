/*
 * Serves as the base view model for an application panel: it keeps the panel's WPF control, a list
 * of actions and a caption suffix, and exposes show and close commands that hand the panel to the
 * running App. PrepareCloseUI can capture a reduced PNG snapshot of the control into UIImage for
 * panels that belong in the window list, and showing the panel through CommandShowUI clears that
 * snapshot again. Subclasses override the virtual flags, UI, captions and Hashkey to describe
 * themselves. Each instance also reports itself through IQuaneVelDescriptor with its own generated
 * id.
 */
using QuaneVel.Controls;
using QuaneVel.Modules;
using JALREFEN;
using JALREFEN.Enumerations;
using JALREFEN.Interfaces;
using PWUtil.WPF.Classes.Action;
using PWUtil.WPF.Classes.General;
using System;
using System.Collections.ObjectModel;
using System.IO;
using System.Resources;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Media.Imaging;

namespace QuaneVel.Classes.ViewModel
{
    public abstract class clsVMBaseUI : clsVMUIChildContentBase, IQuaneVelDescriptor
    {
        private ctrlBaseUIWpf m_UI;
        /// <summary>
        /// Actions offered by this panel; clsVMWindowHeader copies them into its drop-down menu.
        /// </summary>
        private ObservableCollection<clsAction> m_ActionList = new ObservableCollection<clsAction>();

        private Image m_UIImage;
        private string m_CaptionSuffix = "";
        /// <summary>
        /// Generated once per instance and returned as the descriptor Id, so each view model keeps
        /// its own identity.
        /// </summary>
        private string m_Id = PWUtil5.clsGuid.GetGuid(false);

        public clsVMBaseUI()
        {
            this.CommandShowUI = new clsCommand(CommandShowUI_Action);
            this.CommandCloseUI = new clsCommand(CommandCloseUI_Action);
        }
        public override void CloseUI()
        {
            ((TorneRo.App)Application.Current).CloseUI(this);
        }

        /// <summary>
        /// Snapshots the control only for window-list panels that are WPF rather than Forms-hosted
        /// and already have a control; the result is stored in UIImage and the method returns true
        /// in every case.
        /// </summary>
        public virtual bool PrepareCloseUI()
        {
            if ((this.AddToWindowList == true) && (this.IsFormsUI == false) && (this.UI != null))
            {
                var frameworkElement = (FrameworkElement)this.UI;

                System.Windows.Size size = new Size(1400, 750);

                var originalRenderTransform = frameworkElement.RenderTransform;
                // The control is laid out at 1400x750 and scaled by 0.2, so it fits the 280x150
                // bitmap exactly (1400*0.2=280, 750*0.2=150).
                frameworkElement.RenderTransform = new ScaleTransform(0.2, 0.2);
                frameworkElement.Measure(size);
                frameworkElement.Arrange(new Rect(size));

                RenderTargetBitmap renderTargetBitmap = new RenderTargetBitmap(280, 150, 96, 96, PixelFormats.Pbgra32);
                renderTargetBitmap.Render(frameworkElement);
                // Restores the caller's transform right after rendering so the live control is not
                // left shrunk.
                frameworkElement.RenderTransform = originalRenderTransform;

                BitmapImage bmpImage = new BitmapImage();
                PngBitmapEncoder pngImage = new PngBitmapEncoder();
                pngImage.Frames.Add(BitmapFrame.Create(renderTargetBitmap));

                using (MemoryStream stream = new MemoryStream())
                {
                    pngImage.Save(stream);
                    // Rewinds so the BitmapImage reads the PNG from its start.
                    stream.Seek(0, SeekOrigin.Begin);

                    bmpImage.BeginInit();
                    // OnLoad makes the image decode during EndInit, which lets the stream be
                    // disposed at the end of the using block.
                    bmpImage.CacheOption = BitmapCacheOption.OnLoad;
                    bmpImage.StreamSource = stream;
                    bmpImage.EndInit();
                }
                m_UIImage = new Image();
                m_UIImage.Source = bmpImage;
            }

            return true;
        }

        public virtual void SetUI(ctrlBaseUIWpf ui)
        {
            m_UI = ui;
        }

        #region Properties
        public ObservableCollection<clsAction> ActionList
        {
            get
            {
                return m_ActionList;
            }
        }

        public virtual string AdvancedCaption
        {
            get
            {
                // Example: Caption "Trend" and suffix " (2)" give "Trend (2)".
                return this.Caption + m_CaptionSuffix;
            }
        }

        public virtual bool AddToWindowList
        {
            get
            {
                return false;
            }
        }
        public string CaptionSuffix
        {
            get
            {
                return m_CaptionSuffix;
            }
            set
            {
                if (m_CaptionSuffix != value)
                {
                    m_CaptionSuffix = value;
                    // Both caption properties are raised too, because overrides such as
                    // clsVMQuaneVelUI.Caption append the suffix.
                    OnPropertyChanged(nameof(this.CaptionSuffix));
                    OnPropertyChanged(nameof(this.Caption));
                    OnPropertyChanged(nameof(this.AdvancedCaption));
                }
            }
        }

        public virtual bool CloseButtonVisible
        {
            get
            {
                return false;
            }
        }

        public ICommand CommandShowUI
        {
            get;
            private set;
        }

        public ICommand CommandCloseUI
        {
            get;
            private set;
        }

        public virtual string Hashkey
        {
            get
            {
                // Derived classes must override this; calling the base version throws
                // NotSupportedException.
                throw new NotSupportedException();
            }
        }

        public virtual bool IsFormsUI
        {
            get
            {
                return false;
            }
        }

        public virtual bool IsMasterProjectNodeUI
        {
            get
            {
                return false;
            }
        }

        public virtual ctrlBaseUIWpf UI
        {
            get
            {
                return m_UI;
            }
        }

        public Image UIImage
        {
            get
            {
                return m_UIImage;
            }
        }
        #endregion

        #region Commands
        private void CommandShowUI_Action()
        {
            try
            {
                PWUtil5.PWDebug.TraceIn();

                ((TorneRo.App)Application.Current).ShowUi(this, null);
                // Drops the close-time snapshot once the panel is shown again; PrepareCloseUI
                // makes a fresh one.
                m_UIImage = null;
                
                PWUtil5.PWDebug.TraceOut();
            }
            catch (Exception ex)
            {
                PWUtil5.PWDebug.ShowException(ex);
            }
        }

        protected void CommandCloseUI_Action()
        {
            try
            {
                PWUtil5.PWDebug.TraceIn();

                this.CloseUI();

                PWUtil5.PWDebug.TraceOut();
            }
            catch (Exception ex)
            {
                PWUtil5.PWDebug.ShowException(ex);
            }
        }

        #endregion

        #region IQuaneVel
        string IQuaneVelDescriptor.Id => m_Id;

        string IQuaneVelDescriptor.Version => "6.3.0.29";

        QuaneVelEnumObjectTyp IQuaneVelDescriptor.ObjectTyp => QuaneVelEnumObjectTyp.ViewModelDescriptor;

        #endregion
    }
}
