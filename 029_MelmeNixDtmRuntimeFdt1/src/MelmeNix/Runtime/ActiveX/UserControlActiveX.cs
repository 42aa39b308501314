namespace MelmeNix.Runtime.ActiveX
{
    using Microsoft.Win32;
    using MelmeNix.DtmRuntime.Fdt1.Resources;
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;

    /// <summary>
    /// Hosts a regular ActiveX control.
    /// </summary>
    internal sealed class UserControlActiveX : UserControl
    {
        private readonly bool _fixedSize;
        private Control _axHost;
        private IContainer _components;

        /// <summary>
        /// Initializes a new instance of the <see cref="UserControlActiveX"/> class.
        /// </summary>
        /// <param name="progId">The prog identifier.</param>
        /// <param name="resized">If set to <c>true</c> the control gets resized to fit the size defined on the FdtXml Type-Info; otherwise the control gets clipped if it is bigger than the defined size.</param>
        /// <param name="tryActiveXDotNetControl">if set to <c>true</c> [try active standard].</param>
        /// <exception cref="System.InvalidOperationException">The control requires a newer .NET Framework version than the one currently running.</exception>
        public UserControlActiveX(string progId, bool resized, bool tryActiveXDotNetControl)
        {
            // The stored flag is the resized argument. The fixed-width and fixed-height styles are
            // set from its negation below.
            _fixedSize = resized;

            this.InitializeComponent();
            this.SuspendLayout();

            var type = Utilities.Fdt1.NativeUtilities.GetTypeFromProgID(progId);
            // GetTypeFromProgID returns null for an unregistered prog identifier, and then these
            // lines throw NullReferenceException.
            var typeName = type.GUID.ToString();

            if (tryActiveXDotNetControl)
            {
                if (type.IsSubclassOf(typeof(Control)))
                {
                    // The registry Object key may carry a DotNet value. It is read as a version
                    // string whose first character is dropped before parsing.
                    RegistryKey regkey = Registry.ClassesRoot.OpenSubKey(@"CLSID\" + type.GUID.ToString("B") + @"\Object");
                    if (regkey != null)
                    {
                        using (regkey)
                        {
                            object dotnet = regkey.GetValue("DotNet");
                            if (dotnet != null)
                            {
                                Version version = new Version(((string)dotnet).Substring(1));
                                // Refuses to create the control when the running CLR version is
                                // older than the version it requires.
                                if (Environment.Version < version)
                                {
                                    throw new InvalidOperationException(RuntimeFrameResources.InvalidOperationExceptionUseOfOldDotNetFramework);
                                }
                            }
                        }
                    }

                    _axHost = (Control)Activator.CreateInstance(type);
                }
            }

            // Non-.NET controls, or attempts where the direct path was not used, are hosted
            // through ActiveXHost by class GUID.
            if (_axHost == null)
            {
                _axHost = new ActiveXHost(typeName);
            }

            var ic = _axHost as ISupportInitialize;
            // Docking and showing happen between BeginInit and EndInit, so the ActiveX host
            // finishes initialising with its final parent and layout.
            ic?.BeginInit();

            _axHost.TabIndex = 0;
            this.Controls.AddRange(new[] { _axHost });
            this.SetStyle(ControlStyles.FixedWidth | ControlStyles.FixedHeight, !_fixedSize);

            this.Show();

            _axHost.Dock = DockStyle.Fill;

            ic?.EndInit();

            // The container takes the hosted control's size after EndInit, replacing the 104×76
            // default from InitializeComponent.
            var axHostSize = new Size(_axHost.Size.Width, _axHost.Size.Height);
            var baseSize = new Size(axHostSize.Width, axHostSize.Height);
            this.Size = baseSize;

            this.ResumeLayout();
        }

        /// <summary>
        /// Releases the unmanaged resources used by the <see cref="Control" /> and its child controls and optionally releases the managed resources.
        /// </summary>
        /// <param name="disposing">A value indicating whether to release the managed resources. True to release both managed and unmanaged resources; false to release only unmanaged resources.</param>
        protected override void Dispose(bool disposing)
        {
            // The hosted control is disposed only on the disposing path, and the field is
            // cleared so repeated Dispose calls are harmless.
            if (disposing && _axHost != null)
            {
                _axHost.Dispose();
                _axHost = null;
            }

            if (disposing && (_components != null))
            {
                _components.Dispose();
            }

            base.Dispose(disposing);
        }

        public object GetOcx()
        {
            // Only ActiveXHost exposes an underlying OCX. A directly created .NET control is
            // returned as it is.
            if (_axHost is ActiveXHost)
            {
                return ((AxHost)_axHost).GetOcx();
            }
            return _axHost;
        }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.Name = "ActiveXContainer";
            this.Size = new Size(104, 76);
        }
    }
}
