namespace MELSALIO.WorkStation.Automation.Interface.V300.Entities
{
    /// <summary>
    /// Conflict resolution method for imports.
    /// </summary>
    public enum ResolutionMethod
    {
        /// <summary>
        /// Import defaults, no extra information is required for importing XML.
        /// </summary>
        None = 0,

        /// <summary>
        /// Import will rename multiple variables, if it occures during
        /// the importation of XML.
        /// </summary>
        Rename = 1,

        /// <summary>
        /// Import will merge multiple variables, if it occures during
        /// the importation of XML.
        /// </summary>
        Merge = 2,
    }
}
