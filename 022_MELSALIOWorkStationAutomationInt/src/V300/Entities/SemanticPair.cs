namespace MELSALIO.WorkStation.Automation.Interface.V300.Entities
{
    /// <summary>
    /// Represents a token of a semantic pair, i.e. a predicate and an object. This pair is associated with an ordered subject.
    /// It is defined as a struct to reduce modification risks of the associated collections.
    /// </summary>
    [System.Serializable]
    public struct SemanticPair
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="SemanticPair"/> struct.
        /// </summary>
        /// <param name="predicate">The predicate.</param>
        /// <param name="object">The object.</param>
        public SemanticPair(string predicate, string @object)
        {
            Predicate = predicate;
            Object = @object;
        }

        /// <summary>
        /// The predicate.
        /// </summary>
        public string Predicate { get; }

        /// <summary>
        /// The object.
        /// </summary>
        public string Object { get; }

        /// <summary>
        /// Returns the hash code to simplify search an using this struct in hash sets.
        /// </summary>
        /// <returns>The hash code of this entity.</returns>
        public override int GetHashCode()
        {
            return ((base.GetHashCode() * 397) ^ Predicate?.GetHashCode() ?? 0) * 397 ^ Object?.GetHashCode() ?? 0;
        }

        /// <summary>
        /// Overridden to simplify usage of this struct in collections.
        /// </summary>
        /// <param name="obj">The other object.</param>
        /// <returns>True if both entities are equal.</returns>
        public override bool Equals(object obj)
        {
            return obj is SemanticPair other && Predicate == other.Predicate && Object == other.Object;
        }

        /// <summary>
        /// Converts this struct to a string for debugging purposes.
        /// </summary>
        public override string ToString()
        {
            return "'" + Predicate + "', '" + Object + "'";
        }
    }
}
