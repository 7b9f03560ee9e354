/*
 * Gives the plugin's REST modules a generic base that mounts each one under an "/api/" route and
 * registers Id rules on the inherited POST and PUT validators. Only when an audit service is
 * passed does it hook AfterLog onto the pipeline, which records each request after its response is
 * built. Derived modules use the paging helpers to run a query and map its records, AddExpression
 * to build filters step by step, and IsUserAdmin to check the caller's claims.
 */
using System;
using System.IO;
using System.Linq;
using System.Linq.Expressions;
using System.Threading;
using System.Threading.Tasks;
using LinqKit;
using Nancy;
using Nancy.Security;
using Pelrarix.Core.Datastore;
using Pelrarix.plugin.HelixServer.Exceptions;
using Pelrarix.plugin.HelixServer.Nancy.Extensions;
using Pelrarix.plugin.HelixServer.REST.Validation;
using Pelrarix.plugin.HelixServer.Services.Audits;
using Pelrarix.plugin.HelixServer.Services.Authentication;

namespace Pelrarix.plugin.HelixServer.Nancy.REST
{
    public abstract class PelrarixRestModule<TResource> : RestModule<TResource> where TResource : RestResource, new()
    {
        /// <summary>
        /// Set only when an audit service is given, which is the only case in which AfterLog is
        /// hooked, so AfterLog never reads it while it is null.
        /// </summary>
        private readonly IAuditService _auditService;

        protected string Resource { get; private set; }

        /// <summary>
        /// The parameterless form builds a throwaway TResource, which the new() constraint allows,
        /// only to read its ResourceName.
        /// </summary>
        protected PelrarixRestModule() : this(null, new TResource().ResourceName){ }
        protected PelrarixRestModule(string resource) : this(null, resource){ }
        protected PelrarixRestModule(IAuditService auditService) : this(auditService, new TResource().ResourceName){}

        /// <summary>
        /// Slashes are trimmed from both ends before the prefix is added, so "/cameras/" mounts at
        /// "/api/cameras", while Resource keeps the untrimmed value.
        /// </summary>
        protected PelrarixRestModule(IAuditService auditService, string resource) : base("/api/" + resource.Trim(new char[] { '/' }))
        {
            Resource = resource;

            PostValidator.RuleFor(r => r.Id).IsZero();
            PutValidator.RuleFor(r => r.Id).ValidId();


            if (auditService != null)
            {
                _auditService = auditService;
                After += AfterLog;
            }
        }

        /// <summary>
        /// Classifies the outcome, reads the body as the resource or else as a paging resource, and
        /// audits it with a "METHOD path" label; any failure while reading is swallowed.
        /// </summary>
        private Task AfterLog(NancyContext ctx, CancellationToken ct)
        {
            try
            {
                MethodResult methodResult = MethodResult.OK;

                // Any status of 400 or above counts as Fail; 403 is tested afterwards, so it ends
                // as NoAuth while 404 stays Fail.
                if (ctx.Response.StatusCode >= HttpStatusCode.BadRequest)
                {
                    methodResult = MethodResult.Fail;
                }

                if (ctx.Response.StatusCode == HttpStatusCode.Forbidden)
                {
                    methodResult = MethodResult.NoAuth;
                }

                //Try guess content to log
                TResource resource = ctx.Request.Body.FromJson<TResource>();

                if (resource != null)
                {
                    _auditService.AddEvent(ctx, resource, $"{ctx.Request.Method} {ctx.Request.Path}", methodResult);
                }
                else
                {
                    // Try to read PagingResource
                    PagingResource<TResource> pagingResource = ReadPagingResourceFromRequest();

                    _auditService.AddEvent(ctx, pagingResource, $"{ctx.Request.Method} {ctx.Request.Path}", methodResult);
                }


            }
            catch (Exception){} //Don't throw if cannot read content

            return Task.FromResult(false);
        }

        /// <summary>
        /// Runs the caller's query on the spec, copies the paging and sort fields unchanged, and
        /// passes only Records through mapper.
        /// </summary>
        protected async Task<PagingResource<TResource>> ApplyToPageAsync<TModel>(Func<PagingSpec<TModel>,Task<PagingSpec<TModel>>> function, PagingSpec<TModel> pagingSpec, Converter<TModel, TResource> mapper)
        {
            pagingSpec = await function(pagingSpec).ConfigureAwait(false);

            return new PagingResource<TResource>
            {
                Page = pagingSpec.Page,
                PageSize = pagingSpec.PageSize,
                SortDirection = pagingSpec.SortDirection,
                SortKey = pagingSpec.SortKey,
                TotalRecords = pagingSpec.TotalRecords,
                Records = pagingSpec.Records.ConvertAll(mapper)
            };
        }

        protected PagingResource<TResource> ApplyToPage<TModel>(Func<PagingSpec<TModel>, PagingSpec<TModel>> function, PagingSpec<TModel> pagingSpec, Converter<TModel, TResource> mapper)
        {
            pagingSpec = function(pagingSpec);

            return new PagingResource<TResource>
            {
                Page = pagingSpec.Page,
                PageSize = pagingSpec.PageSize,
                SortDirection = pagingSpec.SortDirection,
                SortKey = pagingSpec.SortKey,
                TotalRecords = pagingSpec.TotalRecords,
                Records = pagingSpec.Records.ConvertAll(mapper)
            };
        }

        /// <summary>
        /// A null side yields the other unchanged, so filters can be added in turn starting from
        /// null; otherwise LinqKit's Extend joins the two with oper, which defaults to And.
        /// </summary>
        protected Expression<Func<TModel, bool>> AddExpression<TModel>(Expression<Func<TModel, bool>> oldExpression, Expression<Func<TModel, bool>> newExpression, PredicateOperator oper = PredicateOperator.And)
        {
            if (oldExpression == null)
            {
                return newExpression;
            }

            if (newExpression == null)
            {
                return oldExpression;
            }
           
            return oldExpression.Extend(newExpression, oper);
        }

        /// <summary>
        /// A null identity throws BadRequestException, and an identity of another type fails the
        /// cast; the result is true only when Claims holds "Admin".
        /// </summary>
        protected virtual bool IsUserAdmin(IUserIdentity helix6user)
        {
            Helix6User user = (Helix6User)helix6user;

            if (user == null)
            {
                throw new BadRequestException(null);
            }

            if (user.Claims.Contains("Admin"))
            {
                return true;
            }

            return false;
        }
    }
}
