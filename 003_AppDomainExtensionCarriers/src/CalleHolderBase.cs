namespace AppDomainExtension.Carriers
{
	/// <summary>
	/// Holds the caller-side remoting object for as long as the callee-side delegate is reachable,
	/// and disconnects it when this holder is finalized.
	/// </summary>
	internal abstract class CalleHolderBase
	{
		private readonly CallerHolderBase _callerHolderBase;

		protected CalleHolderBase(CallerHolderBase callerHolderBase)
		{
			this._callerHolderBase = callerHolderBase;
		}

		~CalleHolderBase()
		{
			// The caller holder's lifetime service returns null, so its proxy never expires on its
			// own; disconnecting here is what lets the remote object be collected.
			try
			{
				_callerHolderBase.Disconnect();
			}
			catch (System.AppDomainUnloadedException)
			{
				// The caller domain is already gone, so nothing is left registered there.
			}
		}
	}
}
