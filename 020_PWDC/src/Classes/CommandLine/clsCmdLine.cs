/*
 * Parses a command line into named switches with optional values and keeps them in a list that
 * holds one entry per name, ignoring case. The constructor drops the leading program path, whether
 * quoted or not, and then takes space-separated tokens one after another. Only tokens starting
 * with - or / become entries, either as name=value or as a name followed by a separate value
 * token, with surrounding quotes removed from the value. Entries are stored through AddEntry, so a
 * later switch replaces an earlier one of the same name, and GetCmdLineEntry finds them by name.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using PWDC.Classes.General;


namespace PWDC.Classes.CommandLine
{
    public class clsCmdLine : PWBaseAddin.BaseClasses.clsBaseClass
    {
        /// <summary>
        /// Holds at most one entry per name, compared ignoring case, in insertion order; a replaced
        /// name moves to the end.
        /// </summary>
        private List<clsCmdLineEntry> m_List;

        /// <summary>
        /// Parses the current process's command line, whose first token is the executable path.
        /// </summary>
        public clsCmdLine(): this(Environment.CommandLine)
        {
        }

        public clsCmdLine(string cmdline)
        {
            string entry = "";
            string value = "";

            //removing path...
            if (cmdline.Substring(0, 1) == "\"")
            {
                // A quoted path: skip the opening quote, then discard everything up to the closing
                // quote.
                cmdline = cmdline.Substring(1);
                clsToolFunctions.NextString(ref cmdline, "\"");
            }
            else
            {
                // An unquoted path ends at the first space.
                clsToolFunctions.NextString(ref cmdline, " ");
            }

            m_List = new List<clsCmdLineEntry>();
            cmdline = cmdline.Trim();
            while (cmdline != "")
            {
                cmdline = cmdline.Trim();
                // Each pass takes the next space-delimited token from the remaining text.
                entry = clsToolFunctions.NextString(ref cmdline, " ");
                // Only tokens starting with - or / make entries; a lone - or / is skipped, and any
                // other token is dropped.
                if (entry.Substring(0, 1) == "-" || entry.Substring(0, 1) == "/")
                {
                    entry = entry.Substring(1);
                    if (entry != "")
                    {
                        if (entry.Contains("="))
                        {
                            // For the name=value form the token is split at the first '=':
                            // /mode=fast gives entry mode and value fast, and the following token
                            // is left alone.
                            value = entry;
                            entry = clsToolFunctions.NextString(ref value, "=");
                        }
                        else
                        {
                            //Until - or / coming...
                            value = clsToolFunctions.NextString(ref cmdline, " ");
                            if (value != "")
                            {
                                // A following switch is not a value, so it is put back in front of
                                // the remaining text for the next pass; -a -b gives a with an
                                // empty value, then b.
                                if (value.Substring(0, 1) == "-" || value.Substring(0, 1) == "/")
                                {
                                    cmdline = value + " " + cmdline;
                                    value = "";
                                }
                            }
                        }

                        if (value != "")
                        {
                            if (value != "" && value.Substring(0, 1) == "\"")
                            {
                                // A quoted value that was cut at a space gets the rest up to the
                                // next quote appended, with the closing quote restored: -path
                                // "C:\My Files" first reads "C:\My and then becomes "C:\My Files".
                                if (value.Length > 1 && value.Substring(value.Length - 1, 1) != "\"")
                                {
                                    value += " " + clsToolFunctions.NextString(ref cmdline, "\"") + "\"";
                                }

                                // Removes the surrounding quotes, which also applies to the
                                // name="value" form.
                                value = value.Substring(1);
                                if (value.Length > 0) value = value.Substring(0, value.Length - 1);
                            }
                        }
                        // Goes through AddEntry, so a repeated switch keeps only its last value.
                        AddEntry(new clsCmdLineEntry(entry, value));
                    }
                }
            }
        }

        protected override bool Dispose(bool disposing)
        {
            m_List = null;
            return base.Dispose(disposing);
        }

        /// <summary>
        /// Returns the first entry whose name matches ignoring case, or null when none does.
        /// </summary>
        public clsCmdLineEntry GetCmdLineEntry(string name)
        {
            clsCmdLineEntry result = null;
            foreach (clsCmdLineEntry entry in m_List)
            {
                if (entry.Name.Equals(name, StringComparison.OrdinalIgnoreCase))
                {
                    result = entry;
                    break;
                }
            }

            return result;
        }

        /// <summary>
        /// Removes any entry with the same name, ignoring case, before adding, so the new entry
        /// ends up last.
        /// </summary>
        public void AddEntry(clsCmdLineEntry entry)
        {
            clsCmdLineEntry did_entry = GetCmdLineEntry(entry.Name);
            if (did_entry != null)
            {
                m_List.Remove(did_entry);
            }

            m_List.Add(entry);
        }

        public void AddEntry(string name, string value)
        {
            AddEntry(new clsCmdLineEntry(name, value));
        }

        public int Count { get { return m_List.Count; } }
    }

    /// <summary>
    /// Immutable name/value pair; Value is empty for a switch given without a value.
    /// </summary>
    public class clsCmdLineEntry : PWBaseAddin.BaseClasses.clsBaseClass
    {
        private string m_Name = "";
        private string m_Value = "";

        public clsCmdLineEntry(string name, string value)
        {
            m_Name = name;
            m_Value = value;
        }


        public string Name { get { return m_Name; } }
        public string Value { get { return m_Value; } }
    }

}
