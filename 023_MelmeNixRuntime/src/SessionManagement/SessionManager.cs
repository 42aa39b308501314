/*
 * Keeps one session per frame project, resolves where session files live and gathers crash data
 * for problem reports. Construction resolves the session directory from settings and loads the
 * unstable-DTM list and the problem-report file name from under it. It then checks earlier
 * sessions for crashed projects and enters protected mode if any are found. CreateSession,
 * GetSession and CloseSession maintain the project-to-session dictionary, and NotifyCrashed alerts
 * each session and sends a report with their holder files attached. After Dispose the dictionary
 * is null, so the session methods return null or do nothing.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.IO;
using System.Reflection;
using System.Text;
using MelmeNix.Common;
using MelmeNix.Common.CustomAttribute;
using MelmeNix.Interfaces;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Resources;

namespace MelmeNix.Runtime.SessionManagement {
  internal sealed class SessionManager : MarshalByRefObject, IInternalSessionManager {
    #region constructor

    public SessionManager(BaseAspects baseAspects) :
      this(baseAspects, WorkingDirectory) {
    }

    /// <summary>
    /// location starts as the assembly directory and keeps that value when reading the setting
    /// throws RuntimeFrameException.
    /// </summary>
    private SessionManager(BaseAspects baseAspects, string location) {
      m_sessions = new Dictionary<Interfaces.IFrameProject, ISession>();

      try {
        //Obtains the elements, which are defined in the frame.config; 
        //the elements are located in the configuration/appSetting/settings section.
        //The element, which has to be looked for, is indicated by the path
        string path = "configuration/appSettings/settings/sessionManagement/add[@key = \"SessionLocation\"]";
        //The result is the session location; if it is not defined, .\Sessions is the default.
        string sessionPath = baseAspects.Settings.GetSetting(path, ".\\Sessions");
        // A relative path loses a leading "./" or ".\" and is joined to the assembly directory, so
        // the default ".\Sessions" becomes "<assembly dir>\Sessions". Only rooted paths are
        // created here, falling back to the temp directory if creation fails.
        if(!(Path.IsPathRooted(sessionPath))) {
          //sessionPath is a relative path, which is relative to the working directory
          if(sessionPath.StartsWith("./", StringComparison.OrdinalIgnoreCase) ||
            sessionPath.StartsWith(".\\", StringComparison.OrdinalIgnoreCase)) {
            sessionPath = sessionPath.Substring(2);
          }
          location = Path.Combine(WorkingDirectory, sessionPath);
        } else {
          if(Directory.Exists(sessionPath) == false) {
            try {
              Directory.CreateDirectory(sessionPath);
            } catch {
              //creation of the path failed, use temp path
              sessionPath = Path.GetTempPath();
            }
          }
          location = sessionPath;
        }
      } catch(RuntimeFrameException) { //catch when setting does not exist
      }
      Location = location;

      string unstableDtms = baseAspects.Settings.GetSetting("configuration/appSettings/settings/sessionManagement/add[@key = \"AccidentallyShutdownedDTMs\"]", "involvedDTMs");
      m_unstableDtms = new UnstableDtmList(location, unstableDtms);

      string report = baseAspects.Settings.GetSetting("configuration/appSettings/settings/sessionManagement/add[@key = \"ProblemReport\"]", "ProblemReport.txt");
      m_problemReportFileName = Path.Combine(location, report);

      // InitializeCrashedProjects reads Location and m_unstableDtms, so it must run after both are
      // assigned above.
      ProtectedMode = InitializeCrashedProjects() > 0;
    }

    #endregion

    #region destructor

    [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes", Justification = "A finalizer should not throw any exceptions.")]
    ~SessionManager() {
      try {
        Dispose(false);
      } catch(Exception) {
        return;
      }
    }
    #endregion

    #region properties

    public ISessionProjectInformation[] CrashedProjectInformations { get; private set; }
    public bool ProtectedMode { get; set; }

    public IUnstableDTMList UnstableDTMs {
      get { return m_unstableDtms; }
    }

    public string Location { get; set; }

    /// <summary>
    /// Takes a snapshot of the current process's handle, memory and CPU figures, one labelled line
    /// each, and joins the lines with CRLF under a resource heading.
    /// </summary>
    private static string ProcessInformation {
      get {
        Process proceess = Process.GetCurrentProcess();
        List<string> list = new List<string> {
          SessionResources.ProcessInformation,
          "Handles:                  " + proceess.Handle,
          "HandleCount:              " + proceess.HandleCount,
          "MachineName:              " + proceess.MachineName,
          "MainWindowHandle:         " + proceess.MainWindowHandle,
          "MinWorkingSet:            " + proceess.MinWorkingSet,
          "MaxWorkingSet:            " + proceess.MaxWorkingSet,
          "NonPagedSystemMemorySize: " + proceess.NonpagedSystemMemorySize64,
          "PagedMemorySize:          " + proceess.PagedMemorySize64,
          "PagedSystemMemorySize:    " + proceess.PagedSystemMemorySize64,
          "PeakPagedMemorySize:      " + proceess.PeakPagedMemorySize64,
          "PeakVirtualMemorySize:    " + proceess.PeakVirtualMemorySize64,
          "PeakWorkingSet:           " + proceess.PeakWorkingSet64,
          "PrivateMemorySize:        " + proceess.PrivateMemorySize64,
          "Responding:               " + proceess.Responding,
          "TotalProcessorTime:       " + proceess.TotalProcessorTime,
          "UserProcessorTime:        " + proceess.UserProcessorTime,
          "VirtualMemorySize:        " + proceess.VirtualMemorySize64,
          "WorkingSet:               " + proceess.WorkingSet64
        };


        string result = String.Join("\r\n", list.ToArray());
        return result;
      }
    }

    /// <summary>
    /// Converts the executing assembly's code-base URI to a local path and returns its directory.
    /// </summary>
    private static string WorkingDirectory {
      get {
        Uri codeBase = new Uri(Assembly.GetExecutingAssembly().CodeBase);
        string directory = Path.GetDirectoryName(codeBase.LocalPath);
        return directory;
      }
    }

    #endregion

    #region public methods

    /// <summary>
    /// The report text is a timestamp in the invariant "G" format, then the error text, each
    /// session's logging text and the process snapshot, all separated by CRLF.
    /// </summary>
    public void NotifyCrashed(ISessionReporter reporter, string errorText, string[] attachments) {
      IList<string> fileAttachments = new List<string>();

      StringBuilder sessionText = new StringBuilder(DateTime.Now.ToString("G", DateTimeFormatInfo.InvariantInfo));
      sessionText.Append("\r\n").Append(errorText);
      foreach(ISession session in m_sessions.Values) {
        session.NotifyCrashed();
        ISessionInformationHolder holder = session.InformationHolder;
        if(holder != null) {
          fileAttachments.Add(holder.Location);
          fileAttachments.Add(holder.BackUpLocation);
        }

        sessionText.Append("\r\n").Append(session.LoggingInformation);
      }
      sessionText.Append("\r\n").Append(ProcessInformation);

      // Holder files come first and the caller's attachments after them. With two holder-bearing
      // sessions (four paths) and one extra attachment, attach has five slots and the extra sits
      // at index 4.
      int count = fileAttachments.Count;
      string[] attach;
      if(attachments != null) {
        attach = new string[attachments.Length + count];
        attachments.CopyTo(attach, count);
      } else {
        attach = new string[count];
      }
      fileAttachments.CopyTo(attach, 0);

      SendProblemReport(reporter, sessionText.ToString(), attach);
    }

    /// <summary>
    /// A null reporter sends nothing. The report file is deleted only when Send returns true, and
    /// any exception from the reporter is swallowed here.
    /// </summary>
    public void SendProblemReport(ISessionReporter reporter, string errorText, string[] attachments) {
      if(reporter == null) {
        return;
      }

      try {
        reporter.SetInformations(
          Assembly.GetExecutingAssembly().FullName,
          m_problemReportFileName
        );
        if(reporter.Send(errorText, attachments)) {
          ClearProblemReport();
        }
      } catch {
      }
    }

    public void ClearProblemReport() {
      SessionUtility.DeleteFile(m_problemReportFileName);
    }

    #endregion

    #region IDisposable Members

    public void Dispose() {
      Dispose(true);

      GC.SuppressFinalize(this);
    }

    #endregion

    #region ISessionManager members

    /// <summary>
    /// Returns null after disposal or for a null project. A second session for the same project
    /// makes the dictionary's Add throw.
    /// </summary>
    public ISession CreateSession(IFrameProject project) {
      if(project == null || m_sessions == null) {
        return null;
      } 

      ISessionInformationHolder holder = SessionInformationHolderFactory.CreateHolder(Location, project);
      ISession sessions = new Session(this, project, holder);
      m_sessions.Add(project, sessions);

      return sessions;
    }

    public void CloseSession(IFrameProject project) {
      if(project == null || m_sessions == null) {
        return;
      } if(!(m_sessions.ContainsKey(project))) {
        return;
      }

      // The entry is removed before the session is disposed, so a CloseSession call made while the
      // session disposes finds no entry and returns.
      ISession session = m_sessions[project];
      m_sessions.Remove(project);
      session.Dispose();
    }

    public ISession GetSession(IFrameProject project) {
      if(project == null || m_sessions == null) {
        return null;
      } if(!(m_sessions.ContainsKey(project))) {
        return null;
      }

      return m_sessions[project];
    }
    #endregion

    #region private

    /// <summary>
    /// Both paths drop the crash information and the file names. Only the explicit path disposes
    /// the unstable list and every session; the finalizer path just releases the references.
    /// </summary>
    private void Dispose(bool disposing) {

      CrashedProjectInformations = null;

      Location = null;
      m_problemReportFileName = null;

      if(disposing == true) {
        if(m_unstableDtms != null) {
          m_unstableDtms.Dispose();
          m_unstableDtms = null;
        }
        if(m_sessions != null) {
          //Since during dispose SessionManager.CloseSession() might called it is necessary to create a copy of the collection
          ISession [] sessions = new ISession[m_sessions.Values.Count];
          m_sessions.Values.CopyTo(sessions, 0);
          foreach(ISession session in sessions) {
            session.Dispose();
          }

          m_sessions.Clear();
          m_sessions = null;
        }
      } else {
        m_sessions = null;
        m_unstableDtms = null;
      }
    }

    /// <summary>
    /// Uses a holder created without a project, so its location stays the session directory, and
    /// evaluates it against the unstable list. The number of crashed projects found decides
    /// ProtectedMode.
    /// </summary>
    private int InitializeCrashedProjects() {
      ISessionInformationHolder tempInformationHolder = SessionInformationHolderFactory.CreateHolder(Location, null);

      CrashedProjectInformations = tempInformationHolder.EvaluateCrashedProjects(Location, m_unstableDtms);

      return CrashedProjectInformations.Length;
    }

    #endregion //private methods

    #region private data

    private IDictionary<IFrameProject, ISession> m_sessions;

    private string m_problemReportFileName;

    private IInternalUnstableDtmList m_unstableDtms;

    #endregion
  }
}
