/*
 * Reads frame settings addressed by XPath, with typed overloads that each take a default value,
 * plus dedicated getters such as the FDT 2 and FDT 3 threading models.
 */
using System;

namespace MelmeNix.Runtime
{
  public interface IRuntimeFrameSettings
  {
    string FdtXmlSchemaPath { get; }
    /// <summary>
    /// Only the string overload makes its default optional, and that default is null.
    /// </summary>
    string GetSetting(string xPath, string defaultValue = null);
    bool GetSetting(string xPath, bool defaultValue);
    int GetSetting(string xPath, int defaultValue);
    T GetEnumSetting<T>(string xPath, T defaultValue) where T : struct, IConvertible, IFormattable;
    bool GetValidateDeviceTypeChanges(bool defaultValue);
    bool GetForceShutdownFdt2SurrogateProcess(bool defaultValue);
    DTMThreadingModelEnum GetFdt2ThreadingModel(DTMThreadingModelEnum defaultModel);
    DTMThreadingModelEnum GetFdt3ThreadingModel(DTMThreadingModelEnum defaultModel);
    int GetDtmCloseUiRequestTimeout();
  }
}
