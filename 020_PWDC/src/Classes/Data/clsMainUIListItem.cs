/*
 * Represents one row of the main list, either a numbered state or a function under a state. Each
 * row subscribes to its state's PropertyChanged. A state row forwards the state's Description
 * changes as its own, and Dispose removes the subscription. The row's Description is rebuilt on
 * each read from the position, the state or the function.
 */
using System;
using System.Windows;
using System.ComponentModel;
using PWUtil5;
using PWUtil5.Language;

namespace PWDC.Classes.Data
{
    public class clsMainUIListItem : clsBase, INotifyPropertyChanged
    {
        private Functions.clsFunction m_Function;
        private States.clsState m_State;
        private int m_Position = 0;

        #region + Methods ...
        public clsMainUIListItem(int position, States.clsState state)
        {
            this.m_Position = position;
            this.m_State = state;
            // The state's event list holds a reference to this item, so Dispose must unsubscribe
            // or the item stays reachable while the state lives.
            this.m_State.PropertyChanged += this.State_PropertyChanged;
        }

        public clsMainUIListItem(States.clsState state, Functions.clsFunction function)
        {
            this.m_State = state;
            // Position stays 0 here, and it is unused because Description shows the function
            // caption.
            this.m_Function = function;
            this.m_State.PropertyChanged += this.State_PropertyChanged;
        }

        protected override bool Dispose(bool disposing)
        {
            if (disposing && this.m_State != null)
                this.m_State.PropertyChanged -= this.State_PropertyChanged;
            this.m_State = null;
            return base.Dispose(disposing);
        }

        private void State_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // Function rows ignore state changes, because their text comes from the function, not
            // the state.
            if (this.m_Function == null && e.PropertyName == "Description")
            {
                OnPropertyChanged("Description");
            }
        }

        #region .  Properties  .

        public string Description
        {
            get
            {

                // Position is zero-based but shown one-based, so position 2 with description
                // "Connect" gives "3. Connect".
                return this.m_Function == null ? (this.m_Position + 1).ToString() + ". " + this.m_State.Description : this.m_Function.Caption;
            }
        }

        public Functions.clsFunction Function
        {
            get
            {
                return this.m_Function;
            }
        }

        public Boolean IsFunction
        {
            get
            {
                return this.m_Function != null;
            }
        }

        public int Position
        {
            get
            {
                return this.m_Position;
            }
            set
            {
                if (this.m_Position != value)
                {
                    this.m_Position = value;
                    // Raises Description rather than Position, because the number shown is part of
                    // that text.
                    OnPropertyChanged("Description");
                }
            }
        }

        public States.clsState State
        {
            get
            {
                return this.m_State;
            }
        }
        #endregion
        #region .  Protected  .

        protected void OnPropertyChanged(string propertyName)
        {
            if (this.PropertyChanged != null)
            {
                this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }
        #endregion
        #region .  Interfaces  .
        #region IPropertyChanged Members

        public event PropertyChangedEventHandler PropertyChanged;
        #endregion
        #endregion
        #endregion
    }
}
