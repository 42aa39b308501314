using System;
using System.CodeDom.Compiler;
using CoDIA.Frameworks.DeviceApplicationModules.DeviceApplicationModuleBuilder.Interfaces.Attributes;
using CoDIA.Infrastructure.AsynchronousExecution;
using CoDIA.Infrastructure.AsynchronousExecution.Implementation;
using CoDIA.Extension.Frameworks.DeviceApplicationModules.BaseModules;
using CoDIA.Services.Application.DataAccess.DataAccessService;
using CoDIA.Services.Application.DataAccess.DataSynchronizationService;
using CoDIA.Services.Application.Communication.TransactionManagementService;
using CoDIA.Extension.Services.Application.Communication.ParameterBlockDataTransferService;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	#region Extended device communication port on this level
	/// <summary>
	/// ExtendedCommunicationPort allows communication to/from device
	/// </summary>
	[PortDefinitionAttribute("ExtendedCommunicationPort")]
	[ProvidedServiceAttribute(typeof(global::CoDIA.Services.Application.DataAccess.DataAccessService.IDataAccessServer), typeof(global::CoDIA.Services.Application.DataAccess.DataAccessService.IDataAccessClient))]
	[ProvidedServiceAttribute(typeof(global::CoDIA.Services.Application.Communication.TransactionManagementService.ITransactionManagementServer), typeof(global::CoDIA.Services.Application.Communication.TransactionManagementService.ITransactionManagementClient))]
	[ProvidedServiceAttribute(typeof(global::CoDIA.Extension.Services.Application.Communication.ParameterBlockDataTransferService.IParameterBlockDataTransferServer), typeof(global::CoDIA.Extension.Services.Application.Communication.ParameterBlockDataTransferService.IParameterBlockDataTransferClient))]
	[RequiredServiceAttribute("DataSync", typeof(global::CoDIA.Services.Application.DataAccess.DataSynchronizationService.IDataSynchronizationServer))]
	[RequiredServiceAttribute("ExtendedCommunication", typeof(global::CoDIA.Services.Application.Communication.TransactionManagementService.ITransactionManagementServer))]
	public class ExtendedCommunicationPort : global::CoDIA.Extension.Frameworks.DeviceApplicationModules.BaseModules.ExtendedCommunicationPortBase
	{
		/// <summary>
		/// Constructor.
		/// </summary>
		[GeneratedCodeAttribute("CoDIA", "3.7.0.109")]
		public ExtendedCommunicationPort() 
			: base(true)
		{
		}

		[GeneratedCodeAttribute("CoDIA", "3.7.0.109")]
		protected override void Initialize()
		{
		}

		#region sequence Sequence_ActivateOnlinePort
		/// <summary>
		/// Sequence for execution model implementation
		/// </summary>
		/// <param name="context">
		/// Current execution context of the sequence
		/// </param>
		[SynchronousExecutionAllowed()]
		private void Sequence_ActivateOnlinePort_Impl_84f75f54(SequenceContext context)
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
		private void Sequence_ActivateOnlinePort_Proxy_84f75f54(SequenceContext context)
		{
			// Gets the parameters which are already prepared by the CoRoutine implementation
			object[] inputParameters = context.SequenceParameters;
			
			// Invoke real implementation of sequence
			Sequence_ActivateOnlinePort_Impl_84f75f54(context);
		}
		
		/// <summary>
		/// Start sequence for sequence execution.
		/// </summary>
		/// <param name="context">
		/// Current execution context of the sequence
		/// </param>
		[GeneratedCodeAttribute("CoDIA", "3.7.0.109")]
		protected override void Sequence_ActivateOnlinePort(SequenceContext context)
		{
			// Prepare sequence function with sequence demands and proxy method that handles input parameters and invokes real sequence implementation
			SequenceFunction sequenceFunction = new SequenceFunction(Sequence_ActivateOnlinePort_Proxy_84f75f54);
			if (context == null) context = new SequenceContext();
			if (context.IsDisposed()) throw new ObjectDisposedException("SequenceContext", "Sequence execution is already finished and SequenceContext object is disposed. Re-create the SequenceContext object or set it to null to start sequence again.");
			context.ContextInformation.SequenceFunction = sequenceFunction;
			object[] parameters = new object[]{};
			
			// Executes the sequence which is packed into the CoRoutine mechanism. CoRoutine itself control execution and passes input parameters to the proxy method implementation.
			CoRoutine.ExecuteSequence(context, parameters);
		}
		#endregion
		#region sequence Sequence_DeactivateOnlinePort
		/// <summary>
		/// Sequence for execution model implementation
		/// </summary>
		/// <param name="context">
		/// Current execution context of the sequence
		/// </param>
		[SynchronousExecutionAllowed()]
		private void Sequence_DeactivateOnlinePort_Impl_b32ec1f8(SequenceContext context)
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
		private void Sequence_DeactivateOnlinePort_Proxy_b32ec1f8(SequenceContext context)
		{
			// Gets the parameters which are already prepared by the CoRoutine implementation
			object[] inputParameters = context.SequenceParameters;
			
			// Invoke real implementation of sequence
			Sequence_DeactivateOnlinePort_Impl_b32ec1f8(context);
		}
		
		/// <summary>
		/// Start sequence for sequence execution.
		/// </summary>
		/// <param name="context">
		/// Current execution context of the sequence
		/// </param>
		[GeneratedCodeAttribute("CoDIA", "3.7.0.109")]
		protected override void Sequence_DeactivateOnlinePort(SequenceContext context)
		{
			// Prepare sequence function with sequence demands and proxy method that handles input parameters and invokes real sequence implementation
			SequenceFunction sequenceFunction = new SequenceFunction(Sequence_DeactivateOnlinePort_Proxy_b32ec1f8);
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
