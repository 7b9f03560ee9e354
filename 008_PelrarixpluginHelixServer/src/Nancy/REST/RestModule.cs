using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using FluentValidation;
using Nancy;
using Nancy.Responses;
using Nancy.Security;
using Pelrarix.Core.Datastore;
using Pelrarix.plugin.HelixServer.Exceptions;
using Pelrarix.plugin.HelixServer.Nancy.Extensions;

namespace Pelrarix.plugin.HelixServer.Nancy.REST
{
    /// <summary>
    /// The base of the REST modules: each handler that a module sets serves its route (GET base, GET base?page=…,
    /// GET base/{id}, POST base, PUT base[/{id}], DELETE base/{id}, GET base/export), once the caller holds one of
    /// the claims of its verb (Admin holds them all); posted and put resources pass the validators first.
    /// </summary>
    public abstract class RestModule<TResource> : NancyModule where TResource : RestResource, new()
    {
        private const string ID_ROUTE = "/(?<id>[\\d]{1,10})";

        private readonly HashSet<string> _routes = new HashSet<string>();
        private Func<List<TResource>> _getResourceAll;
        private Func<Task<List<TResource>>> _getResourceAllAsync;
        private Func<PagingResource<TResource>, Task<PagingResource<TResource>>> _getResourcePagedAsync;
        private Func<int, TResource> _getResourceById;
        private Func<int, Task<TResource>> _getResourceByIdAsync;
        private Func<TResource, Task<int>> _createResourceAsync;
        private Func<TResource, Task> _updateResourceAsync;
        private Func<int, Task> _deleteResourceAsync;
        private Func<string> _getExport;

        protected RestModule(string modulePath)
            : base(modulePath)
        {
        }

        protected Func<List<TResource>> GetResourceAll
        {
            get { return _getResourceAll; }
            set { _getResourceAll = value; Route("GET", "/", x => GetListAsync()); }
        }

        protected Func<Task<List<TResource>>> GetResourceAllAsync
        {
            get { return _getResourceAllAsync; }
            set { _getResourceAllAsync = value; Route("GET", "/", x => GetListAsync()); }
        }

        protected Func<PagingResource<TResource>, Task<PagingResource<TResource>>> GetResourcePagedAsync
        {
            get { return _getResourcePagedAsync; }
            set { _getResourcePagedAsync = value; Route("GET", "/", x => GetListAsync()); }
        }

        protected Func<int, TResource> GetResourceById
        {
            get { return _getResourceById; }
            set { _getResourceById = value; Route("GET", ID_ROUTE, x => GetOneAsync((int)x.id)); }
        }

        protected Func<int, Task<TResource>> GetResourceByIdAsync
        {
            get { return _getResourceByIdAsync; }
            set { _getResourceByIdAsync = value; Route("GET", ID_ROUTE, x => GetOneAsync((int)x.id)); }
        }

        protected Func<TResource, Task<int>> CreateResourceAsync
        {
            get { return _createResourceAsync; }
            set { _createResourceAsync = value; Route("POST", "/", x => CreateAsync()); }
        }

        protected Func<TResource, Task> UpdateResourceAsync
        {
            get { return _updateResourceAsync; }
            set
            {
                _updateResourceAsync = value;
                Route("PUT", "/", x => UpdateAsync());
                Route("PUT", ID_ROUTE, x => UpdateAsync());
            }
        }

        protected Func<int, Task> DeleteResourceAsync
        {
            get { return _deleteResourceAsync; }
            set { _deleteResourceAsync = value; Route("DELETE", ID_ROUTE, x => DeleteAsync((int)x.id)); }
        }

        /// <summary>The file that a CSV export of the resources is written to.</summary>
        protected Func<string> GetExport
        {
            get { return _getExport; }
            set { _getExport = value; Route("GET", "/export", x => ExportAsync()); }
        }

        protected List<string> GetClaim { get; } = new List<string> { "Admin" };
        protected List<string> CreateClaim { get; } = new List<string> { "Admin" };
        protected List<string> UpdateClaim { get; } = new List<string> { "Admin" };
        protected List<string> DeleteClaim { get; } = new List<string> { "Admin" };

        protected AbstractValidator<TResource> SharedValidator { get; } = new ResourceValidator<TResource>();
        protected AbstractValidator<TResource> PostValidator { get; } = new ResourceValidator<TResource>();
        protected AbstractValidator<TResource> PutValidator { get; } = new ResourceValidator<TResource>();

        /// <summary>Page (from 1), page size, sort key and direction (asc/desc) and the JSON filter lists of the query.</summary>
        protected PagingResource<TResource> ReadPagingResourceFromRequest()
        {
            var query = Request.Query;
            string sortDir = query.sortDir.Default("");
            return new PagingResource<TResource>
            {
                Page = query.page.TryParse(1),
                PageSize = query.pageSize.TryParse(10),
                SortKey = query.sortKey.Default(""),
                SortDirection = sortDir.StartsWith("desc", StringComparison.OrdinalIgnoreCase) ? SortDirection.Descending
                    : sortDir.StartsWith("asc", StringComparison.OrdinalIgnoreCase) ? SortDirection.Ascending : SortDirection.Default,
                FilterKey = query.filterKey.Default<string>(null),
                FilterValue = query.filterValue.Default<string>(null)
            };
        }

        /// <summary>The resource of the JSON body, checked by the shared validator and the one of its verb.</summary>
        protected TResource ReadResourceFromRequest(bool skipValidate = false)
        {
            var resource = Request.Body.FromJson<TResource>();
            if (resource == null)
            {
                throw new BadRequestException("Request body can't be empty");
            }
            if (!skipValidate)
            {
                var verbValidator = Request.Method.Equals("POST", StringComparison.OrdinalIgnoreCase) ? PostValidator : PutValidator;
                var errors = SharedValidator.Validate(resource).Errors.Concat(verbValidator.Validate(resource).Errors).ToList();
                if (errors.Any())
                {
                    throw new ValidationException(errors);
                }
            }
            return resource;
        }

        protected void ValidateId(int id)
        {
            if (id <= 0)
            {
                throw new BadRequestException(id + " is not a valid ID");
            }
        }

        private void Route(string method, string path, Func<dynamic, Task<Response>> handler)
        {
            if (_routes.Add(method + path))
            {
                new RouteBuilder(method, this)[path, true] = async (x, ct) => await handler(x).ConfigureAwait(false);
            }
        }

        private async Task<Response> GetListAsync()
        {
            this.RequiresAnyClaim(GetClaim);
            if (GetResourcePagedAsync != null && (Request.Query.page.HasValue || (GetResourceAll == null && GetResourceAllAsync == null)))
            {
                return (await GetResourcePagedAsync(ReadPagingResourceFromRequest()).ConfigureAwait(false)).AsResponse();
            }
            return (await GetAllAsync().ConfigureAwait(false)).AsResponse();
        }

        private async Task<Response> GetOneAsync(int id)
        {
            this.RequiresAnyClaim(GetClaim);
            ValidateId(id);
            var resource = await GetByIdAsync(id).ConfigureAwait(false);
            if (resource == null)
            {
                throw new ModelNotFoundException(typeof(TResource), id);
            }
            return resource.AsResponse();
        }

        private async Task<Response> CreateAsync()
        {
            this.RequiresAnyClaim(CreateClaim);
            var id = await CreateResourceAsync(ReadResourceFromRequest()).ConfigureAwait(false);
            var response = (await GetByIdAsync(id).ConfigureAwait(false) ?? new TResource { Id = id }).AsResponse();
            response.StatusCode = HttpStatusCode.Created;
            return response;
        }

        private async Task<Response> UpdateAsync()
        {
            this.RequiresAnyClaim(UpdateClaim);
            var resource = ReadResourceFromRequest();
            await UpdateResourceAsync(resource).ConfigureAwait(false);
            var response = (await GetByIdAsync(resource.Id).ConfigureAwait(false) ?? resource).AsResponse();
            response.StatusCode = HttpStatusCode.Accepted;
            return response;
        }

        private async Task<Response> DeleteAsync(int id)
        {
            this.RequiresAnyClaim(DeleteClaim);
            ValidateId(id);
            await DeleteResourceAsync(id).ConfigureAwait(false);
            return new Response { StatusCode = HttpStatusCode.OK };
        }

        /// <summary>The resources of the query (all its pages) as a CSV file.</summary>
        private async Task<Response> ExportAsync()
        {
            this.RequiresAnyClaim(GetClaim);
            List<TResource> records;
            if (GetResourcePagedAsync != null)
            {
                var paging = ReadPagingResourceFromRequest();
                paging.Page = 1;
                paging.PageSize = int.MaxValue;
                records = (await GetResourcePagedAsync(paging).ConfigureAwait(false)).Records;
            }
            else
            {
                records = await GetAllAsync().ConfigureAwait(false);
            }
            var file = GetExport();
            ResourceExporter.WriteCsv(records, file);
            return new StreamResponse(() => File.OpenRead(file), "text/csv").AsAttachment(Path.GetFileName(file), "text/csv");
        }

        private Task<List<TResource>> GetAllAsync()
        {
            return GetResourceAllAsync != null ? GetResourceAllAsync() : Task.FromResult(GetResourceAll());
        }

        private Task<TResource> GetByIdAsync(int id)
        {
            if (GetResourceByIdAsync != null) return GetResourceByIdAsync(id);
            return Task.FromResult(GetResourceById != null ? GetResourceById(id) : null);
        }
    }

    public class ResourceValidator<TResource> : AbstractValidator<TResource>
    {
    }

    /// <summary>One page of resources, with the sort and filter it was asked with (filters as JSON lists of keys and values).</summary>
    public class PagingResource<TResource>
    {
        public int Page { get; set; }
        public int PageSize { get; set; }
        public string SortKey { get; set; }
        public SortDirection SortDirection { get; set; }
        public string FilterKey { get; set; }
        public string FilterValue { get; set; }
        public int TotalRecords { get; set; }
        public List<TResource> Records { get; set; }
    }
}
