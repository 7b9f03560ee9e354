// Stand-in for the Marr.Data ORM (not served): the query builder and the translation of the
// Where-expressions the repositories use into PostgreSQL.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using System.Threading.Tasks;
using Marr.Data.Mapping;

namespace Marr.Data.QGen
{
    public enum SortDirection
    {
        Asc,
        Desc
    }

    public class QueryBuilder<T> where T : new()
    {
        private readonly DataMapper _mapper;
        private readonly List<Expression<Func<T, bool>>> _filters = new List<Expression<Func<T, bool>>>();
        private readonly List<string> _order = new List<string>();
        private int? _take;
        private int _skip;

        internal QueryBuilder(DataMapper mapper)
        {
            _mapper = mapper;
        }

        public QueryBuilder<T> Where(Expression<Func<T, bool>> filter)
        {
            _filters.Add(filter);
            return this;
        }

        public QueryBuilder<T> OrderBy(Expression<Func<T, object>> key)
        {
            return Order(key, SortDirection.Asc);
        }

        public QueryBuilder<T> OrderByDescending(Expression<Func<T, object>> key)
        {
            return Order(key, SortDirection.Desc);
        }

        public QueryBuilder<T> ThenBy(Expression<Func<T, object>> key)
        {
            return Order(key, SortDirection.Asc);
        }

        public QueryBuilder<T> ThenByDescending(Expression<Func<T, object>> key)
        {
            return Order(key, SortDirection.Desc);
        }

        public QueryBuilder<T> Take(int count)
        {
            _take = count;
            return this;
        }

        /// <summary>Page numbers start at 1.</summary>
        public QueryBuilder<T> Page(int page, int pageSize)
        {
            _skip = (page - 1) * pageSize;
            _take = pageSize;
            return this;
        }

        public List<T> ToList(int timeout = 30)
        {
            var where = Filter();
            var sql = "SELECT * FROM " + Table() + where.Item1;
            if (_order.Count > 0) sql += " ORDER BY " + string.Join(", ", _order);
            if (_take.HasValue) sql += " LIMIT " + _take.Value;
            if (_skip > 0) sql += " OFFSET " + _skip;
            return _mapper.ReadList<T>(sql, where.Item2, timeout);
        }

        public Task<List<T>> ToListAsync(int timeout = 30)
        {
            return Task.Run(() => ToList(timeout));
        }

        public int GetRowCount()
        {
            var where = Filter();
            return Convert.ToInt32(_mapper.Execute("SELECT COUNT(*) FROM " + Table() + where.Item1, where.Item2, 30, c => c.ExecuteScalar()));
        }

        public Task<int> GetRowCountAsync()
        {
            return Task.Run(() => GetRowCount());
        }

        public bool Any(Expression<Func<T, bool>> filter)
        {
            return Where(filter).GetRowCount() > 0;
        }

        private QueryBuilder<T> Order(Expression<Func<T, object>> key, SortDirection direction)
        {
            var member = (MemberExpression)WhereBuilder.Strip(key.Body);
            _order.Add(DataMapper.Quote(EntityMap.For(typeof(T)).Column(member.Member.Name).ColumnName) + (direction == SortDirection.Asc ? " ASC" : " DESC"));
            return this;
        }

        private string Table()
        {
            return DataMapper.Quote(EntityMap.For(typeof(T)).Table);
        }

        private Tuple<string, List<object>> Filter()
        {
            if (_filters.Count == 0) return Tuple.Create("", new List<object>());
            var where = new WhereBuilder(_filters.Aggregate((a, b) => Expression.Lambda<Func<T, bool>>(
                Expression.AndAlso(a.Body, new Rebind(b.Parameters[0], a.Parameters[0]).Visit(b.Body)), a.Parameters)));
            return Tuple.Create(" WHERE " + where.Sql, where.Parameters);
        }
    }

    /// <summary>Translates a predicate on an entity into a SQL condition with parameters @p0, @p1, ...</summary>
    internal class WhereBuilder
    {
        private readonly ParameterExpression _entity;
        private readonly EntityMap _map;

        public WhereBuilder(LambdaExpression filter)
        {
            _entity = filter.Parameters[0];
            _map = EntityMap.For(_entity.Type);
            Sql = Translate(filter.Body);
        }

        public string Sql { get; private set; }
        public List<object> Parameters { get; } = new List<object>();

        internal static Expression Strip(Expression e)
        {
            while (e.NodeType == ExpressionType.Convert || e.NodeType == ExpressionType.ConvertChecked) e = ((UnaryExpression)e).Operand;
            return e;
        }

        private string Translate(Expression e)
        {
            e = Strip(e);
            switch (e)
            {
                case BinaryExpression b when b.NodeType == ExpressionType.AndAlso || b.NodeType == ExpressionType.OrElse:
                    return "(" + Translate(b.Left) + (b.NodeType == ExpressionType.AndAlso ? " AND " : " OR ") + Translate(b.Right) + ")";
                case BinaryExpression b:
                    return Compare(b.NodeType, Strip(b.Left), Strip(b.Right));
                case UnaryExpression u when u.NodeType == ExpressionType.Not:
                    return "NOT (" + Translate(u.Operand) + ")";
                case MethodCallExpression call:
                    return Method(call);
                case InvocationExpression invoke when Strip(invoke.Expression) is LambdaExpression lambda:
                    var body = lambda.Body;
                    for (var i = 0; i < lambda.Parameters.Count; i++) body = new Rebind(lambda.Parameters[i], invoke.Arguments[i]).Visit(body);
                    return Translate(body);
                case MemberExpression m when Column(m) != null:
                    return Quoted(Column(m)) + " = " + Parameter(Column(m).ToDB(true));
                default:
                    return Parameter(Evaluate(e));
            }
        }

        private static readonly Dictionary<ExpressionType, string> Operators = new Dictionary<ExpressionType, string>
        {
            { ExpressionType.Equal, "=" }, { ExpressionType.NotEqual, "<>" }, { ExpressionType.LessThan, "<" },
            { ExpressionType.LessThanOrEqual, "<=" }, { ExpressionType.GreaterThan, ">" }, { ExpressionType.GreaterThanOrEqual, ">=" }
        };

        private static readonly Dictionary<ExpressionType, ExpressionType> Mirrored = new Dictionary<ExpressionType, ExpressionType>
        {
            { ExpressionType.Equal, ExpressionType.Equal }, { ExpressionType.NotEqual, ExpressionType.NotEqual },
            { ExpressionType.LessThan, ExpressionType.GreaterThan }, { ExpressionType.LessThanOrEqual, ExpressionType.GreaterThanOrEqual },
            { ExpressionType.GreaterThan, ExpressionType.LessThan }, { ExpressionType.GreaterThanOrEqual, ExpressionType.LessThanOrEqual }
        };

        private string Compare(ExpressionType op, Expression left, Expression right)
        {
            if (Column(left) == null && Column(right) != null) return Compare(Mirrored[op], right, left);
            var column = Column(left);
            if (column == null || UsesEntity(right)) return Operand(left) + " " + Operators[op] + " " + Operand(right);
            var value = Evaluate(right);
            if (value == null) return Quoted(column) + (op == ExpressionType.Equal ? " IS NULL" : " IS NOT NULL");
            return Quoted(column) + " " + Operators[op] + " " + Parameter(column.ToDB(value));
        }

        private string Operand(Expression e)
        {
            var column = Column(e);
            return column != null ? Quoted(column) : UsesEntity(e) ? Translate(e) : Parameter(Evaluate(e));
        }

        private string Method(MethodCallExpression call)
        {
            var target = call.Object ?? call.Arguments[0];
            var argument = call.Arguments[call.Object == null ? 1 : 0];
            var column = Column(Strip(target));
            if (call.Method.Name == "StrictContains")
            {
                return Quoted(column) + " LIKE " + Parameter(Evaluate(argument));
            }
            if (call.Method.Name == "Contains" && target.Type == typeof(string))
            {
                return Quoted(column) + " LIKE " + Parameter("%" + Evaluate(argument) + "%");
            }
            if (call.Method.Name == "Contains" && column != null)
            {
                // a list stored as a JSON document in its column: the document holds the value
                var list = (IList)Activator.CreateInstance(column.Property.PropertyType);
                list.Add(Evaluate(argument));
                return "CAST(" + Quoted(column) + " AS jsonb) @> CAST(" + Parameter(column.ToDB(list)) + " AS jsonb)";
            }
            if (call.Method.Name == "Contains")
            {
                // a list of values held by the caller: the column equals one of them
                column = Column(Strip(argument));
                var values = ((IEnumerable)Evaluate(target)).Cast<object>().Select(column.ToDB).ToList();
                var array = Array.CreateInstance(values.Select(v => v.GetType()).FirstOrDefault() ?? typeof(int), values.Count);
                for (var i = 0; i < values.Count; i++) array.SetValue(values[i], i);
                return Quoted(column) + " = ANY(" + Parameter(array) + ")";
            }
            throw new NotSupportedException("Method not supported in a query: " + call.Method.Name);
        }

        private ColumnMap Column(Expression e)
        {
            return e is MemberExpression m && m.Expression != null && Strip(m.Expression) == _entity ? _map.Column(m.Member.Name) : null;
        }

        private static string Quoted(ColumnMap column)
        {
            return DataMapper.Quote(column.ColumnName);
        }

        private bool UsesEntity(Expression e)
        {
            var finder = new Rebind(_entity, _entity);
            finder.Visit(e);
            return finder.Found;
        }

        private string Parameter(object value)
        {
            Parameters.Add(value);
            return "@p" + (Parameters.Count - 1);
        }

        private static object Evaluate(Expression e)
        {
            return e is ConstantExpression c ? c.Value : Expression.Lambda(e).Compile().DynamicInvoke();
        }
    }

    /// <summary>Replaces one parameter of an expression by another expression, and tells whether it was met.</summary>
    internal class Rebind : ExpressionVisitor
    {
        private readonly ParameterExpression _from;
        private readonly Expression _to;

        public Rebind(ParameterExpression from, Expression to)
        {
            _from = from;
            _to = to;
        }

        public bool Found { get; private set; }

        protected override Expression VisitParameter(ParameterExpression node)
        {
            if (node != _from) return node;
            Found = true;
            return _to;
        }
    }
}
