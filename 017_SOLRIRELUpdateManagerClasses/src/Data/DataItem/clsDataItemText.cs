/*
 * Leaf node holding text: it has no child table, so LoadData reads only the Id and then DoLoadData
 * copies the element's inner text, which SaveData writes back as the element content.
 */
using System.Xml;

namespace SOLRIREL.UpdateManager.Classes.Data.DataItem
{
    public class clsDataItemText : clsDataItemBase
    {
        private string m_Text = "";

        public clsDataItemText(clsPWUpdateManager updatemanager, string name)
            : base(updatemanager, name, null)
        {
        }

        protected override void DoLoadData(XmlElement element)
        {
            m_Text = element.InnerText;
        }

        protected override void SaveData(XmlTextWriter wrt)
        {
            wrt.WriteString(m_Text);
            base.SaveData(wrt);
        }

        public string Text
        {
            get { return m_Text; }
        }
    }
}
