namespace Fdt.ClrExtension.Common.Messages
{
  public static class Constants
  {
    public const int WM_USER = 0x0400;					// First available Windows-defined message number.
    public const int WM_USER_GETEXTENT = (WM_USER + 1);	// Supplied by Caller with WPARAM==<ptr to RECT>
    public const int WM_USER_INITHOSTWND = (WM_USER + 2);// Used to pass Host Info to Called Host-Window
    public const int WM_USER_TABBINGENDED = (WM_USER + 3);// Used to tell Host Window that Input-Focus will no longer be it's responsibility or not...
  }
}
