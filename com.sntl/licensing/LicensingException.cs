using System;

namespace com.sntl.licensing
{
    /// <summary>
    /// Raised when the licensing runtime answers with a failure status; carries that status and the
    /// runtime's status message (or the wrapper's fallback message).
    /// </summary>
    public class LicensingException : Exception
    {
        private int statusCode;

        public LicensingException(int statusCode, String message) : base(message)
        {
            this.statusCode = statusCode;
        }

        public int getStatusCode()
        {
            return this.statusCode;
        }

        public String getMessage()
        {
            return this.Message;
        }
    }
}
