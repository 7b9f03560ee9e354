/*
 * Migration 1 fills both upgrade hooks: the log-database hook creates the Logs table, and the
 * main-database hook creates the Users and Config tables.
 */
using FluentMigrator;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.Core.Datastore.Migration
{
    [Migration(1)]
    public class InitialSetup : PelrarixMigrationBase
    {
        protected override void LogDbUpgrade()
        {
            // Only Method, Exception and ExceptionType are marked nullable, and the other columns
            // set no nullability here.
            Create.TableForModel("Logs")
                    .WithColumn("Message").AsString()
                    .WithColumn("Time").AsDateTime()
                    .WithColumn("Logger").AsString()
                    .WithColumn("Method").AsString().Nullable()
                    .WithColumn("Exception").AsString().Nullable()
                    .WithColumn("ExceptionType").AsString().Nullable()
                    .WithColumn("Level").AsString();
        }

        protected override void MainDbUpgrade()
        {
            // Identifier and Username each carry a unique constraint, so an insert that repeats
            // either value fails.
            Create.TableForModel("Users")
                .WithColumn("Identifier").AsString().NotNullable().Unique()
                .WithColumn("Username").AsString().NotNullable().Unique()
                .WithColumn("Password").AsString().NotNullable();

            // Key is unique, so each key can appear in at most one Config row.
            Create.TableForModel("Config")
                .WithColumn("Key").AsString().Unique()
                .WithColumn("Value").AsString();
        }
    }
}
