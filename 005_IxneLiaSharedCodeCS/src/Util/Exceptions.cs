/*
 * Defines the library's exception types. LoggedException extends ApplicationException and roots
 * three branches: SecurityException, ServiceException and DataException. Each branch has
 * subclasses for specific failures, so catching a branch, or LoggedException itself, also takes
 * their subclasses. GeneralException, TransAccountListUnavailableException, GeneralWarning,
 * FatalException and ScoreCardException extend ApplicationException directly and are not caught
 * that way. The constructors only forward to their base, except those that fix a default message
 * and the RequestCancelledException constructor that also records a flag.
 */
using System;

namespace IxneLia.SharedCodeCS.Util
{
    #region Superclasses
    /// <summary>
    /// Summary description for LoggedException.
    /// </summary>
    public class LoggedException : System.ApplicationException
    {
        /// <summary>
        /// The parameterless form leaves Message to the default that ApplicationException provides.
        /// </summary>
        public LoggedException()
        {
        }

        public LoggedException(string message) : base(message)
        {
        }

        /// <summary>
        /// The inner exception becomes InnerException, so the original cause and its stack trace
        /// travel with the new exception.
        /// </summary>
        public LoggedException(string message, Exception innerException) : base(message,innerException)
        {
        }
    }

    /// <summary>
    /// Summary description for SecurityException.
    /// </summary>
    public class SecurityException : LoggedException
    {
        /// <summary>
        /// Inside this namespace, the unqualified name SecurityException resolves to this class
        /// rather than System.Security.SecurityException, because the enclosing namespace wins over
        /// the using directive.
        /// </summary>
        public SecurityException()
        {
        }

        public SecurityException(string message) : base(message)
        {
        }

        public SecurityException(string message, Exception innerException) : base(message,innerException)
        {
        }
    }

    /// <summary>
    /// Summary description for ServiceException.
    /// </summary>
    public class ServiceException : LoggedException
    {
        /// <summary>
        /// This branch groups the request failures declared below: cancelled, no server online,
        /// server timeout, unauthenticated and server disabled.
        /// </summary>
        public ServiceException()
        {
        }

        public ServiceException(string message) : base(message)
        {
        }

        public ServiceException(string message, Exception innerException) : base(message,innerException)
        {
        }
    }
    #endregion

    #region Exceptions
    /// <summary>
    /// Summary description for ChildRecordExistsException.
    /// </summary>
    public class ChildRecordExistsException : DataException
    {
        /// <summary>
        /// Extends DataException, which is declared further down; declaration order does not matter
        /// in C#. It has no constructor that takes an inner exception.
        /// </summary>
        public ChildRecordExistsException()
        {
        }

        public ChildRecordExistsException(string message) : base(message)
        {
        }
    }

    /// <summary>
    /// Summary description for RequestCancelledException.
    /// </summary>
    public class RequestCancelledException : ServiceException
    {
        /// <summary>
        /// Stays false unless the (message, requestHitServer) constructor sets it; the other two
        /// constructors never touch it.
        /// </summary>
        public bool RequestHitServer = false;

        public RequestCancelledException() {}

        public RequestCancelledException(string message, Exception innerException) : 
            base(message,innerException) {}

        /// <summary>
        /// Passes null as the inner exception, so InnerException is null for this form.
        /// </summary>
        public RequestCancelledException(string message, bool requestHitServer) : base(message, null) {
            RequestHitServer = requestHitServer;
        }
    }

    /// <summary>
    /// Summary description for NoTransServerOnlineException.
    /// </summary>
    public class NoTransServerOnlineException : ServiceException
    {
        /// <summary>
        /// There is no message-only constructor, so a throw site that wants a message must also
        /// pass an inner exception, which may be null. The same holds for ServerTimeoutException,
        /// UnauthenticatedException and ServerDisabledException.
        /// </summary>
        public NoTransServerOnlineException()
        {
        }

        public NoTransServerOnlineException(string message, Exception innerException) : 
            base(message,innerException)
        {
        }
    }

    /// <summary>
    /// Summary description for ServerTimeoutException.
    /// </summary>
    public class ServerTimeoutException : ServiceException
    {
        public ServerTimeoutException()
        {
        }

        public ServerTimeoutException(string message, Exception innerException) : 
            base(message,innerException)
        {
        }
    }

    /// <summary>
    /// Summary description for UnauthenticatedException.
    /// </summary>
    public class UnauthenticatedException : ServiceException
    {
        public UnauthenticatedException()
        {
        }

        public UnauthenticatedException(string message, Exception innerException) : 
            base(message,innerException)
        {
        }
    }

    /// <summary>
    /// Summary description for ServerDisabledException
    /// </summary>
    public class ServerDisabledException : ServiceException
    {
        public ServerDisabledException() {}

        public ServerDisabledException(string message, Exception innerException) :
            base(message, innerException) {}
    }

    /// <summary>
    /// Summary description for InvalidPermissionsException.
    /// </summary>
    public class InvalidPermissionsException : SecurityException
    {
        /// <summary>
        /// Because this sits under SecurityException, catching either SecurityException or
        /// LoggedException also takes it.
        /// </summary>
        public InvalidPermissionsException()
        {
        }

        public InvalidPermissionsException(string message) : base(message)
        {
        }

        public InvalidPermissionsException(string message, Exception innerException) : base(message,innerException)
        {
        }
    }

    
    /// <summary>
    /// Summary description for NotEnoughInformationException.
    /// </summary>
    public class NotEnoughInformationException : DataException
    {
        /// <summary>
        /// This is the only constructor, so every throw site must pass both a message and an inner
        /// exception, which may be null.
        /// </summary>
        public NotEnoughInformationException(string message, Exception innerException) : base(message,innerException)
        {
        }
    }

    
    /// <summary>
    /// Summary description for GeneralException.
    /// </summary>
    public class GeneralException : ApplicationException
    {
        /// <summary>
        /// Derives from ApplicationException, not LoggedException, so a catch on LoggedException or
        /// any of its branches lets it through.
        /// </summary>
        public GeneralException(string message, Exception innerException) : base(message,innerException)
        {
        }

        public GeneralException(string message) : base(message)
        {
        }
    }

    /// <summary>
    /// Summary description for DataException.
    /// </summary>
    public class DataException : LoggedException
    {
        /// <summary>
        /// This is the root of the data branch. ChildRecordExistsException,
        /// NotEnoughInformationException, IdAlreadyExistsException, IdDoesNotExistException and
        /// MultipleIdsExistException all derive from it.
        /// </summary>
        public DataException()
        {
        }

        public DataException(string message) : base(message)
        {
        }

        public DataException(string message, Exception innerException) : base(message,innerException)
        {
        }
    }
    
    /// <summary>
    /// Summary description for IdAlreadyExistsException.
    /// </summary>
    public class IdAlreadyExistsException : DataException
    {
        /// <summary>
        /// The parameterless form supplies a fixed message; the string overload replaces it.
        /// IdDoesNotExistException and MultipleIdsExistException follow the same pattern.
        /// </summary>
        public IdAlreadyExistsException() : base("The ID specified already exists.") {}
        
        public IdAlreadyExistsException(string message) : base(message) {}
    }

    /// <summary>
    /// Summary description for IdDoesNotExistException.
    /// </summary>
    public class IdDoesNotExistException : DataException
    {
        public IdDoesNotExistException() : base("The ID specified does not exist.") {}
        
        public IdDoesNotExistException(string message) : base(message) {}
    }

    /// <summary>
    /// Summary description for MultipleIdsExistException.
    /// </summary>
    public class MultipleIdsExistException : DataException
    {
        public MultipleIdsExistException() : base("Duplicate records were found.") {}
        
        public MultipleIdsExistException(string message) : base(message) {}

        public MultipleIdsExistException(string message, Exception innerException) : base(message,innerException) {}
    }
    #endregion

    #region Exceptions.NotCurrentlyUsed
    /// <summary>
    /// Summary description for TransAccountListUnavailableException.
    /// </summary>
    public class TransAccountListUnavailableException : ApplicationException
    {
        /// <summary>
        /// Only a parameterless constructor exists, so the message is always this fixed text and
        /// there is never an inner exception.
        /// </summary>
        public TransAccountListUnavailableException() : base("Unable to retrive Transcription Account List.") {}
    } 

    #endregion

    #region Old Exceptions SHOULD NOT BE USED
    /// <summary>
    /// Summary description for GeneralWarning.
    /// </summary>
    public class GeneralWarning : ApplicationException
    {
        /// <summary>
        /// Like FatalException and ScoreCardException below, this extends ApplicationException
        /// directly and is outside the LoggedException hierarchy.
        /// </summary>
        public GeneralWarning(string message, Exception innerException) : base(message,innerException)
        {
        }
    }

    /// <summary>
    /// Summary description for FatalException.
    /// </summary>
    public class FatalException : ApplicationException
    {
        public FatalException(string message, Exception innerException) : base(message,innerException)
        {
        }

        public FatalException(string message) : base(message)
        {
        }
    }

    /// <summary>
    /// Summary description for ScoreCardException.
    /// </summary>
    public class ScoreCardException : ApplicationException
    {
        public ScoreCardException(string message, Exception innerException) : base(message,innerException)
        {
        }

        public ScoreCardException(string message) : base(message)
        {
        }
    }
    #endregion
}
