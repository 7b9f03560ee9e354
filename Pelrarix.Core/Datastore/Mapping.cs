using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Linq.Expressions;
using FluentMigrator.Builders.Create;
using FluentMigrator.Builders.Create.Table;
using FluentMigrator.Infrastructure;
using Marr.Data;
using Marr.Data.Converters;
using Marr.Data.Mapping;
using Marr.Data.QGen;
using Microsoft.Extensions.DependencyInjection;
using Newtonsoft.Json;
using NLog;
using Pelrarix.Core.Datastore.Converters;

namespace Pelrarix.Core.Datastore.Converters
{
    /// <summary>A boolean kept in an integer column (1 or 0).</summary>
    public class BooleanIntConverter : IConverter
    {
        public object FromDB(ColumnMap map, object dbValue)
        {
            return dbValue == null ? null : (object)Convert.ToBoolean(dbValue);
        }

        public object ToDB(object clrValue)
        {
            return clrValue == null ? null : (object)((bool)clrValue ? 1 : 0);
        }
    }

    /// <summary>An object kept as a JSON document in a text column.</summary>
    public class EmbeddedDocumentConverter : IConverter
    {
        private readonly JsonSerializerSettings _settings;

        public EmbeddedDocumentConverter(params JsonConverter[] converters)
        {
            _settings = new JsonSerializerSettings { Converters = converters };
        }

        public object FromDB(ColumnMap map, object dbValue)
        {
            return dbValue == null ? null : JsonConvert.DeserializeObject((string)dbValue, map.Property.PropertyType, _settings);
        }

        public object ToDB(object clrValue)
        {
            return JsonConvert.SerializeObject(clrValue, _settings);
        }
    }

    /// <summary>Dates are kept in UTC.</summary>
    public class UtcConverter : IConverter
    {
        public object FromDB(ColumnMap map, object dbValue)
        {
            return dbValue is DateTime date ? DateTime.SpecifyKind(date, DateTimeKind.Utc) : dbValue;
        }

        public object ToDB(object clrValue)
        {
            return clrValue is DateTime date ? date.ToUniversalTime() : clrValue;
        }
    }
}

namespace Pelrarix.Core.Datastore.Extensions
{
    public static class MappingExtensions
    {
        static MappingExtensions()
        {
            MapRepository.Instance.RegisterTypeConverter(typeof(bool), new BooleanIntConverter());
            MapRepository.Instance.RegisterTypeConverter(typeof(bool?), new BooleanIntConverter());
            MapRepository.Instance.RegisterTypeConverter(typeof(DateTime), new UtcConverter());
            MapRepository.Instance.RegisterTypeConverter(typeof(DateTime?), new UtcConverter());
        }

        /// <summary>Maps the model to the table; its properties of list or class types are kept as JSON documents.</summary>
        public static EntityMapBuilder<T> RegisterModel<T>(this EntityMapBuilder<T> builder, string tableName)
        {
            foreach (var type in typeof(T).GetProperties().Select(p => p.PropertyType).Distinct())
            {
                var embedded = !type.IsValueType && type != typeof(string) && type != typeof(byte[])
                               && !(type.IsGenericType && type.GetGenericTypeDefinition() == typeof(LazyLoaded<>));
                if (embedded && !MapRepository.Instance.TypeConverters.ContainsKey(type))
                {
                    MapRepository.Instance.RegisterTypeConverter(type, new EmbeddedDocumentConverter());
                }
            }
            return builder.MapTable(tableName);
        }

        /// <summary>The lazy property holds the model whose Id is in the foreign key (nothing while the key is 0).</summary>
        public static RelationshipBuilder<T> HasOne<T, TChild>(this RelationshipBuilder<T> relationship, Expression<Func<T, LazyLoaded<TChild>>> portal, Func<T, int> childId)
            where TChild : ModelBase, new()
        {
            return relationship.For(((MemberExpression)portal.Body).Member.Name).LazyLoad(
                (db, parent) =>
                {
                    var id = childId(parent);
                    return db.Query<TChild>().Where(c => c.Id == id).ToList().SingleOrDefault();
                },
                parent => childId(parent) > 0);
        }

        public static Marr.Data.QGen.SortDirection ToSortDirection<T>(this PagingSpec<T> pagingSpec)
        {
            return pagingSpec.SortDirection == SortDirection.Descending ? Marr.Data.QGen.SortDirection.Desc : Marr.Data.QGen.SortDirection.Asc;
        }

        /// <summary>The model's property named by SortKey (any case), or Id when none is named.</summary>
        public static Expression<Func<T, object>> OrderByClause<T>(this PagingSpec<T> pagingSpec)
        {
            var model = Expression.Parameter(typeof(T), "model");
            var property = typeof(T).GetProperties().First(p => p.Name.Equals(string.IsNullOrWhiteSpace(pagingSpec.SortKey) ? "Id" : pagingSpec.SortKey, StringComparison.OrdinalIgnoreCase));
            return Expression.Lambda<Func<T, object>>(Expression.Convert(Expression.Property(model, property), typeof(object)), model);
        }

        public static int PagingOffset<T>(this PagingSpec<T> pagingSpec)
        {
            return (pagingSpec.Page - 1) * pagingSpec.PageSize;
        }
    }
}

namespace Pelrarix.Core.Datastore.Migration.Framework
{
    public enum MigrationType
    {
        Auto,
        Main,
        Log
    }

    /// <summary>Which kind of database the migrations being run are for.</summary>
    public class MigrationContext
    {
        public MigrationContext(MigrationType migrationType)
        {
            MigrationType = migrationType;
        }

        public MigrationType MigrationType { get; private set; }
    }

    /// <summary>A migration: the log database gets LogDbUpgrade, every other one MainDbUpgrade.</summary>
    public abstract class PelrarixMigrationBase : FluentMigrator.Migration
    {
        protected readonly Logger _logger;
        private MigrationType _migrationType;

        protected PelrarixMigrationBase()
        {
            _logger = LogManager.GetLogger(GetType().Name);
        }

        protected virtual void MainDbUpgrade()
        {
        }

        protected virtual void LogDbUpgrade()
        {
        }

        public override void GetUpExpressions(IMigrationContext context)
        {
            _migrationType = context.ServiceProvider.GetService<MigrationContext>()?.MigrationType ?? MigrationType.Auto;
            base.GetUpExpressions(context);
        }

        public override void Up()
        {
            if (_migrationType == MigrationType.Log) LogDbUpgrade();
            else MainDbUpgrade();
        }

        public override void Down()
        {
            throw new NotSupportedException("Migrations only go up");
        }
    }

    public static class MigrationExtensions
    {
        /// <summary>A table with the models' identity key column Id.</summary>
        public static ICreateTableColumnOptionOrWithColumnSyntax TableForModel(this ICreateExpressionRoot create, string name)
        {
            return create.Table(name).WithColumn("Id").AsInt32().PrimaryKey().Identity();
        }

        public static void AddParameter(this IDbCommand command, string name, object value)
        {
            var parameter = command.CreateParameter();
            parameter.ParameterName = name;
            parameter.Value = value ?? DBNull.Value;
            command.Parameters.Add(parameter);
        }
    }
}
