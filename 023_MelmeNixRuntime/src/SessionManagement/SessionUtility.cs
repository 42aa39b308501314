/*
 * File helpers that absorb I/O failures instead of throwing: SaveData returns false, while
 * DeleteFile and RenameFile simply do nothing on error.
 */
using System;
using System.IO;

namespace MelmeNix.Runtime.SessionManagement {
  internal static class SessionUtility {
    #region public methods

    /// <summary>
    /// Null or empty names or data are rejected. Any existing file, even a read-only one, is
    /// deleted through DeleteFile before the new text is written.
    /// </summary>
    public static bool SaveData(string filename, string data) {
      if(String.IsNullOrEmpty(filename)) {
        return false;
      }

      if(String.IsNullOrEmpty(data)) {
        return false;
      }

      DeleteFile(filename);

      try {
        using(StreamWriter sw = new StreamWriter(filename)) {
          sw.Write(data);
          return true;
        }
      } catch(Exception) {
        //error while writing
        return false;
      }
    }

    public static void DeleteFile(string filename) {
      if(String.IsNullOrEmpty(filename)) {
        return;
      }

      try {
        if(File.Exists(filename)) {
          // Clearing the attributes first lets read-only files be deleted.
          File.SetAttributes(filename, FileAttributes.Normal);
          File.Delete(filename);
        }
      } catch {
        //error while deleting
      }
    }

    public static void RenameFile(string oldFileName, string newFileName) {
      if(String.IsNullOrEmpty(oldFileName)) {
        return;
      }

      if(String.IsNullOrEmpty(newFileName)) {
        return;
      }

      // Identical names, a missing source, or an existing target (which makes File.Move throw) all
      // leave the files unchanged.
      if(oldFileName == newFileName) {
        return;
      } 

      try {
        if(File.Exists(oldFileName)) {
          File.Move(oldFileName, newFileName);
        }
      } catch {
        //error while renaming
      }
    }

    #endregion //public methods
  }
}
