using System.IO;
using System.Reflection;
using Fdt;
using Fdt.ClrExtension;
using Fdt.Deployment;

namespace MelmeNix.DtmRuntime.Fdt3.Registration.Actions
{
    /// <summary>
    /// このクラスは、既定の .NET CLR 拡張マニフェストを作成します。
    /// </summary>
    internal class CreateDefaultClrExtensionManifestsAction : BaseAspectsFdt3
    {
        #region "-- CONSTRUCTORS --"
        /// <summary>
        /// 新しいクラスのインスタンスを初期化します。
        /// </summary>
        /// <param name="aspects">.NET CLR 拡張を登録するオブジェクト</param>
        internal CreateDefaultClrExtensionManifestsAction(MelmeNix.Runtime.IBaseAspects aspects) : base(aspects)
        { }
        #endregion

        #region "-- PROCESS --"
        /// <summary>
        /// 既定の .NET CLR 拡張の読取専用のコレクションを取得します。
        /// </summary>
        /// <returns>既定の .NET CLR 拡張の読取専用のコレクション</returns>
        internal System.Collections.ObjectModel.ReadOnlyCollection<ClrExtensionManifest> GetClrExtensionManifests()
        {
            // The fallback always yields exactly one manifest, describing the FDT 3.0 proxy
            // bundled with this runtime.
            ClrExtensionManifest manifest = this.CreateFdt3DefaultClrExtensionManifest();

            return new System.Collections.Generic.List<ClrExtensionManifest> { manifest }.AsReadOnly();
        }

        /// <summary>
        /// 実行している FDT 3.0 のライブラリの CLR 拡張を作成します。
        /// </summary>
        /// <returns>実行している FDT 3.0 のライブラリの CLR 拡張</returns>
        private ClrExtensionManifest CreateFdt3DefaultClrExtensionManifest()
        {
            ClrExtensionManifest manifest = new ClrExtensionManifest
            {
                ProxyAssembly = this.CreateProxyAssemblyInfo(),
                ProxyClassName = t.ek(775143653),
                TargetNetStandardVersions = this.CreateTargetNetStandardList()
            };

            return manifest;
        }

        /// <summary>
        /// ターゲットの .NET プラットフォーム 標準のバージョンのリストを作成します。
        /// </summary>
        /// <returns>ターゲットの .NET プラットフォーム 標準のバージョンのリスト</returns>
        private FdtList<TargetNetStandard> CreateTargetNetStandardList()
        {
            // The single target version string is parsed by System.Version, so a malformed value
            // throws here rather than later.
            TargetNetStandard targetNetStandard = this.CreateTargetNetStandard(t.ek(775143615));

            // A fresh list is built on every call, so the manifest and its proxy assembly info
            // never share one instance.
            FdtList<TargetNetStandard> targets = new FdtList<TargetNetStandard>();
            targets.Add(targetNetStandard);

            return targets;
        }

        /// <summary>
        /// ターゲットの .NET プラットフォーム 標準のバージョンを作成します。
        /// </summary>
        /// <param name="version">指定された .NET プラットフォーム 標準のバージョン</param>
        /// <returns>ターゲットの .NET プラットフォーム 標準のバージョン</returns>
        private TargetNetStandard CreateTargetNetStandard(string version)
        {
            return new TargetNetStandard(new System.Version(version));
        }

        /// <summary>
        /// プロキシ アセンブリの情報を作成します。
        /// </summary>
        /// <returns>アセンブリ情報</returns>
        private AssemblyInfo CreateProxyAssemblyInfo()
        {
            // The proxy assembly advertises the same single target version as the manifest itself,
            // because both come from the same list factory.
            AssemblyInfo assemblyInfo = new AssemblyInfo
            {
                Name = t.ek(775143589),
                PublicKeyToken = t.ek(775143495),
                SupportedNetStandardVersions = this.CreateTargetNetStandardList(),
                Path = this.CreateProxyAssemblyLocation()
            };

            return assemblyInfo;
        }

        /// <summary>
        /// プロキシ アセンブリが存在する場所を作成します。
        /// </summary>
        /// <returns>プロキシ アセンブリが存在する場所</returns>
        private System.Uri CreateProxyAssemblyLocation()
        {
            // The path is the directory of the executing assembly, not the file itself, so the
            // proxy is expected to sit beside this runtime.
            return new System.Uri(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location));
        }
        #endregion
    }
}
