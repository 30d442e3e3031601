using System;

namespace TELDAREL
{
    /// <summary>
    /// The network services' error codes.
    /// </summary>
    public enum enuNSError
    {
        OND_USER_OR_PASS_NOT_FOUND = 1,
        OND_ACCOUNT_INVALID = 2,
        OND_USER_OR_PASS_INVALID = 3,
        OND_NO_ACCOUNTS_ALLOWED = 4,
    }

    /// <summary>
    /// An error of the network services, with its code.
    /// </summary>
    public class CNSException : Exception
    {
        public enuNSError Error { get; private set; }

        public CNSException(enuNSError error, string message)
            : base(message)
        {
            Error = error;
        }

        /// <summary>
        /// True when the exception, or one it wraps, is a network services error; error gets its
        /// code.
        /// </summary>
        public static bool IsNSError(Exception exception, ref enuNSError error)
        {
            for (Exception ex = exception; ex != null; ex = ex.InnerException)
            {
                CNSException nsException = ex as CNSException;
                if (nsException != null)
                {
                    error = nsException.Error;
                    return true;
                }
            }

            return false;
        }
    }
}
