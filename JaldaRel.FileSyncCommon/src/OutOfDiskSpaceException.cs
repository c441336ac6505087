using System;

namespace JaldaRel.FileSyncCommon
{
    /// <summary>
    /// Thrown when a file cannot be copied because the destination disk is full.
    /// </summary>
    public class OutOfDiskSpaceException : Exception
    {
        public OutOfDiskSpaceException(string message, Exception innerException)
            : base(message, innerException)
        {
        }
    }
}
