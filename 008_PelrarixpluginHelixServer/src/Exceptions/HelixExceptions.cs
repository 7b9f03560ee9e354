using System;

namespace Pelrarix.plugin.HelixServer.Exceptions
{
    /// <summary>The request cannot be served as it stands.</summary>
    public class BadRequestException : Exception
    {
        public BadRequestException(string message = null)
            : base(message ?? "Bad request")
        {
        }
    }

    public class BadImageUploadException : BadRequestException
    {
        public BadImageUploadException(string message)
            : base(message)
        {
        }
    }

    public class SmtpNotConfiguredException : Exception
    {
        public SmtpNotConfiguredException()
            : base("SMTP is not configured")
        {
        }
    }

    /// <summary>An operation on a model that its rules forbid.</summary>
    public abstract class ModelNotAllowedException : Exception
    {
        protected ModelNotAllowedException(Type modelType, string operation, string message)
            : base(string.Format("{0} {1} not allowed: {2}", modelType.Name, operation, message))
        {
            ModelType = modelType;
        }

        public Type ModelType { get; private set; }
    }

    public class ModelGetAllNotAllowedException : ModelNotAllowedException
    {
        public ModelGetAllNotAllowedException(Type modelType, string message)
            : base(modelType, "listing", message)
        {
        }
    }

    public class ModelCreateNotAllowedException : ModelNotAllowedException
    {
        public ModelCreateNotAllowedException(Type modelType, string message)
            : base(modelType, "creation", message)
        {
        }
    }

    public class ModelUpdateNotAllowedException : ModelNotAllowedException
    {
        public ModelUpdateNotAllowedException(Type modelType, int id, string message)
            : base(modelType, "update of " + id, message)
        {
        }
    }

    public class ModelDeleteNotAllowedException : ModelNotAllowedException
    {
        public ModelDeleteNotAllowedException(Type modelType, int id, string message)
            : base(modelType, "deletion of " + id, message)
        {
        }
    }
}
