namespace MELSALIO.WorkStation.Automation.Interface.V300
{
    using SP = Entities;
    using V0 = V0.Entities;
    using System;
    using System.Collections.Generic;
    using System.ServiceModel;

    /// <summary>
    /// Semantic annotation service.
    /// </summary>
    [ServiceContract()]
    [V0::Enumerations(Relaxed = true)]
    public interface ISemantic
    {
        /// <summary>
        /// Assign the specified semantics to a target object.
        /// </summary>
        /// <param name="objectPath">Target object.</param>
        /// <param name="semanticPairs">Sematic to be attached to the object.</param>
        /// <returns>Error or success code.</returns>
        [OperationContract]
        V0::Result AddObjectSemantics(V0::ObjectPath objectPath, IList<SP::SemanticPair> semanticPairs);

        /// <summary>
        /// Gets the semantic attached to a target object.
        /// </summary>
        /// <param name="objectPath">Target object.</param>
        /// <returns>List of attached sematic.</returns>
        [OperationContract]
        V0::Result<IList<SP::SemanticPair>> GetObjectSemantics(V0::ObjectPath objectPath);

        /// <summary>
        /// Removes the specified semantics for an object.
        /// </summary>
        /// <param name="objectPath">Target object.</param>
        /// <param name="semanticPairs">Sematic to be removed from the object.</param>
        /// <returns>Error or success code.</returns>
        [OperationContract]
        V0::Result RemoveObjectSemantics(V0::ObjectPath objectPath, IList<SP::SemanticPair> semanticPairs);

        /// <summary>
        /// Queries semantics. Any or all parameters allowed to be empty.
        /// </summary>
        /// <param name="serverObjectPath">Server object path to query in (optional).</param>
        /// <param name="predicate">Predicate to use as filter (optional).</param>
        /// <param name="object">Object to use as filter (optional).</param>
        /// <returns>Triplets found.</returns>
        [OperationContract]
        V0::Result<IList<SP::SemanticTriplet>> QuerySemantics(V0::ObjectPath serverObjectPath, String predicate, String @object);
    }
}
