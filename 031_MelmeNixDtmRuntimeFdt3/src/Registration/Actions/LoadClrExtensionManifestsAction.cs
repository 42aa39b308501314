/*
 * Gathers the .NET CLR extension manifests by checking one folder, whose path comes from the
 * deployment settings. If the folder exists, each matching file is deserialized from XML into a
 * manifest, and files that fail are logged and skipped. If the folder is missing, it falls back to
 * CreateDefaultClrExtensionManifestsAction, which builds its manifest in memory. Every step logs
 * through the shared aspects, and callers get a read-only collection either way.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Globalization;
using System.IO;
using Fdt.ClrExtension;
using MelmeNix.DtmRuntime.Fdt3.Resources;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities;

namespace MelmeNix.DtmRuntime.Fdt3.Registration.Actions
{
    /// <summary>
    /// このクラスは、アクション クラスです。.NET CLR 拡張マニフェストを読み込みます。
    /// </summary>
    internal class LoadClrExtensionManifestsAction : BaseAspectsFdt3
    {
        #region "-- CONSTRUCTORS --"
        /// <summary>
        /// 新しいクラスのインスタンスを初期化します。
        /// </summary>
        /// <param name="aspects">.NET CLR 拡張を登録するオブジェクト</param>
        internal LoadClrExtensionManifestsAction(MelmeNix.Runtime.IBaseAspects aspects) : base(aspects)
        { }
        #endregion

        #region "-- PROCESS --"
        /// <summary>
        /// .NET CLR 拡張の読取専用のコレクションを取得します。
        /// </summary>
        /// <returns>.NET CLR 拡張の読取専用のコレクション</returns>
        internal ReadOnlyCollection<ClrExtensionManifest> GetClrExtensionManifests()
        {
            DirectoryInfo folder = this.GetClrExtensionManifestsFolder();

            // Only the folder's existence picks the branch: an existing folder with no matching
            // files, or one where every file fails, yields an empty collection and not the default
            // manifest.
            if (folder.Exists)
            {
                return this.ReadClrExtensionManifestsFromFolder(folder);
            }
            else
            {
                return this.CreateDefaultClrExtensionManifests();
            }
        }

        /// <summary>
        /// .NET CLR 拡張マニフェストが保存されているフォルダを取得します。
        /// </summary>
        /// <returns>拡張フォルダ</returns>
        private DirectoryInfo GetClrExtensionManifestsFolder()
        {
            LocalDeploymentAndRegistryFdt3 deployment = new LocalDeploymentAndRegistryFdt3(this);
            // The path comes from a deployment object built on these same aspects. Creating a
            // DirectoryInfo does not require the folder to exist, so existence is checked later by
            // the caller.
            DirectoryInfo folder = new DirectoryInfo(deployment.ClrExtensionManifestFolder);

            string message = string.Format(DtmRuntimeFdt3Resources.FdtRegistryReaderGetClrExtensionManifestsSearchingIn,
                               folder.FullName);

            this.LogEvent(LogEventTypeEnum.Msg, message);

            return folder;
        }

        /// <summary>
        /// 指定されたフォルダから .NET CLR 拡張マニフェストの読取専用のコレクションを読み込みます。
        /// </summary>
        /// <param name="folder">指定されたフォルダ</param>
        /// <returns>.NET CLR 拡張の読取専用のコレクション</returns>
        private ReadOnlyCollection<ClrExtensionManifest> ReadClrExtensionManifestsFromFolder(DirectoryInfo folder)
        {
            List<ClrExtensionManifest> manifests = new List<ClrExtensionManifest>();

            // Each matching file is passed on with the shared list, and that method adds to the
            // list only when deserialization succeeds.
            foreach (FileInfo file in folder.GetFiles(t.ek(775143550)))
            {
                this.LoadClrExtensionManifestFile(file, manifests);
            }

            return manifests.AsReadOnly();
        }

        /// <summary>
        /// .NET CLR 拡張マニフェストファイルを読み取ります。
        /// </summary>
        /// <param name="file">.NET CLR 拡張マニフェストファイル</param>
        /// <param name="manifests">.NET CLR 拡張の読取専用のコレクション</param>
        private void LoadClrExtensionManifestFile(FileInfo file, List<ClrExtensionManifest> manifests)
        {
            // Any exception from logging, reading or deserializing is caught here, so one bad file
            // is skipped without stopping the loop over the rest.
            try
            {
                string message = string.Format(CultureInfo.InvariantCulture,
                                 DtmRuntimeFdt3Resources.FdtRegistryReaderGetClrExtensionManifestsReadingFile,
                                 file.Name);

                this.LogEvent(LogEventTypeEnum.Msg, message);

                ClrExtensionManifest manifest = this.LoadSingleClrExtensionManifestFile(file);

                manifests.Add(manifest);

            }
            catch (Exception ex)
            {
                // The short exception text is logged as an error first. A second entry then
                // records the file's full path together with the exception object.
                this.LogEvent(LogEventTypeEnum.ErrorMsg, ex.Message);

                string detailMessage = string.Format(CultureInfo.InvariantCulture,
                                 DtmRuntimeFdt3Resources.FdtRegistryReaderGetClrExtensionManifestsCouldNotDeserializeClrExtensionManifest,
                                 file.FullName);

                this.LogEvent(LogEventTypeEnum.Msg, detailMessage, ex);
            }
        }

        /// <summary>
        /// 単一の .NET CLR 拡張マニフェストファイルを読み取ります。
        /// </summary>
        /// <param name="file">.NET CLR 拡張マニフェストファイル</param>
        /// <returns>.NET CLR 拡張</returns>
        private ClrExtensionManifest LoadSingleClrExtensionManifestFile(FileInfo file)
        {
            // The using block closes the file even when Deserialize throws. That exception then
            // reaches the catch in LoadClrExtensionManifestFile.
            using (StreamReader reader = new StreamReader(file.FullName))
            {
                string xml = reader.ReadToEnd();

                return DataContractHelper.Deserialize<ClrExtensionManifest>(xml);
            }
        }

        /// <summary>
        /// .NET CLR 拡張マニフェストの読取専用のコレクションを作成します。
        /// </summary>
        /// <remarks>
        /// 指定されたフォルダーが見つからなかった場合、.NET CLR 拡張マニフェストの読取専用のコレクションを作成します。
        /// </remarks>
        /// <returns>.NET CLR 拡張マニフェストの読取専用のコレクション</returns>
        private ReadOnlyCollection<ClrExtensionManifest> CreateDefaultClrExtensionManifests()
        {
            // Passing this hands the same aspects to the default action. That action reads no
            // files and returns a collection holding exactly one manifest.
            CreateDefaultClrExtensionManifestsAction action = new CreateDefaultClrExtensionManifestsAction(this);

            return action.GetClrExtensionManifests();
        }
        #endregion
    }
}
