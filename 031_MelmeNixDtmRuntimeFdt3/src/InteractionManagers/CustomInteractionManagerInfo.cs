using System.Linq;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt3.InteractionManagers
{
	/// <summary>
	/// Settings that decide whether a custom interaction manager is loaded instead of the default
	/// one, and from where.
	/// </summary>
	internal class CustomInteractionManagerInfo
	{
		#region Fields

		private bool mUseCustomInteractionManager;
		private string mAssemblyPath;
		private string mClassName;

		#endregion Fields

		#region Construction

		public CustomInteractionManagerInfo()
		{
		}

		#endregion Construction

		#region Properties

		/// <summary>
		/// Determines whether a custom <see cref="Fdt.InteractionManagement.IInteractionManager">interaction manager</see> shall be used or not.
		/// </summary>
		/// <value><c>true</c> if a custom interaction manager shall be used; otherwise, <c>false</c>.</value>
		public bool UseCustomInteractionManager
		{
			get { return this.mUseCustomInteractionManager; }
			set { this.mUseCustomInteractionManager = value; }
		}

		/// <summary>
		/// Gets or sets the path of the assembly that contains the type of the custom <see cref="Fdt.InteractionManagement.IInteractionManager">interaction manager</see>.
		/// </summary>
		/// <value>The path of the assembly.</value>
		public string AssemblyPath
		{
			get { return this.mAssemblyPath; }
			set { this.mAssemblyPath = value; }
		}

		/// <summary>
		/// Gets or sets the fully qualified name of the type that implements the custom <see cref="Fdt.InteractionManagement.IInteractionManager">interaction manager</see>.
		/// </summary>
		/// <value>The fully qualified name of the class.</value>
		public string ClassName
		{
			get { return this.mClassName; }
			set { this.mClassName = value; }
		}
		#endregion Properties

		#region Operations
		#region Static Methods
		/// <summary>
		/// Missing settings give false and null, so the default interaction manager is chosen
		/// unless the flag is set explicitly.
		/// </summary>
		public static CustomInteractionManagerInfo ReadDllSettings(IRuntimeFrameSettings settings)
		{
			// Retrieve values from settings
			bool useCustomInteractionManager = settings.GetSetting<bool>(DllSettingConstants.UseCustomInteractionManagerFdt3, false);
			// The path may lack the .dll extension or be relative; the factory normalises it when
			// loading.
			string assemblyPath = settings.GetSetting<string>(DllSettingConstants.CustomInteractionManagerAssemblyPathFdt3, null);
			string className = settings.GetSetting<string>(DllSettingConstants.CustomInteractionManagerClassNameFdt3, null);

			CustomInteractionManagerInfo result = new CustomInteractionManagerInfo()
			{
				UseCustomInteractionManager = useCustomInteractionManager,
				AssemblyPath = assemblyPath,
				ClassName = className
			};
			return result;
		}
		#endregion Static Methods
		#endregion Operations
	}
}
