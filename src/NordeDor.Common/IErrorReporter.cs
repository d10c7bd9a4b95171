namespace NordeDor.Common
{
    /// <summary>
    /// Interface for reporting application errors to the user and capturing any event arguemtns
    /// for potentially helping out in debugging the error
    /// </summary>
    public interface IErrorReporter
    {
        /// <summary>
        /// Type implementing this interface should be given the text of the exception being reported
        /// to them in this call.
        /// </summary>
        void Report(string errorText);
    }
}
