using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using FluentValidation;
using Nancy;
using Pelrarix.Core.Datastore;

namespace Pelrarix.plugin.HelixServer.Nancy.REST
{
    /// <summary>
    /// The base of the REST modules: what each module sets (its handlers, the claims each verb requires, the
    /// validators of posted and put resources). The routes that serve them are not written yet.
    /// </summary>
    public abstract class RestModule<TResource> : NancyModule where TResource : RestResource, new()
    {
        protected RestModule(string modulePath)
            : base(modulePath)
        {
        }

        protected Func<List<TResource>> GetResourceAll { get; set; }
        protected Func<Task<List<TResource>>> GetResourceAllAsync { get; set; }
        protected Func<PagingResource<TResource>, Task<PagingResource<TResource>>> GetResourcePagedAsync { get; set; }
        protected Func<int, TResource> GetResourceById { get; set; }
        protected Func<int, Task<TResource>> GetResourceByIdAsync { get; set; }
        protected Func<TResource, Task<int>> CreateResourceAsync { get; set; }
        protected Func<TResource, Task> UpdateResourceAsync { get; set; }
        protected Func<int, Task> DeleteResourceAsync { get; set; }

        /// <summary>The file that a CSV export of the resources is written to.</summary>
        protected Func<string> GetExport { get; set; }

        protected List<string> GetClaim { get; } = new List<string>();
        protected List<string> CreateClaim { get; } = new List<string>();
        protected List<string> UpdateClaim { get; } = new List<string>();
        protected List<string> DeleteClaim { get; } = new List<string>();

        protected AbstractValidator<TResource> SharedValidator { get; } = new ResourceValidator<TResource>();
        protected AbstractValidator<TResource> PostValidator { get; } = new ResourceValidator<TResource>();
        protected AbstractValidator<TResource> PutValidator { get; } = new ResourceValidator<TResource>();

        protected PagingResource<TResource> ReadPagingResourceFromRequest()
        {
            throw new NotImplementedException();
        }

        protected TResource ReadResourceFromRequest(bool skipValidate = false)
        {
            throw new NotImplementedException();
        }

        protected void ValidateId(int id)
        {
            throw new NotImplementedException();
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
