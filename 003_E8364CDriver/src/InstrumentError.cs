/*
 * Lists failure kinds: session timeout, unknown error, unsupported function.
 */
namespace E8364C_Driver {
    public enum InstrumentError {
        SessionTimedOut,
        UnknownError,
        UnsupportedFunction
    }
}
