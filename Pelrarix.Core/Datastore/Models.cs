using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using System.Text.RegularExpressions;
using System.Threading.Tasks;
using Marr.Data;
using Marr.Data.QGen;
using Pelrarix.Core.Datastore.Extensions;
using Pelrarix.Core.Messaging.Events;

namespace Pelrarix.Core.Datastore
{
    public abstract class ModelBase
    {
        public int Id { get; set; }
    }

    /// <summary>A model that is only marked inactive when deleted.</summary>
    public abstract class NoDeleteModelBase : ModelBase
    {
        public bool Active { get; set; } = true;
        public DateTime? DeletedOn { get; set; }
    }

    public enum SortDirection
    {
        Default,
        Ascending,
        Descending
    }

    public class PagingSpec<TModel>
    {
        public int Page { get; set; }
        public int PageSize { get; set; }
        public string SortKey { get; set; }
        public SortDirection SortDirection { get; set; }
        public int TotalRecords { get; set; }
        public List<TModel> Records { get; set; }
        public Expression<Func<TModel, bool>> FilterExpression { get; set; }
    }

    public class ModelNotFoundException : Exception
    {
        public ModelNotFoundException(Type modelType, int modelId)
            : base(string.Format("{0} with ID {1} does not exist", modelType.Name, modelId))
        {
        }
    }

    public static class StringQueryExtensions
    {
        /// <summary>Whether the whole text matches the pattern, where % stands for any run of characters and _ for one (SQL LIKE).</summary>
        public static bool StrictContains(this string text, string pattern)
        {
            return text != null && Regex.IsMatch(text, "^" + Regex.Escape(pattern).Replace("%", ".*").Replace("_", ".") + "$", RegexOptions.Singleline);
        }
    }

    public interface IBasicRepository<TModel> where TModel : ModelBase, new()
    {
        IEnumerable<TModel> All();
        int Count();
        TModel Get(int id);
        TModel Insert(TModel model);
        TModel Update(TModel model);
        void Delete(int id);
        void Purge();
    }

    public interface IBasicRepositoryAsync<TModel> where TModel : ModelBase, new()
    {
        Task<List<TModel>> AllAsync();
        Task<int> CountAsync();
        Task<TModel> GetAsync(int id);
        Task<IEnumerable<TModel>> GetAsync(IEnumerable<int> ids);
        Task<TModel> InsertAsync(TModel model);
        Task<TModel> UpdateAsync(TModel model);
        Task DeleteAsync(int id);
        Task InsertManyAsync(IList<TModel> models);
        Task UpdateManyAsync(IList<TModel> models);
        Task DeleteManyAsync(IList<TModel> models);
        Task SetFieldsAsync(TModel model, params Expression<Func<TModel, object>>[] properties);
        Task<PagingSpec<TModel>> GetPagedAsync(PagingSpec<TModel> pagingSpec);
    }

    public interface INoDeleteBasicRepository<TModel> : IBasicRepository<TModel> where TModel : NoDeleteModelBase, new()
    {
    }

    /// <summary>Reads and writes one model's table of a database.</summary>
    public class BasicRepository<TModel> : IBasicRepository<TModel>, IBasicRepositoryAsync<TModel> where TModel : ModelBase, new()
    {
        private readonly IDatabase _database;

        public BasicRepository(IDatabase database, IEventAggregator eventAggregator)
        {
            _database = database;
        }

        protected IDataMapper DataMapper
        {
            get { return _database.GetDataMapper(); }
        }

        protected QueryBuilder<TModel> Query
        {
            get { return DataMapper.Query<TModel>(); }
        }

        public IEnumerable<TModel> All()
        {
            return Query.ToList();
        }

        public int Count()
        {
            return Query.GetRowCount();
        }

        public TModel Get(int id)
        {
            return Query.Where(m => m.Id == id).ToList().SingleOrDefault() ?? throw new ModelNotFoundException(typeof(TModel), id);
        }

        public TModel Insert(TModel model)
        {
            return DataMapper.Insert(model);
        }

        public TModel Update(TModel model)
        {
            DataMapper.Update(model);
            return model;
        }

        public virtual void Delete(int id)
        {
            Delete(m => m.Id == id);
        }

        protected void Delete(Expression<Func<TModel, bool>> filter)
        {
            DataMapper.Delete(filter);
        }

        public void Purge()
        {
            DataMapper.Delete<TModel>(m => true);
        }

        public Task<List<TModel>> AllAsync()
        {
            return Query.ToListAsync();
        }

        public Task<int> CountAsync()
        {
            return Query.GetRowCountAsync();
        }

        public Task<TModel> GetAsync(int id)
        {
            return Task.Run(() => Get(id));
        }

        public async Task<IEnumerable<TModel>> GetAsync(IEnumerable<int> ids)
        {
            var list = ids.ToList();
            return await Query.Where(m => list.Contains(m.Id)).ToListAsync().ConfigureAwait(false);
        }

        public Task<TModel> InsertAsync(TModel model)
        {
            return Task.Run(() => Insert(model));
        }

        public Task<TModel> UpdateAsync(TModel model)
        {
            return Task.Run(() => Update(model));
        }

        public Task DeleteAsync(int id)
        {
            return Task.Run(() => Delete(id));
        }

        public Task InsertManyAsync(IList<TModel> models)
        {
            return Task.Run(() => models.ToList().ForEach(m => Insert(m)));
        }

        public Task UpdateManyAsync(IList<TModel> models)
        {
            return Task.Run(() => models.ToList().ForEach(m => Update(m)));
        }

        public Task DeleteManyAsync(IList<TModel> models)
        {
            return Task.Run(() => models.ToList().ForEach(m => Delete(m.Id)));
        }

        /// <summary>Writes only the given properties of the model.</summary>
        public Task SetFieldsAsync(TModel model, params Expression<Func<TModel, object>>[] properties)
        {
            var names = properties.Select(p => ((MemberExpression)(p.Body is UnaryExpression u ? u.Operand : p.Body)).Member.Name).ToList();
            return Task.Run(() => DataMapper.Update(model, names));
        }

        public async Task<PagingSpec<TModel>> GetPagedAsync(PagingSpec<TModel> pagingSpec)
        {
            var query = Query;
            if (pagingSpec.FilterExpression != null) query = query.Where(pagingSpec.FilterExpression);
            pagingSpec.TotalRecords = await query.GetRowCountAsync().ConfigureAwait(false);
            query = pagingSpec.ToSortDirection() == Marr.Data.QGen.SortDirection.Asc
                ? query.OrderBy(pagingSpec.OrderByClause())
                : query.OrderByDescending(pagingSpec.OrderByClause());
            pagingSpec.Records = await query.Page(pagingSpec.Page, pagingSpec.PageSize).ToListAsync().ConfigureAwait(false);
            return pagingSpec;
        }
    }

    /// <summary>A repository whose Delete marks the model inactive and dates it, keeping its row.</summary>
    public class NoDeleteBasicRepository<TModel> : BasicRepository<TModel>, INoDeleteBasicRepository<TModel> where TModel : NoDeleteModelBase, new()
    {
        public NoDeleteBasicRepository(IDatabase database, IEventAggregator eventAggregator)
            : base(database, eventAggregator)
        {
        }

        public override void Delete(int id)
        {
            var model = Get(id);
            model.Active = false;
            model.DeletedOn = DateTime.UtcNow;
            Update(model);
        }
    }
}

namespace Pelrarix.Core.Datastore.Events
{
    public enum ModelAction
    {
        Insert,
        Update,
        Delete,
        Modified,
        Created,
        Updated,
        Added
    }
}
