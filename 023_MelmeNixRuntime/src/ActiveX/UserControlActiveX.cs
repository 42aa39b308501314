/*
 * Hosts a control named by a ProgID inside a UserControl. The constructor takes one of two paths.
 * A managed Control subclass is created directly, after checking that its registered CLR version
 * is not newer than the running one; otherwise the class ID is wrapped in an ActiveXHost. Either
 * way the hosted control is initialized inside BeginInit/EndInit when it supports
 * ISupportInitialize, docked to fill, and its size becomes the user control's size. GetOcx then
 * hands out the underlying COM object, or the managed control itself.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.Win32;
using MelmeNix.Runtime.Resources;

namespace MelmeNix.Runtime.ActiveX {
    /// <summary>
    /// Encapsulates a activeX control as UserControl.
    /// </summary>
    internal sealed partial class UserControlActiveX : UserControl {
        private readonly bool _sizable;
        private Control _activeXHost;

        public UserControlActiveX(string progId, bool sizable, bool supportDotNetActiveXNatively) {
            _sizable = sizable;
            InitializeComponent();
            SuspendLayout();
            // GetTypeFromProgID returns null for an unregistered ProgID, and the GUID access on
            // the next line then throws NullReferenceException.
            var dType = Type.GetTypeFromProgID(progId);
            string clsId = dType.GUID.ToString();

            if ((supportDotNetActiveXNatively) && (dType.IsSubclassOf(typeof(Control)))) {
                // The "B" format wraps the GUID in braces, matching registry key names of the form
                // CLSID\{guid}\InProcServer32.
                RegistryKey inproc = Registry.ClassesRoot.OpenSubKey("CLSID\\" + dType.GUID.ToString("B") + "\\InProcServer32");
                if (inproc != null) {
                    using (inproc) {
                        var version = (string)inproc.GetValue("RuntimeVersion");
                        if (version != null) {
                            // Dropping the first character turns a value like "v4.0.30319" into
                            // 4.0.30319; a running runtime older than that, e.g. 2.0.50727, raises
                            // the exception below.
                            var CLRVersion = new Version(version.Substring(1)); /* ignore v */
                            if (Environment.Version < CLRVersion) {
                                throw new InvalidOperationException(RuntimeFrameResources.InvalidOperationExceptionUseOfOldDotNetFramework);
                            }
                        }
                    }
                }
                _activeXHost = (Control)Activator.CreateInstance(dType);
            }

            // Still null here when native .NET support is off or the type does not derive from
            // Control.
            if (_activeXHost == null) {
                _activeXHost = new ActiveXHost(clsId);
            }

            var supportsInitialize = _activeXHost as ISupportInitialize;
            if (supportsInitialize != null)
                supportsInitialize.BeginInit();
            _activeXHost.TabIndex = 0;
            Controls.AddRange(new[] { _activeXHost });
            // Passing !_sizable both sets and clears the fixed-size styles, so a sizable control
            // ends up with neither.
            SetStyle(ControlStyles.FixedWidth | ControlStyles.FixedHeight, !_sizable);
            Show();
            _activeXHost.Dock = DockStyle.Fill;
            if (supportsInitialize != null)
                supportsInitialize.EndInit();

            var rctUc = new Size(_activeXHost.Size.Width, _activeXHost.Size.Height);
            var fillSize = new Size(rctUc.Width, rctUc.Height);
            Size = fillSize;
            ResumeLayout();
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">True if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing) {
            // The hosted control is disposed only on the disposing path.
            if (disposing && _activeXHost != null) {
                _activeXHost.Dispose();
                _activeXHost = null;
            }
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        public object GetOcx() {
            var ctrl = _activeXHost as ActiveXHost;
            return ctrl != null ? ctrl.GetOcx() : _activeXHost;
        }
    }
}
