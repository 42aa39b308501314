/*
 * Holds one parsed command line switch as a read-only name and value pair, both set when it is
 * built.
 */
namespace PWUpdateInstaller.Classes
{
  using PWUtil5;

  public class clsCmdLineEntry : clsBase
  {
    private string m_Name = "";

    private string m_Value = "";

    public clsCmdLineEntry(string name, string value)
    {
      this.m_Name = name;
      this.m_Value = value;
    }

    public string Name
    {
      get { return (m_Name); }
    }

    public string Value
    {
      get { return (m_Value); }
    }
  }
}
