/*
 * Migration 35 adds a nullable SHA string column to Images; existing rows stay null until a value
 * is written.
 */
using System;
using Pelrarix.Core.Datastore.Migration.Framework;
using FluentMigrator;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
    [Migration(35)]
    public class AddSHAToImages : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            Alter.Table("Images")
                .AddColumn("SHA").AsString().Nullable().WithDefaultValue(null);
        }
    }
}
