/*
 * Adds a required integer RoiId column to Cameras; the default of 0 gives existing camera rows a
 * value.
 */
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
    [FluentMigrator.Migration(37)]
    public class AddRoiId : Pelrarix.Core.Datastore.Migration.Framework.PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            Alter.Table("Cameras").AddColumn("RoiId").AsInt32().NotNullable().WithDefaultValue(0);
        }
    }
}
