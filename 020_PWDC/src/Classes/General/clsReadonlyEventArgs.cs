/*
 * Event arguments carrying one value, set in the constructor and afterwards only readable.
 */
using System;

namespace PWDC.Classes.General
{
    public class clsReadonlyEventArgs<T> : EventArgs
    {
        private T m_Parameter;
        public clsReadonlyEventArgs(T input)
        {
            m_Parameter = input;
        }

        public T Parameter { get { return m_Parameter; } }
    }
}
