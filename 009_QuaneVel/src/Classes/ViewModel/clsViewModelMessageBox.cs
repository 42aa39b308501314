namespace QuaneVel.Classes.ViewModel
{
    /// <summary>
    /// ViewModel of a message box, inherited from <see cref="clsViewModelBase"/>.
    /// </summary>
    public class clsViewModelMessageBox : clsViewModelBase
    {
        /// <summary>
        /// Text is set only here and is read only afterwards.
        /// </summary>
        public clsViewModelMessageBox(string text)
        {
            m_Text = text;
        }
        string m_Text = "";
        /// <summary>
        /// The text shown in the message box.
        /// </summary>
        public string Text {
            get
            {
                return m_Text;
            }
        }
    }
}
