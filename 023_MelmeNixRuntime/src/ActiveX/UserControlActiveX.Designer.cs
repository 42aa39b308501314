using System.Drawing;

namespace MelmeNix.Runtime.ActiveX {
    partial class UserControlActiveX {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            Name = "UserControlActiveX";
            Size = new Size(104, 76);
        }
    }
}
