/*
 * Holds a read-only description of a user interface: an assembly class name, a window display
 * type, an optional frame type and extra type information. Values come in only through the
 * constructors and are read through virtual getters, so a subclass can override a getter or set
 * the protected fields itself.
 */
using JALREFEN.Enumerations;


namespace JALREFEN.Classes
{
    public class QuaneVelUserInterfaceInformation
    {
        #region Properties

        protected QuaneVelEnumWindowDisplayTyp m_WindowDisplayType;
        /// <summary>
        /// Stays null unless the four-argument constructor passes a value, so callers must check
        /// HasValue before reading it.
        /// </summary>
        protected QuaneVelEnumUserinterfaceType? m_UiTyp = null;
        /// <summary>
        /// Null, not empty, unless the four-argument constructor sets it.
        /// </summary>
        protected string m_UiTypInfo;
        protected string m_AssemblyClassname = "";

        #endregion

        #region Constructors

        /// <summary>
        /// Leaves AssemblyClassname as "" and WindowDisplayType as ID_STANDARD, the enum's zero
        /// value.
        /// </summary>
        public QuaneVelUserInterfaceInformation()
        {
        }

        public QuaneVelUserInterfaceInformation(string assemblyclassname)
        {
            m_AssemblyClassname = assemblyclassname;
        }

        public QuaneVelUserInterfaceInformation(string assemblyclassname, QuaneVelEnumWindowDisplayTyp windowdisplaytype, QuaneVelEnumUserinterfaceType? uityp, string uitypinfo)
        {
            m_AssemblyClassname = assemblyclassname;
            m_WindowDisplayType = windowdisplaytype;
            m_UiTyp = uityp;
            m_UiTypInfo = uitypinfo;
        }

        public QuaneVelUserInterfaceInformation(string assemblyclassname, QuaneVelEnumWindowDisplayTyp windowdisplaytype)
        {
            m_AssemblyClassname = assemblyclassname;
            m_WindowDisplayType = windowdisplaytype;
        }

        #endregion

        #region Interface

        public virtual string AssemblyClassname
        {
            get
            {
                return m_AssemblyClassname;
            }
        }

        public virtual QuaneVelEnumWindowDisplayTyp WindowDisplayType
        {
            get
            {
                return m_WindowDisplayType;
            }
        }

        public virtual QuaneVelEnumUserinterfaceType? UiTyp
        {
            get
            {
                return m_UiTyp;
            }
        }

        public virtual string UiTypInfo
        {
            get
            {
                return m_UiTypInfo;
            }
        }

        #endregion
    }
}
