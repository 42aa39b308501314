/*
 * Abstract base for describing a translatable item: it stores the item and lets subclasses fill
 * Name and DefaultText.
 */
using System.Windows;
using PWUtil.Language;
using PWUtil.Language.Classes;
using PWUtil.Language.ClassDescriptions;

namespace PWDC.Classes.Language
{
    public abstract class clsLanguageDesc
    {
        private string m_Name = "";
        private string m_DefaultText = "";
        public readonly object Item = null;

        public clsLanguageDesc(object item)
        {
            this.Item = item;
            // Initialize runs from this base constructor, so in a subclass it executes before that
            // subclass's constructor body and cannot rely on fields set there.
            Initialize();
        }

        public string Name
        {
            get { return m_Name; }
            protected set { m_Name = value; }
        }

        public string DefaultText
        {
            get { return m_DefaultText; }
            protected set { m_DefaultText = value; }
        }

        protected abstract void Initialize();
        public abstract void SetText(string name, PWUtil.Language.Classes.Language language);
    }
}
