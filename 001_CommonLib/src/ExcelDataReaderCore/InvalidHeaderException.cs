/*
 * Declares an exception for invalid headers, with the usual empty, message, and
 * message-plus-inner-exception constructors.
 */
using System;

namespace CommonLib.ExcelDataReaderCore
{
    /// <summary>
    /// Represents an exception in ExcelDataReader.
    /// </summary>
    public class InvalidHeaderException : Exception
    {
        public InvalidHeaderException() { }
        public InvalidHeaderException(string message) : base(message) { }
        /// <summary>
        /// Keeps the underlying cause reachable through InnerException.
        /// </summary>
        public InvalidHeaderException(string message, Exception innerException) : base(message, innerException) { }
    }
}
