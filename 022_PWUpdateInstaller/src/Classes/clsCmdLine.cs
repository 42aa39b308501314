namespace PWUpdateInstaller.Classes
{
  using System;
  using System.Linq;
  using System.Windows.Forms;
  using System.Collections.Generic;
  using PWUtil5;

  /// <summary>
  /// Command line representation.
  /// </summary>
  /// <remarks>
  /// Class that provides access to the commandline parameter entries.
  /// </remarks>
  public class clsCmdLine : clsBase
  {
    /// <summary>
    /// Command line entries.
    /// </summary>
    private List<clsCmdLineEntry> m_List;

    /// <summary>
    /// Creation managed.
    /// </summary>
    /// <remarks>
    /// Initialise this instance using the commandline of the process.
    /// </remarks>
    public clsCmdLine() :
      // Mono builds CommandLine from argv without the caller's quotes: quote path and spaced arguments again, else "/tmp/x.pwupd" reads as a switch.
      this(Environment.OSVersion.Platform != PlatformID.Unix ? Environment.CommandLine :
        string.Join(" ", Environment.GetCommandLineArgs().Select(a => (a.LastIndexOf('/') > 0 || a.Contains(" ")) ? "\"" + a + "\"" : a)))
    {
    }

    /// <summary>
    /// Creation managed.
    /// </summary>
    /// <param name="cmdline">Passed commandline by host application.</param>
    /// <remarks>
    /// Initialise this instance using a passed commandline.
    /// </remarks>
    public clsCmdLine(string cmdline)
    {
      string ParamName = "";
      string ParamValue = "";

      if (cmdline.Substring(0, 1) == "\"")
      {
        cmdline = cmdline.Substring(1);
        clsStringUtil.NextString(ref cmdline, "\"");
      }
      else
      {
        clsStringUtil.NextString(ref cmdline, " ");
      }

      //Create list
      m_List = new List<clsCmdLineEntry>();

      //Parse line
      cmdline = cmdline.Trim();
      while (cmdline != "")
      {
        cmdline = cmdline.Trim();

        //Search parameter name
        ParamName = clsStringUtil.NextString(ref cmdline, " ");
        if ((ParamName.Substring(0, 1) == "-") ||
          (ParamName.Substring(0, 1) == "/"))
        {
          ParamName = ParamName.Substring(1);

          if (ParamName != "")
          {
            //Search value
            if (ParamName.Contains("="))
            {
              ParamValue = ParamName;
              ParamName = clsStringUtil.NextString(ref ParamValue, "=");
            }
            else
            {
              ParamValue = clsStringUtil.NextString(ref cmdline, " ");

              if (ParamValue != "")
              {
                if ((ParamValue.Substring(0, 1) == "-") ||
                    (ParamValue.Substring(0, 1) == "/"))
                {
                  cmdline = ParamValue + " " + cmdline;
                  ParamValue = "";
                }
              }
            }

            if ((ParamValue != "") &&
                (ParamValue != ""))
            {
              if (ParamValue.Substring(0, 1) == "\"")
              {
                if ((ParamValue.Length > 1) &&                
                    (ParamValue.Substring(ParamValue.Length - 1, 1) != "\""))
                {
                  ParamValue = ParamValue + " " +
                    clsStringUtil.NextString(ref cmdline, "\"") + "\"";
                }

                ParamValue = ParamValue.Substring(1);
                if (ParamValue.Length > 0)
                {
                  ParamValue = ParamValue.Substring(0, ParamValue.Length - 1);
                }
              }
            }

            AddEntry(new clsCmdLineEntry(ParamName, ParamValue));
          }
        }
      }
    }

    /// <summary>
    /// Destroy this instance.
    /// </summary>
    /// <remarks>
    /// Destroy this instance managed.
    /// </remarks>
    /// <param name="disposing">Managed paramater destruction.</param>
    protected override bool Dispose(bool disposing)
    {
      this.m_List = null;
      return (base.Dispose(disposing));
    }

    /// <summary>
    /// Search parameter entry.
    /// </summary>
    /// <param name="name">Search parameter name.</param>
    /// <returns>Parameter entry.</returns>
    /// <remarks>
    /// Search a parameter entry using name.
    /// </remarks>
    public clsCmdLineEntry GetCmdLineEntry(string name)
    {
      clsCmdLineEntry Result = null;

      foreach (clsCmdLineEntry Entry in m_List)
      {
        if (Entry.Name.Equals(name, StringComparison.OrdinalIgnoreCase))
        {
          Result = Entry;
          break;
        }
      }

      return (Result);
    }

    /// <summary>
    /// Add a commandline entry.
    /// </summary>
    /// <param name="entry">Entry to add.</param>
    /// <remarks>
    /// Add a commandline entry.
    /// </remarks>
    public void AddEntry(clsCmdLineEntry entry)
    {
      clsCmdLineEntry Existing = GetCmdLineEntry(entry.Name);
      if (Existing != null)
      {
        m_List.Remove(Existing);
      }
      m_List.Add(entry);
    }

    /// <summary>
    /// Add a commandline entry.
    /// </summary>
    /// <param name="name">Name of the parameter.</param>
    /// <param name="value">Value of the parameter.</param>
    /// <remarks>
    /// Add a commandline entry.
    /// </remarks>
    public void AddEntry(string name, string value)
    {
      AddEntry(new clsCmdLineEntry(name, value));
    }

    /// <summary>
    /// Count of entries.
    /// </summary>
    public int Count
    {
      get { return (m_List.Count); }
    }
  }
}
