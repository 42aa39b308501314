// Stand-in installations (DTMs, protocol transformer): puts an installed file in place; linked into each stand-in that installs files.
using System.IO;

namespace SimDtmFdt2
{
    internal static class InstalledFile
    {
        /// <summary>
        /// Puts the temporary file in the target's place at once, so that a reader never misses the file, and removes it;
        /// another process that installs at the same time may put its own file there first, which then stays.
        /// </summary>
        public static void Move(string temporary, string target)
        {
            try
            {
                if (File.Exists(target))
                {
                    File.Replace(temporary, target, null);
                }
                else
                {
                    File.Move(temporary, target);
                }
            }
            catch (IOException) when (File.Exists(target))
            {
            }
            finally
            {
                File.Delete(temporary);
            }
        }
    }
}
