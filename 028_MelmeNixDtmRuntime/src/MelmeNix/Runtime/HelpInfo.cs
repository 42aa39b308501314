/*
 * Holds one help entry: a label, file location, launch parameters, help text and document language
 * id, set only through the constructor's private setters. Run launches the entry through the
 * shell, and ToString yields the label for display.
 */
using System;
using System.Diagnostics;
using System.Text;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Class that implements an IHelpInfo interface
    /// </summary>
    [Serializable]
    public sealed class HelpInfo : IHelpInfo
    {
        private string _label;
        private string _fileUrl;
        private string _parameters;
        private string _help;
        private string _documentLanguageId;

        /// <summary>
        /// Each argument is stored as given without null checks, so any property can be null.
        /// </summary>
        public HelpInfo(string label, string fileUrl, string parameters, string help, string documentLanguageId)
        {
            SetLabel(label);
            SetFileUrl(fileUrl);
            SetParameters(parameters);
            SetHelp(help);
            SetLCID(documentLanguageId);
        }

        #region IHelpInfo Members

        public string Label { get { return _label; } }

        private void SetLabel(string label)
        {
            _label = label;
        }

        public string FileUrl { get { return  _fileUrl; } }

        private void SetFileUrl(string fileUrl)
        {
            _fileUrl = fileUrl;
        }

        public string Parameters { get { return _parameters; } }

        private void SetParameters(string parameters)
        {
            _parameters = parameters;
        }

        public string Help { get { return _help; } }

        private void SetHelp(string help)
        {
            _help = help;
        }

        /// <summary>
        /// Exposes the documentLanguageId constructor argument under the name LCID, kept as a
        /// string.
        /// </summary>
        public string LCID { get { return _documentLanguageId; } }

        private void SetLCID(string documentLanguageId)
        {
            _documentLanguageId = documentLanguageId;
        }

        public override string ToString()
        {
            return Label;
        }

        public void Run()
        {
            // Any exception from starting the process is caught and discarded, so Run never
            // throws.
            try
            {
                var stringBuilder = new StringBuilder(FileUrl);
                if (!string.IsNullOrEmpty(Parameters))
                {
                    stringBuilder.Append(" ").Append(Parameters);
                }

                // Shell execution lets the operating system open FileUrl with its associated
                // handler; a null Parameters is passed as an empty argument string.
                Process.Start(new ProcessStartInfo(FileUrl, Parameters ?? string.Empty) {UseShellExecute = true});
            }
            catch
            {
            }
        }
        #endregion
    }
}
