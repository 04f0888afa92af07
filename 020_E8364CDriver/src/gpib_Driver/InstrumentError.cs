namespace gpib_Driver
{
    /// <summary>
    /// Enum has no explicit values, so reordering members changes their numbers.
    /// </summary>
    public enum InstrumentError
    {
        /// <summary>
        /// Session timed out while waiting for the response.
        /// </summary>
        SessionTimedOut,
        UnknownError,
        /// <summary>
        /// This operation is not supported by this model.
        /// </summary>
        UnsupportedFunction
    }
}
