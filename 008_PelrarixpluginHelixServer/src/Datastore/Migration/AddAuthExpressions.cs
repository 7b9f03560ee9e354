/*
 * Creates the AuthExpressions table and links Schedules to it through an AuthExpressionIds list
 * column.
 */
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
    [FluentMigrator.Migration(33)]
    public class AddAuthExpressions : Pelrarix.Core.Datastore.Migration.Framework.PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            Create.TableForModel("AuthExpressions")
                .WithColumn("RegExpression").AsString().NotNullable()
                .WithColumn("Description").AsString().NotNullable();

            // The "[]" default gives existing schedules an empty JSON list, so the non-nullable
            // column holds for them.
            Alter.Table("Schedules")
                .AddColumn("AuthExpressionIds").AsString().NotNullable().WithDefaultValue("[]");
        }
    }
}
