/*
 * Migration 14 adds a required MaxCount integer to the Aforos table created by migration 13; its
 * existing rows receive 0.
 */
using Pelrarix.Core.Datastore.Migration.Framework;
using FluentMigrator;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
    [Migration(14)]
    public class AddMaxCountAforo : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            Alter.Table("Aforos")
                .AddColumn("MaxCount").AsInt32().NotNullable().WithDefaultValue(0);
        }        
    }
}
