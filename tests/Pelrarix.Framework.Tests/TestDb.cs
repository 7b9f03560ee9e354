using System;
using System.IO;
using Npgsql;

namespace Pelrarix.Framework.Tests
{
    /// <summary>The PostgreSQL that CI starts (127.0.0.1:5432, postgres/postgres); each test class uses its own database.</summary>
    public static class TestDb
    {
        public static NpgsqlConnectionStringBuilder Builder(string database)
        {
            return new NpgsqlConnectionStringBuilder { Host = "127.0.0.1", Username = "postgres", Password = "postgres", Database = database, Pooling = false };
        }

        public static void Drop(string database)
        {
            using (var connection = new NpgsqlConnection(Builder("postgres").ConnectionString))
            using (var drop = new NpgsqlCommand("DROP DATABASE IF EXISTS \"" + database + "\" WITH (FORCE)", connection))
            {
                connection.Open();
                drop.ExecuteNonQuery();
            }
        }

        public static object Scalar(string database, string sql)
        {
            using (var connection = new NpgsqlConnection(Builder(database).ConnectionString))
            using (var command = new NpgsqlCommand(sql, connection))
            {
                connection.Open();
                return command.ExecuteScalar();
            }
        }

        public static string TempFolder()
        {
            var folder = Path.Combine(Path.GetTempPath(), "pelrarix-fw-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            return folder;
        }
    }
}
