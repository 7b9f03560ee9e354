/*
 * Adds storage for Arquero systems as version 15. One table keeps each system's address and port,
 * and the other pairs a VaxID with an ArqueroSystemId and holds per-link buffer and image-count
 * settings.
 */
using FluentMigrator;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.Core.Datastore.Migration
{
    /// <summary>
    /// This migration creates the tables ArqueroSystems and VaxALPR_Arquero and
    /// adds the buffer and environment image columns to VaxALPR_Arquero
    /// </summary>
    [FluentMigrator.Migration(15)]
    public class AddArquero : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            
            Create.TableForModel("ArqueroSystems")
                .WithColumn("IPAddress").AsString().NotNullable()
                .WithColumn("PortNumber").AsInt32().NotNullable();
        
            Create.TableForModel("VaxALPR_Arquero")
                .WithColumn("VaxID").AsInt32().NotNullable()
                .WithColumn("ArqueroSystemId").AsInt32().NotNullable();
            
            // These columns are added in a separate Alter after the table exists, each defaulting
            // to 0 so rows inserted without them still get a value.
            Alter.Table("VaxALPR_Arquero")
            .AddColumn("Prebuffer").AsInt32().WithDefaultValue("0")
            .AddColumn("Postbuffer").AsInt32().WithDefaultValue("0")
            .AddColumn("EnvironmentImagesNumber").AsInt32().WithDefaultValue("0");
        }
    }
}
