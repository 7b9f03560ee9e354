/*
 * Schema version 8 adds three integer columns to VaxALPR. FluentMigrator applies versions in
 * ascending order, so the table from version 3 already exists when this runs.
 */
using FluentMigrator;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.Core.Datastore.Migration
{
    [Migration(8)]
    public class AddVaxALPREnvironmentImages : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            Alter.Table("VaxALPR")
                .AddColumn("Prebuffer").AsInt32().WithDefaultValue("0")
                .AddColumn("Postbuffer").AsInt32().WithDefaultValue("0")
                .AddColumn("EnvironmentImagesNumber").AsInt32().WithDefaultValue("0");
        }
    }
}
