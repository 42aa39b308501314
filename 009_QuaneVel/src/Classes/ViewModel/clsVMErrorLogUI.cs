/*
 * Mirrors the kernel error handler's message collection into an observable list of clsLogListItem
 * for binding. RefreshErrorList rebuilds the whole list. It runs at construction, after the clear
 * and refresh commands, and whenever the handler raises its clear event, which is moved to the GUI
 * thread first. Other commands show the selected item in a details dialog or save the list as a
 * text log file. Dispose with disposing true removes the event subscription.
 */
using System;
using PWUtil.WPF.Classes.General;
using System.Windows.Input;
using PWUtil.WPF.Classes.ViewModel;
using System.Collections.ObjectModel;
using JALREFEN.Classes;
using PWUtil5;
using PWUtil.WPF.Windows;
using JALREFEN.Interfaces;
using JALREFEN.EventArgs;

namespace QuaneVel.Classes.ViewModel
{
  public class clsVMErrorLogUI : clsVMUIChildContentBase
  {
    public const string CHASHKEY = "####ERRORLOGMESSAGE####";
    private const string CLNGSECTION = "ctrlErrorLogUI";
    private const string CDEF_CAPTION = "Message list";
    private const string CDEF_SHOWDETAILSCAPTION = "Show details";

    /// <summary>
    /// The same collection instance is kept for the view's lifetime; refreshes clear and refill it
    /// rather than replace it.
    /// </summary>
    private ObservableCollection<clsLogListItem> m_ErrorList = new ObservableCollection<clsLogListItem>();
    private string m_Caption = CDEF_CAPTION;
    private string m_ShowDetailsCaption = CDEF_SHOWDETAILSCAPTION;
    private clsCommand m_CommandClear;
    private clsCommand m_CommandRefresh;
    private clsCommand m_CommandSave;
    private clsLogListItem m_SelectedItem;

    public clsVMErrorLogUI()
    {
      RefreshErrorList();
      m_CommandClear = new clsCommand(CommandClear_Action);
      m_CommandRefresh = new clsCommand(CommandRefresh_Action);
      m_CommandSave = new clsCommand(CommandSave_Action);
      this.CommandShowDetails = new clsCommand(CommandShowDetails_Action);

      // The clear event may arrive on another thread, and ErrorHandler_ClearEvent handles that
      // case.
      PWApp.SOLRIREL.ErrorHandler.ClearEvent += new EventHandler<JALREFEN.EventArgs.QuaneVelEventActionBaseArgs>(ErrorHandler_ClearEvent);
    }

    protected override bool Dispose(bool disposing)
    {
      if(disposing)
      {
        PWApp.SOLRIREL.ErrorHandler.ClearEvent -= new EventHandler<JALREFEN.EventArgs.QuaneVelEventActionBaseArgs>(ErrorHandler_ClearEvent);
      }
      return base.Dispose(disposing);
    }

    #region public properties ==============================================

    public override string Caption { get { return m_Caption; } }
    
    public ICommand CommandClear { get { return m_CommandClear; } }

    public ICommand CommandShowDetails { get; private set; }

    public ICommand CommandRefresh { get { return m_CommandRefresh; } }
    
    public ICommand CommandSave { get { return m_CommandSave; } }

    public ObservableCollection<clsLogListItem> ErrorList
    {
      get { return m_ErrorList; }
    }

    public bool IsSorted { get { return false; } }

    public clsLogListItem SelectedItem 
    { 
      get { return m_SelectedItem; }
      // Raises the change notification on every assignment, even when the same item is set again.
      set { m_SelectedItem = value; this.OnPropertyChanged("SelectedItem"); }
    }

    public string ShowDetailsCaption { get { return m_ShowDetailsCaption; } }

    #endregion

    #region public methods =================================================
    
    public override void SetLanguage(PWUtil.Language.Classes.Language language)
    {
      base.SetLanguage(language);
      m_Caption = language.GetString(CLNGSECTION, CLNGSECTION, CDEF_CAPTION);
      m_ShowDetailsCaption = language.GetString(CLNGSECTION, "ShowDetailsCaption", CDEF_SHOWDETAILSCAPTION);
      OnPropertyChanged("Caption");
    }
    #endregion

    #region private methods =================================================
    private void RefreshErrorList()
    {
      // Copies the handler's read-only collection item by item, wrapping each descriptor in a new
      // clsLogListItem.
      ReadOnlyCollection<QuaneVelErrorDescriptor> iPWErrorList = PWApp.SOLRIREL.ErrorHandler.Collection;

      // Clearing and refilling an ObservableCollection bound to WPF has to happen on the GUI
      // thread, which is why the clear event is marshalled before calling this.
      m_ErrorList.Clear();
      for (int i = 0; i < iPWErrorList.Count; i++)
      {
        QuaneVelErrorDescriptor iErrorDescr = (QuaneVelErrorDescriptor)iPWErrorList[i];
        m_ErrorList.Add(new clsLogListItem(iErrorDescr));
      }
      this.OnPropertyChanged("ErrorList");
    }
    #endregion

    #region Event handling ==================================================

    private void ErrorHandler_ClearEvent(object sender, JALREFEN.EventArgs.QuaneVelEventActionBaseArgs e)
    {
      // When called off the GUI thread, the handler queues itself on the GUI thread with the same
      // arguments and returns. The queued call then takes the else branch and refreshes.
      if (PWApp.PWPO.GUIThreadInvoker.InvokeRequired)
        PWApp.PWPO.GUIThreadInvoker.BeginInvoke(new Action<object,QuaneVelEventActionBaseArgs>(ErrorHandler_ClearEvent), new object[] { sender, e });
      else
        RefreshErrorList();
    }
    #endregion

    #region Command handler ================================================

    private void CommandClear_Action()
    {
      try
      {
        PWDebug.TraceIn();
        // The clear is started with Begin and a new guid, and the list is re-read right away. If
        // the handler later raises its clear event, the list is refreshed again.
        PWApp.SOLRIREL.ErrorHandler.BeginClear(clsGuid.GetGuid(false), null, null);
        RefreshErrorList();
        PWDebug.TraceOut();
      }
      catch (Exception ex)
      {
        PWDebug.ShowException(ex);
      }
    }

    private void CommandShowDetails_Action()
    {
      try
      {
        PWDebug.TraceIn();
        if (this.SelectedItem != null)
        {
          wndLogDetails.FactoryShowDialog(PWApp.PWPO, System.Windows.Application.Current.MainWindow, this.SelectedItem);
        }
        PWDebug.TraceOut();
      }
      catch (Exception ex)
      {
        PWDebug.ShowException(ex);
      }
    }

    private void CommandRefresh_Action()
    {
      try
      {
        PWDebug.TraceIn();
        // Refresh first acknowledges the handler's messages, then re-reads the collection.
        PWApp.SOLRIREL.ErrorHandler.BeginAcknowledge(clsGuid.GetGuid(false), null, null);
        RefreshErrorList();
        PWDebug.TraceOut();
      }
      catch (Exception ex)
      {
        PWDebug.ShowException(ex);
      }
    }
    
    private void CommandSave_Action()
    {
      try
      {
        PWDebug.TraceIn();
        string iFileName = "";
        using (System.Windows.Forms.SaveFileDialog iDlg = new System.Windows.Forms.SaveFileDialog())
        {
          iDlg.OverwritePrompt = true;
          iDlg.Filter = "Log Files (*.LOG)|*.LOG";
          iDlg.DefaultExt = "LOG";
          iDlg.FilterIndex = 0;
          
          // The WinForms save dialog is given the WPF main window as owner through
          // clsFormsParentWrapper, so it opens modal to that window.
          if (iDlg.ShowDialog(new clsFormsParentWrapper(System.Windows.Application.Current.MainWindow)) == System.Windows.Forms.DialogResult.OK)
          {
            iFileName = iDlg.FileName;
          }
        }

        // An empty file name means the dialog was cancelled, and nothing is written.
        if (iFileName != "")
        {
          // StreamWriter overwrites an existing file; the dialog has already asked for
          // confirmation through OverwritePrompt.
          using (System.IO.StreamWriter sw = new System.IO.StreamWriter(iFileName))
          {
            foreach (clsLogListItem iLogItem in m_ErrorList)
            {
              // Each entry becomes a line of time stamp and source, followed by its description
              // indented by five spaces. Embedded line breaks get the same indent, so a
              // description "a", NewLine, "b" is written as the two lines "     a" and "     b".
              sw.WriteLine(iLogItem.TimeStamp.ToString() + " " + iLogItem.Source);
              sw.WriteLine("     " + iLogItem.Description.Replace(System.Environment.NewLine, System.Environment.NewLine + "     "));
            }
          }
        }
        PWDebug.TraceOut();
      }
      catch (Exception ex)
      {
        PWDebug.ShowException(ex);
      }
    }
    #endregion
  }
}
