/*
 * Schema version 4 creates the SkiData table. Each row holds a VialId, a port number and a delay,
 * all required integers with no defaults.
 */
using FluentMigrator;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.Core.Datastore.Migration
{
    [Migration(4)]
    public class AddSkidata : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            Create.TableForModel("SkiData")
                .WithColumn("VialId").AsInt32().NotNullable()
                .WithColumn("PortNumber").AsInt32().NotNullable()
                .WithColumn("Delay").AsInt32().NotNullable();
        }
    }
}
