/*
 * Decides once, in the constructor, the root folder for bulk data, then hands out paths below it.
 * The root is taken from a configured fixed path if one is set. Otherwise it is the project's own
 * rooted bulk data path, or failing that a per-instance folder under local application data.
 * Relative paths are anchored in the user's Personal folder by EnsurePathIsAbsolutePath.
 * GetPathWithEndingBackSlash adds a trailing separator and creates the folder on demand.
 */
using System;
using System.Diagnostics.CodeAnalysis;
using System.IO;
using MelmeNix.References;
using MelmeNix.Runtime.ComponentImplementation.Project;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Resources;

namespace MelmeNix.Runtime.ComponentImplementation
{
    internal class DtmBulkDataManager : BaseAspectsCore, MelmeNix.DtmRuntime.Data.IDtmBulkDataManager
    {
    #region Static Constant Values
    private const string DtmBulkDataRelativePath = @"SydaRio\fdtCONTAINERcomponent\DTMBulkdata";
    #endregion Static Constant Values

    private readonly FrameProject _frameProject;
    private readonly String _rootPath;

    public DtmBulkDataManager(IBaseAspects baseAspects, FrameProject frameProject)
        : base(baseAspects)
    {
      _frameProject = frameProject;
      // The setting keys are XPath-style queries; UseFixRootPath defaults to false, so without it
      // the project's setting decides.
      bool useFixRootPath = Settings.GetSetting("configuration/appSettings/settings/dtmBulkData/add[@key = \"UseFixRootPath\"]", false);

      if (useFixRootPath)
      {
        _rootPath = Settings.GetSetting("configuration/appSettings/settings/dtmBulkData/add[@key = \"RootPath\"]", null);
        // A relative RootPath is resolved under the Personal folder, e.g. "Bulk" becomes
        // Personal\Bulk; a missing or blank one falls back to DtmBulkDataRelativePath there.
        _rootPath = EnsurePathIsAbsolutePath(_rootPath, DTMContainerResources.DTMBulkdataManager005);        
      }
      else
      {
        string bulkDataRootPath = _frameProject.ProjectData != null ? _frameProject.ProjectData.BulkDataRootPath : null; 
        // A blank or relative project path is discarded, so only an absolute one is used as it
        // stands.
        if(string.IsNullOrEmpty(bulkDataRootPath) || !Path.IsPathRooted(bulkDataRootPath))
        {
          bulkDataRootPath = null;
        }
        if(bulkDataRootPath != null)
        {
          _rootPath = bulkDataRootPath;
        }
        else
        { 
          string applicationDataPath = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData);
          _rootPath = Path.Combine(applicationDataPath,DtmBulkDataRelativePath);
          _rootPath = EnsurePathIsAbsolutePath(_rootPath, DTMContainerResources.DTMBulkdataManager004);
          // The instance id adds one more level, so each InstanceId gets its own subfolder of the
          // default location.
          _rootPath = Path.Combine(_rootPath, _frameProject.InstanceId);
        }
      }
    }
    #region public Methods

    public string GetAbsolutePath(string subDirectory)
    {
      // Path.Combine returns subDirectory unchanged when it is itself rooted.
      return Path.Combine(_rootPath, subDirectory);
    }

    string MelmeNix.DtmRuntime.Data.IDtmBulkDataManager.GetPathWithEndingBackSlash(string path) => GetPathWithEndingBackSlash(path);

    /// <summary>
    /// For example "C:\Data" becomes "C:\Data\" on Windows; the folder and any missing parents are
    /// created, so callers can write into the returned path at once.
    /// </summary>
    protected static string GetPathWithEndingBackSlash(string path)
    {
      string backSlash = Path.DirectorySeparatorChar.ToString();

      if (!path.EndsWith(backSlash, StringComparison.OrdinalIgnoreCase))
      {
        path += backSlash;
      }
      if(!Directory.Exists(path))
      {
        Directory.CreateDirectory(path);
      }

      return path;
    }

    protected string EnsurePathIsAbsolutePath(string path, string exceptionMessage)
    {
      if (!Path.IsPathRooted(path))
      {
        if(path == null || string.IsNullOrEmpty(path.Trim()))
          path = DtmBulkDataRelativePath;
        
        // GetFolderPath can return an empty string; the combined path then stays relative and the
        // exception with the caller's message is thrown.
        path = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), path);
        if (!Path.IsPathRooted(path))
        {
          throw new RuntimeFrameException(this, exceptionMessage);
        }
      }

      return path;
    }

    protected FrameProject FrameProject
    {
      get { return _frameProject; }
    }
    #endregion Public Methods
  }
}
