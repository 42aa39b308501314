/*
 * Extends BaseAspectsCore, built from an existing IBaseAspects, with an access mode and project ID
 * that callers set after construction; the catalog entries set ReadWrite before use. Dispose does
 * nothing.
 */
using System;
using Fdt;
using MelmeNix.Runtime;


namespace MelmeNix.Runtime.Data
{
	internal sealed class BaseAspectsHelper : MelmeNix.Runtime.BaseAspectsCore, MelmeNix.DtmRuntime.Data.IDataInfoProvider
	{
		#region "Private field(s)"

		private DataAccessModeEnum _accessMode;
		private string _projectId;

		#endregion

		#region "Public properties"

		public DataAccessModeEnum AccessMode
		{
			get => this._accessMode;
            set => this._accessMode = value;
        }

		public string ProjectId
		{
			get => this._projectId;
            set => this._projectId = value;
        }

        #endregion

		#region "Constructors"


		public BaseAspectsHelper(IBaseAspects aBaseAspects)
			: base(aBaseAspects)
		{
		}

        #endregion

		#region "IDisposable implementation"

		public void Dispose()
		{
		}

		#endregion
	}
}
