// Stand-in for the Marr.Data ORM (not served): the members the repositories call. It maps entities
// to tables (column per public read/write property, "Id" as the identity key), reads and writes
// them through an ADO.NET DbProviderFactory and writes SQL in PostgreSQL's dialect (quoted
// identifiers, LIMIT/OFFSET, INSERT ... RETURNING), the database this suite runs on.
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Linq;
using System.Linq.Expressions;
using System.Threading.Tasks;
using Marr.Data.Converters;
using Marr.Data.Mapping;
using Marr.Data.QGen;

namespace Marr.Data
{
    public enum SqlModes
    {
        StoredProcedure,
        Text
    }

    public interface IDataMapper
    {
        SqlModes SqlMode { get; set; }
        int ExecuteNonQuery(string sql, int timeout);
        object ExecuteScalar(string sql);
        QueryBuilder<T> Query<T>() where T : new();
        T Insert<T>(T entity);
        int Update<T>(T entity, IEnumerable<string> columns = null);
        int Delete<T>(Expression<Func<T, bool>> filter);
        Task<int> DeleteAsync<T>(Expression<Func<T, bool>> filter);
    }

    public class DataMapper : IDataMapper
    {
        private readonly DbProviderFactory _factory;
        private readonly string _connectionString;

        public DataMapper(DbProviderFactory factory, string connectionString)
        {
            _factory = factory;
            _connectionString = connectionString;
        }

        public SqlModes SqlMode { get; set; }

        public int ExecuteNonQuery(string sql, int timeout)
        {
            return Execute(sql, null, timeout, c => c.ExecuteNonQuery());
        }

        public object ExecuteScalar(string sql)
        {
            return Execute(sql, null, 30, c => c.ExecuteScalar());
        }

        public QueryBuilder<T> Query<T>() where T : new()
        {
            return new QueryBuilder<T>(this);
        }

        public T Insert<T>(T entity)
        {
            var map = EntityMap.For(typeof(T));
            var columns = map.Columns.Where(c => c != map.Key).ToList();
            var values = columns.Select(c => c.ToDB(c.Property.GetValue(entity))).ToList();
            var sql = string.Format("INSERT INTO {0} ({1}) VALUES ({2}) RETURNING {3}", Quote(map.Table),
                string.Join(",", columns.Select(c => Quote(c.ColumnName))),
                string.Join(",", columns.Select((c, i) => "@p" + i)), Quote(map.Key.ColumnName));
            var id = Execute(sql, values, 30, c => c.ExecuteScalar());
            map.Key.Property.SetValue(entity, map.Key.FromDB(id));
            return entity;
        }

        public int Update<T>(T entity, IEnumerable<string> columns = null)
        {
            var map = EntityMap.For(typeof(T));
            var set = map.Columns.Where(c => c != map.Key && (columns == null || columns.Contains(c.Property.Name))).ToList();
            var values = set.Select(c => c.ToDB(c.Property.GetValue(entity))).ToList();
            values.Add(map.Key.ToDB(map.Key.Property.GetValue(entity)));
            var sql = string.Format("UPDATE {0} SET {1} WHERE {2} = @p{3}", Quote(map.Table),
                string.Join(",", set.Select((c, i) => Quote(c.ColumnName) + " = @p" + i)), Quote(map.Key.ColumnName), set.Count);
            return Execute(sql, values, 30, c => c.ExecuteNonQuery());
        }

        public int Delete<T>(Expression<Func<T, bool>> filter)
        {
            var where = new WhereBuilder(filter);
            return Execute("DELETE FROM " + Quote(EntityMap.For(typeof(T)).Table) + " WHERE " + where.Sql, where.Parameters, 30, c => c.ExecuteNonQuery());
        }

        public Task<int> DeleteAsync<T>(Expression<Func<T, bool>> filter)
        {
            return Task.Run(() => Delete(filter));
        }

        internal List<T> ReadList<T>(string sql, IList<object> parameters, int timeout) where T : new()
        {
            var map = EntityMap.For(typeof(T));
            return Execute(sql, parameters, timeout, command =>
            {
                var result = new List<T>();
                using (var reader = command.ExecuteReader())
                {
                    var columns = Enumerable.Range(0, reader.FieldCount).Select(i => map.Column(reader.GetName(i))).ToList();
                    while (reader.Read())
                    {
                        var entity = new T();
                        for (var i = 0; i < columns.Count; i++)
                        {
                            columns[i]?.Property.SetValue(entity, columns[i].FromDB(reader.IsDBNull(i) ? null : reader.GetValue(i)));
                        }
                        foreach (var relation in map.Relationships)
                        {
                            relation.Property.SetValue(entity, relation.CreateLazy(() => new DataMapper(_factory, _connectionString) { SqlMode = SqlMode }, entity));
                        }
                        result.Add(entity);
                    }
                }
                return result;
            });
        }

        internal TResult Execute<TResult>(string sql, IList<object> parameters, int timeout, Func<DbCommand, TResult> run)
        {
            using (var connection = _factory.CreateConnection())
            {
                connection.ConnectionString = _connectionString;
                connection.Open();
                using (var command = connection.CreateCommand())
                {
                    command.CommandText = sql;
                    command.CommandType = SqlMode == SqlModes.StoredProcedure ? CommandType.StoredProcedure : CommandType.Text;
                    command.CommandTimeout = timeout;
                    for (var i = 0; parameters != null && i < parameters.Count; i++)
                    {
                        var parameter = command.CreateParameter();
                        parameter.ParameterName = "@p" + i;
                        parameter.Value = parameters[i] ?? DBNull.Value;
                        command.Parameters.Add(parameter);
                    }
                    return run(command);
                }
            }
        }

        internal static string Quote(string name)
        {
            return "\"" + name.Replace("\"", "\"\"") + "\"";
        }
    }

    /// <summary>A value loaded on first use of <see cref="Value"/>.</summary>
    public class LazyLoaded<T>
    {
        private readonly Func<T> _load;
        private T _value;
        private bool _loaded;

        internal LazyLoaded(Func<T> load)
        {
            _load = load;
        }

        public T Value
        {
            get
            {
                if (!_loaded)
                {
                    _value = _load();
                    _loaded = true;
                }
                return _value;
            }
        }
    }

    public class MapRepository
    {
        public static readonly MapRepository Instance = new MapRepository();

        public readonly Dictionary<Type, IConverter> TypeConverters = new Dictionary<Type, IConverter>();

        public void RegisterTypeConverter(Type type, IConverter converter)
        {
            lock (TypeConverters)
            {
                TypeConverters[type] = converter;
            }
            EntityMap.Reset();
        }
    }
}
