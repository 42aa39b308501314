/*
 * Holds one error's short text and its optional description for display. The values are fixed at
 * construction.
 */
namespace PWDC.Classes.Data
{
    public class clsErrorItem
    {
        private string m_ErrorText = "";
        private string m_ErrorDesc = "";

        #region + Methods ...

        #region .  Properties  .
        /// <summary>
        /// Internal, so only code in this assembly creates error items.
        /// </summary>
        internal clsErrorItem(string errortext, string errordesc)
        {
            this.m_ErrorText = errortext;
            this.m_ErrorDesc = errordesc;
        }

        public string ErrorText
        {
            get
            {
                return this.m_ErrorText;
            }
        }

        public string ErrorDesc
        {
            get
            {
                return this.m_ErrorDesc;
            }
        }

        /// <summary>
        /// Returns Errortext and Errordesc. Add a line-break if Errordesc is not emtpy.
        /// </summary>
        public string DisplayText
        {
            get
            {
                string txt = this.m_ErrorText;

                // A null or empty description leaves the text alone. "Timeout" with "No answer"
                // gives "Timeout\nNo answer".
                if (!string.IsNullOrEmpty(this.m_ErrorDesc))
                    txt = txt + "\n" + this.m_ErrorDesc;

                return txt; 
            }
        }
        #endregion

        #endregion
    }
}
