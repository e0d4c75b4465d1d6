using System;

namespace MELSALIO.WorkStation.Automation.Interface.V0.Entities
{
    /// <summary>
    /// Thrown by <see cref="Result.Throw"/>: a failed result as an exception.
    /// </summary>
    [Serializable]
    public class AutomationException : Exception
    {
        public AutomationException(ResultStatus status, string message) : base(message)
        {
            Status = status;
        }

        public ResultStatus Status { get; }
    }
}
