using System;
using System.Globalization;

namespace MELSALIO.WorkStation.Automation.Interface.V0.Entities
{
    /// <summary>
    /// The outcome of an operation: a status and a human readable message. Any status but Ok is a failure.
    /// </summary>
    [Serializable]
    public class Result
    {
        public Result(AutomationException exception)
        {
            Status = exception.Status;
            Message = exception.Message;
        }

        public Result(Result result)
        {
            Status = result.Status;
            Message = result.Message;
        }

        protected Result(ResultStatus status, string message)
        {
            Status = status;
            Message = message ?? string.Empty;
        }

        public ResultStatus Status { get; private set; }

        public string Message { get; private set; }

        public bool Failed => Status != ResultStatus.Ok;

        public static Result CreateOk()
        {
            return new Result(ResultStatus.Ok, string.Empty);
        }

        public static Result CreateError(ResultStatus status, string format, params object[] args)
        {
            return new Result(status, Format(format, args));
        }

        /// <summary>
        /// Throws an <see cref="AutomationException"/> carrying the status and message when the result failed.
        /// </summary>
        public void Throw()
        {
            if (Failed) throw new AutomationException(Status, Message);
        }

        public override string ToString()
        {
            return Status + ": " + Message;
        }

        protected static string Format(string format, object[] args)
        {
            // A message without arguments is taken as it is, so braces in exception texts stay.
            return args == null || args.Length == 0 ? format : string.Format(CultureInfo.InvariantCulture, format, args);
        }
    }

    /// <summary>
    /// A result that also carries the operation's return value.
    /// </summary>
    [Serializable]
    public class Result<T> : Result
    {
        private Result(ResultStatus status, string message, T returnValue) : base(status, message)
        {
            ReturnValue = returnValue;
        }

        public T ReturnValue { get; private set; }

        public static Result<T> CreateOk(T returnValue)
        {
            return new Result<T>(ResultStatus.Ok, string.Empty, returnValue);
        }

        public new static Result<T> CreateError(ResultStatus status, string format, params object[] args)
        {
            return new Result<T>(status, Format(format, args), default(T));
        }

        /// <summary>
        /// Returns the value, or throws an <see cref="AutomationException"/> when the result failed.
        /// </summary>
        public new T Throw()
        {
            base.Throw();
            return ReturnValue;
        }
    }
}
