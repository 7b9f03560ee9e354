/*
 * Migration 47 adds non-null Description and Comments text columns to Authorizations, defaulting
 * to empty strings so existing rows satisfy the constraint.
 */
using FluentMigrator;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
    [Migration(47)]
    public class AddCommentsAndDescription : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
	        Alter.Table("Authorizations")
				.AddColumn("Description").AsString().NotNullable().WithDefaultValue("")
				.AddColumn("Comments").AsString().NotNullable().WithDefaultValue("");
        }
    }
}
