/*
 * Schema version 3 creates the VaxALPR table, which version 8 later extends with buffer and
 * image-count columns.
 */
using FluentMigrator;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.Core.Datastore.Migration
{
    [Migration(3)]
    public class AddVaxALPR : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            Create.TableForModel("VaxALPR")
                .WithColumn("VaxID").AsInt32().NotNullable()
                .WithColumn("HelixSystemId").AsInt32().NotNullable()
                .WithColumn("AgentLogin").AsString().NotNullable().WithDefaultValue("admin")
                .WithColumn("FineLegalCode").AsString().NotNullable()
                .WithColumn("ReportType").AsInt32().NotNullable().WithDefaultValue(2);
        }
    }
}
