#region

using System;
using PWUtil.Language.Classes;

#endregion

namespace PWDC.Classes.ViewModel
{
  /// <summary>
  /// View model for a waiting overlay showing one message; it starts hidden until Show is called.
  /// </summary>
  public class clsWaitingBoxViewModel : clsViewModelBase
  {
    #region Private fields

    private bool m_Visible;

    #endregion

    public clsWaitingBoxViewModel(string message)
    {
      // A null message is rejected; an empty one is allowed.
      if (message == null)
      {
        throw new ArgumentNullException("message");
      }

      this.DialogMessage = message;

    }

    #region Public properties

    /// <summary>
    /// Gets or sets a value indicating whether this <see cref="clsWaitingBoxViewModel" /> is visible.
    /// </summary>
    /// <value><c>true</c> if visible; otherwise, <c>false</c>.</value>
    public bool Visible
    {
      get
      {
        return this.m_Visible;
      }
      private set
      {
        // Raises a notification on every set, even when the value is unchanged.
        this.m_Visible = value;
        OnPropertyChanged("Visible");
      }
    }

    private string m_DialogMessage = "";
    public string DialogMessage
    {
      get { return m_DialogMessage; }
      private set
      {
        m_DialogMessage = value;
        this.OnPropertyChanged("DialogMessage");
      }
    }
    #endregion

    #region Public methods

    /// <summary>
    /// Shows this instance.
    /// </summary>
    public void Show()
    {
      Visible = true;
    }

    /// <summary>
    /// Hides this instance.
    /// </summary>
    public void Hide()
    {
      // The message is cleared without notification; the Visible change alone updates the view.
      m_DialogMessage = string.Empty;
      Visible = false;
    }

    #endregion
  }
}
