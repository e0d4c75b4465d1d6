/*
 * A contract behavior attribute applied when WCF builds a client or a service from the contract.
 * Each operation that uses the data contract serializer gets a fresh CustomDataContractSurrogate,
 * which is told which side it runs on and carries the Relaxed flag.
 */
using System;
using System.ServiceModel.Channels;
using System.ServiceModel.Description;
using System.ServiceModel.Dispatcher;
using MELSALIO.WorkStation.Automation.Interface.Internal;

namespace MELSALIO.WorkStation.Automation.Interface.V0.Entities
{
    /// <summary>
    /// Put on a service contract: with <see cref="Relaxed"/> its operations carry enumerations as numbers
    /// (<see cref="CustomDataContractSurrogate"/>), on the client side and on the service side.
    /// </summary>
    [AttributeUsage(AttributeTargets.Interface | AttributeTargets.Class)]
    public sealed class EnumerationsAttribute : Attribute, IContractBehavior
    {
        /// <summary>
        /// False unless set on the attribute. It is read in Attach, so it only counts if set before
        /// the behavior is applied.
        /// </summary>
        public bool Relaxed { get; set; }

        public void ApplyClientBehavior(ContractDescription contractDescription, ServiceEndpoint endpoint, ClientRuntime clientRuntime)
        {
            Attach(contractDescription, true);
        }

        public void ApplyDispatchBehavior(ContractDescription contractDescription, ServiceEndpoint endpoint, DispatchRuntime dispatchRuntime)
        {
            Attach(contractDescription, false);
        }

        /// <summary>
        /// The behavior needs no binding parameters and no validation, so this hook and Validate
        /// stay empty.
        /// </summary>
        public void AddBindingParameters(ContractDescription contractDescription, ServiceEndpoint endpoint, BindingParameterCollection bindingParameters)
        {
        }

        public void Validate(ContractDescription contractDescription, ServiceEndpoint endpoint)
        {
        }

        private void Attach(ContractDescription contractDescription, bool clientSide)
        {
            foreach (var operation in contractDescription.Operations)
            {
                var serializer = operation.Behaviors.Find<DataContractSerializerOperationBehavior>();
                // Operations without a DataContractSerializerOperationBehavior, for instance ones
                // switched to another serializer, keep their settings.
                if (serializer != null)
                {
                    serializer.DataContractSurrogate = new CustomDataContractSurrogate(clientSide) { MakeEnumerationsRelaxed = Relaxed };
                }
            }
        }
    }
}
