using System;
using System.IO;
using System.Linq;
using FluentValidation;
using Nancy;
using Nancy.Bootstrapper;
using Newtonsoft.Json;
using NLog;
using Pelrarix.Core.Datastore;
using Pelrarix.plugin.HelixServer.Exceptions;

namespace Pelrarix.plugin.HelixServer.Nancy.Extensions.Pipelines
{
    /// <summary>
    /// Answers a failed request with the HTTP code of its error: 400 for a validation error (its failures), a bad
    /// request, a bad argument or body, SMTP not configured; 404 for a model not found; 403 for an operation that a
    /// model forbids; 500 else (logged).
    /// </summary>
    public class ExceptionPipeline : IRegisterNancyPipeline
    {
        private readonly Logger _logger;

        public ExceptionPipeline(Logger logger)
        {
            _logger = logger;
        }

        public void Register(IPipelines pipelines)
        {
            pipelines.OnError.AddItemToEndOfPipeline((context, exception) => HandleException(exception));
        }

        private Response HandleException(Exception exception)
        {
            while ((exception is AggregateException || exception is RequestExecutionException) && exception.InnerException != null)
            {
                exception = exception.InnerException;
            }

            var validation = exception as ValidationException;
            if (validation != null)
            {
                var failures = validation.Errors.Select(e => new { e.PropertyName, e.ErrorMessage }).ToList().AsResponse();
                failures.StatusCode = HttpStatusCode.BadRequest;
                return failures;
            }

            var status = HttpStatusCode.InternalServerError;
            if (exception is BadRequestException || exception is ArgumentException || exception is JsonException
                || exception is FormatException || exception is InvalidDataException || exception is SmtpNotConfiguredException)
            {
                status = HttpStatusCode.BadRequest;
            }
            else if (exception is ModelNotFoundException)
            {
                status = HttpStatusCode.NotFound;
            }
            else if (exception is ModelNotAllowedException)
            {
                status = HttpStatusCode.Forbidden;
            }
            else
            {
                _logger.Error(exception, "Request failed");
            }

            var response = new { exception.Message }.AsResponse();
            response.StatusCode = status;
            return response;
        }
    }
}
