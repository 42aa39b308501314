using System;
using System.CodeDom.Compiler;
using CoDIA.Frameworks.DeviceApplicationModules.DeviceApplicationModuleBuilder.Interfaces.Attributes;
using CoDIA.Infrastructure.AsynchronousExecution;
using CoDIA.Infrastructure.AsynchronousExecution.Implementation;
using CoDIA.Extension.Frameworks.DataObjects.DefaultTrees;
using CoDIA.Extension.Frameworks.DeviceApplicationModules.BaseModules;
using CoDIA.Frameworks.DeviceApplicationModules.DeviceApplicationModuleBuilder.Interfaces;
using CoDIA.Extension.EDDDataTypes;
using CoDIA.Extension.EDDDataTypes.EDT.Primitives;
using CoDIA.Extension.EDDDataTypes.EDT.Constructed;
using CoDIA.BasicDataTypes;
using CoDIA.BasicDataTypes.EDT.Constructed;
using CoDIA.Services.Application.DataAccess.DataAccessService;
using CoDIA.Extension.Frameworks.DeviceApplicationModules.BaseModules;
using CoDIA.Services.Application.DataAccess.DataSynchronizationService;
using CoDIA.Services.Application.Communication.TransactionManagementService;
using CoDIA.Extension.Services.Application.Communication.ParameterBlockDataTransferService;
using CoDIA.Services.Application.DataAccess.BaseSubscriptionService;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	#region Offline server Port DirectOfflineDataPort
	/// <summary>
	/// DirectOfflineDataPort holds a private data object hierarchy and serves data.
	/// </summary>
	[PortDefinitionAttribute("DirectOfflineDataPort")]
	[RequiredServiceAttribute("DataSync", typeof(global::CoDIA.Services.Application.DataAccess.DataSynchronizationService.IDataSynchronizationServer))]
	[ProvidedServiceAttribute(typeof(global::CoDIA.Services.Application.DataAccess.DataAccessService.IDataAccessServer), typeof(global::CoDIA.Services.Application.DataAccess.DataAccessService.IDataAccessClient))]
	[ProvidedServiceAttribute(typeof(global::CoDIA.Services.Application.DataAccess.BaseSubscriptionService.IBaseSubscriptionServer), typeof(global::CoDIA.Services.Application.DataAccess.BaseSubscriptionService.IBaseSubscriptionClient))]
	public class DirectOfflineDataPort : global::CoDIA.Extension.Frameworks.DeviceApplicationModules.BaseModules.DataAccessServerOfflinePortBase
	{
		private global::CoDIA.Frameworks.DeviceApplicationModules.DeviceApplicationModuleBuilder.Interfaces.RequiredServices _requiredServices;

		/// <summary>
		/// Constructor
		/// </summary>
		[GeneratedCodeAttribute("CoDIA", "3.7.0.109")]
		public DirectOfflineDataPort() 
			: base(true)
		{
		}

		/// <summary>
		/// Initializes the service request which are required by this module port.
		/// </summary>
		/// <param name="requiredServices">
		/// Service instance container which holds instances to the required services.
		/// </param>
		[GeneratedCodeAttribute("CoDIA", "3.7.0.109")]
		protected override void InitializeServicesRequest(RequiredServices requiredServices)
		{
			_requiredServices = requiredServices;
			// A base call is needed to include the required services in the required services container and make them available for the port.
			base.InitializeServicesResponse();
		}

		/// <summary>
		/// Initializes the (offline-) port hardware manager which must be paired with this port during system composition
		/// </summary>
		[GeneratedCodeAttribute("CoDIA", "3.7.0.109")]
		protected override void Initialize()
		{
		}

		#region sequence Sequence_ActivateOfflinePort
		/// <summary>
		/// Sequence for execution model implementation
		/// </summary>
		/// <param name="context">
		/// Current execution context of the sequence
		/// </param>
		[SynchronousExecutionAllowed()]
		private void Sequence_ActivateOfflinePort_Impl_8c31b04f(SequenceContext context)
		{
			if (context.ExecutionPosition < 0) throw new ExecutionNotStartedException();
			
			context.ExecutionState = SequenceContext.SequenceExecutionState.InProgress;
			switch (context.ExecutionPosition)
			{
				case 0:
					break;
			}
			if (context.ExecutionPosition > 0) throw new ExecutionFinishedException();
			
			context.ExecutionState = SequenceContext.SequenceExecutionState.SucessfullyFinished;
		}
		
		/// <summary>
		/// Proxy method for sequence execution.
		/// </summary>
		/// <param name="context">
		/// Current execution context of the sequence
		/// </param>
		[SynchronousExecutionAllowed()]
		[SequenceImplementationFound()]
		private void Sequence_ActivateOfflinePort_Proxy_8c31b04f(SequenceContext context)
		{
			// Gets the parameters which are already prepared by the CoRoutine implementation
			object[] inputParameters = context.SequenceParameters;
			
			// Invoke real implementation of sequence
			Sequence_ActivateOfflinePort_Impl_8c31b04f(context);
		}
		
		/// <summary>
		/// Start sequence for sequence execution.
		/// </summary>
		/// <param name="context">
		/// Current execution context of the sequence
		/// </param>
		[GeneratedCodeAttribute("CoDIA", "3.7.0.109")]
		protected override void Sequence_ActivateOfflinePort(SequenceContext context)
		{
			// Prepare sequence function with sequence demands and proxy method that handles input parameters and invokes real sequence implementation
			SequenceFunction sequenceFunction = new SequenceFunction(Sequence_ActivateOfflinePort_Proxy_8c31b04f);
			if (context == null) context = new SequenceContext();
			if (context.IsDisposed()) throw new ObjectDisposedException("SequenceContext", "Sequence execution is already finished and SequenceContext object is disposed. Re-create the SequenceContext object or set it to null to start sequence again.");
			context.ContextInformation.SequenceFunction = sequenceFunction;
			object[] parameters = new object[]{};
			
			// Executes the sequence which is packed into the CoRoutine mechanism. CoRoutine itself control execution and passes input parameters to the proxy method implementation.
			CoRoutine.ExecuteSequence(context, parameters);
		}
		#endregion
		#region sequence Sequence_DeactivateOfflinePort
		/// <summary>
		/// Sequence for execution model implementation
		/// </summary>
		/// <param name="context">
		/// Current execution context of the sequence
		/// </param>
		[SynchronousExecutionAllowed()]
		private void Sequence_DeactivateOfflinePort_Impl_1950d6b9(SequenceContext context)
		{
			if (context.ExecutionPosition < 0) throw new ExecutionNotStartedException();
			
			context.ExecutionState = SequenceContext.SequenceExecutionState.InProgress;
			switch (context.ExecutionPosition)
			{
				case 0:
					break;
			}
			if (context.ExecutionPosition > 0) throw new ExecutionFinishedException();
			
			context.ExecutionState = SequenceContext.SequenceExecutionState.SucessfullyFinished;
		}
		
		/// <summary>
		/// Proxy method for sequence execution.
		/// </summary>
		/// <param name="context">
		/// Current execution context of the sequence
		/// </param>
		[SynchronousExecutionAllowed()]
		[SequenceImplementationFound()]
		private void Sequence_DeactivateOfflinePort_Proxy_1950d6b9(SequenceContext context)
		{
			// Gets the parameters which are already prepared by the CoRoutine implementation
			object[] inputParameters = context.SequenceParameters;
			
			// Invoke real implementation of sequence
			Sequence_DeactivateOfflinePort_Impl_1950d6b9(context);
		}
		
		/// <summary>
		/// Start sequence for sequence execution.
		/// </summary>
		/// <param name="context">
		/// Current execution context of the sequence
		/// </param>
		[GeneratedCodeAttribute("CoDIA", "3.7.0.109")]
		protected override void Sequence_DeactivateOfflinePort(SequenceContext context)
		{
			// Prepare sequence function with sequence demands and proxy method that handles input parameters and invokes real sequence implementation
			SequenceFunction sequenceFunction = new SequenceFunction(Sequence_DeactivateOfflinePort_Proxy_1950d6b9);
			if (context == null) context = new SequenceContext();
			if (context.IsDisposed()) throw new ObjectDisposedException("SequenceContext", "Sequence execution is already finished and SequenceContext object is disposed. Re-create the SequenceContext object or set it to null to start sequence again.");
			context.ContextInformation.SequenceFunction = sequenceFunction;
			object[] parameters = new object[]{};
			
			// Executes the sequence which is packed into the CoRoutine mechanism. CoRoutine itself control execution and passes input parameters to the proxy method implementation.
			CoRoutine.ExecuteSequence(context, parameters);
		}
		#endregion
	}
	#endregion
}
