/*
 * Schema version 9 adds a LevenshteinDistance integer column, defaulting to 2, to
 * CallavanCDAScenario, which must already exist when this runs.
 */
using FluentMigrator;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.Core.Datastore.Migration
{
    [Migration(9)]
    public class ModifyCallavanCDAAddDistance : PelrarixMigrationBase
    {

        protected override void MainDbUpgrade()
        {
            Alter.Table("CallavanCDAScenario")
                .AddColumn("LevenshteinDistance").AsInt32().WithDefaultValue(2);
        }
    }
}
