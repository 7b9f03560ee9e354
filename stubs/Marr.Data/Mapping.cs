// Stand-in for the Marr.Data ORM (not served): entity mappings and lazy-loaded relationships.
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Linq.Expressions;
using System.Reflection;
using Marr.Data.Converters;

namespace Marr.Data.Converters
{
    public interface IConverter
    {
        object FromDB(Mapping.ColumnMap map, object dbValue);
        object ToDB(object clrValue);
    }
}

namespace Marr.Data.Mapping
{
    public class FluentMappings
    {
        public FluentMappings(bool publicOnly)
        {
        }

        public EntityMapBuilder<T> Entity<T>()
        {
            return new EntityMapBuilder<T>();
        }
    }

    public class EntityMapBuilder<T>
    {
        public EntityMapBuilder<T> MapTable(string tableName)
        {
            EntityMap.Tables[typeof(T)] = tableName;
            EntityMap.Reset();
            return this;
        }

        public EntityMapBuilder<T> Ignore(Expression<Func<T, object>> property)
        {
            var body = property.Body is UnaryExpression unary ? unary.Operand : property.Body;
            EntityMap.Ignored.GetOrAdd(typeof(T), t => new ConcurrentDictionary<string, bool>())[((MemberExpression)body).Member.Name] = true;
            EntityMap.Reset();
            return this;
        }

        public RelationshipBuilder<T> Relationship()
        {
            return new RelationshipBuilder<T>(null);
        }
    }

    public class RelationshipBuilder<T>
    {
        private readonly string _property;

        internal RelationshipBuilder(string property)
        {
            _property = property;
        }

        public RelationshipBuilder<T> For(string propertyName)
        {
            return new RelationshipBuilder<T>(propertyName);
        }

        /// <summary>Fills the LazyLoaded property named in For: on first use it runs the query when the condition holds.</summary>
        public RelationshipBuilder<T> LazyLoad<TChild>(Func<IDataMapper, T, TChild> query, Func<T, bool> condition)
        {
            var relations = EntityMap.Relations.GetOrAdd(typeof(T), t => new ConcurrentDictionary<string, Relationship>());
            relations[_property] = new Relationship
            {
                Property = typeof(T).GetProperty(_property),
                CreateLazy = (mapper, entity) => new LazyLoaded<TChild>(() => condition((T)entity) ? query(mapper(), (T)entity) : default(TChild))
            };
            EntityMap.Reset();
            return this;
        }
    }

    public class Relationship
    {
        public PropertyInfo Property { get; internal set; }
        internal Func<Func<IDataMapper>, object, object> CreateLazy { get; set; }
    }

    public class ColumnMap
    {
        public string ColumnName { get; internal set; }
        public PropertyInfo Property { get; internal set; }
        public IConverter Converter { get; internal set; }

        public object ToDB(object value)
        {
            if (Converter != null) return Converter.ToDB(value);
            return value != null && value.GetType().IsEnum ? Convert.ToInt32(value) : value;
        }

        public object FromDB(object value)
        {
            if (Converter != null) return Converter.FromDB(this, value);
            var type = Nullable.GetUnderlyingType(Property.PropertyType) ?? Property.PropertyType;
            if (value == null || type.IsInstanceOfType(value)) return value;
            if (type.IsEnum) return value is string text ? Enum.Parse(type, text, true) : Enum.ToObject(type, Convert.ToInt64(value));
            return Convert.ChangeType(value, type, CultureInfo.InvariantCulture);
        }
    }

    /// <summary>The mapping of one entity type: its table, its columns ("Id" is the identity key) and its relationships.</summary>
    public class EntityMap
    {
        internal static readonly ConcurrentDictionary<Type, string> Tables = new ConcurrentDictionary<Type, string>();
        internal static readonly ConcurrentDictionary<Type, ConcurrentDictionary<string, bool>> Ignored = new ConcurrentDictionary<Type, ConcurrentDictionary<string, bool>>();
        internal static readonly ConcurrentDictionary<Type, ConcurrentDictionary<string, Relationship>> Relations = new ConcurrentDictionary<Type, ConcurrentDictionary<string, Relationship>>();
        private static readonly ConcurrentDictionary<Type, EntityMap> Maps = new ConcurrentDictionary<Type, EntityMap>();

        public string Table { get; private set; }
        public List<ColumnMap> Columns { get; private set; }
        public ColumnMap Key { get; private set; }
        public List<Relationship> Relationships { get; private set; }

        public ColumnMap Column(string name)
        {
            return Columns.FirstOrDefault(c => c.ColumnName.Equals(name, StringComparison.OrdinalIgnoreCase));
        }

        internal static void Reset()
        {
            Maps.Clear();
        }

        public static EntityMap For(Type type)
        {
            return Maps.GetOrAdd(type, Build);
        }

        private static EntityMap Build(Type type)
        {
            Dictionary<Type, IConverter> converters;
            lock (MapRepository.Instance.TypeConverters)
            {
                converters = new Dictionary<Type, IConverter>(MapRepository.Instance.TypeConverters);
            }
            Ignored.TryGetValue(type, out var ignored);
            Relations.TryGetValue(type, out var relations);
            var columns = type.GetProperties(BindingFlags.Public | BindingFlags.Instance)
                .Where(p => p.CanRead && p.CanWrite && (ignored == null || !ignored.ContainsKey(p.Name)))
                .Where(p => converters.ContainsKey(p.PropertyType) || IsSimple(p.PropertyType))
                .Select(p => new ColumnMap { ColumnName = p.Name, Property = p, Converter = converters.TryGetValue(p.PropertyType, out var c) ? c : null })
                .ToList();
            return new EntityMap
            {
                Table = Tables.TryGetValue(type, out var table) ? table : type.Name,
                Columns = columns,
                Key = columns.FirstOrDefault(c => c.ColumnName == "Id"),
                Relationships = relations?.Values.ToList() ?? new List<Relationship>()
            };
        }

        private static bool IsSimple(Type type)
        {
            type = Nullable.GetUnderlyingType(type) ?? type;
            return type.IsPrimitive || type.IsEnum || type == typeof(string) || type == typeof(decimal) || type == typeof(DateTime)
                   || type == typeof(Guid) || type == typeof(TimeSpan) || type == typeof(byte[]);
        }
    }
}
