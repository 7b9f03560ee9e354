/*
 * Schema version 10 creates two related tables in one step. ImageServerConfiguration describes a
 * server and its runner, and MiniserverConfiguration holds numeric thresholds, flags and an output
 * path. Each ImageServerConfiguration row points to a MiniserverConfiguration row through an
 * integer column.
 */
using FluentMigrator;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.Core.Datastore.Migration
{
    [Migration(10)]
    public class AddImageServer : PelrarixMigrationBase
    {

        protected override void MainDbUpgrade()
        {
            // No column here has a default, so every insert must set all seven values, including
            // the launch flag.
            Create.TableForModel("ImageServerConfiguration")
                .WithColumn("Port").AsInt32().NotNullable()
                .WithColumn("LaunchRunner").AsBoolean().NotNullable()
                .WithColumn("ServerAddress").AsString().NotNullable()
                .WithColumn("ServerName").AsString().NotNullable()
                .WithColumn("MiniserverConfigurationId").AsInt32().NotNullable()
                .WithColumn("RunnerName").AsString().NotNullable();

            // Every setting is required and none has a default, and Countries is kept as a single
            // string rather than a child table.
            Create.TableForModel("MiniserverConfiguration")
                .WithColumn("WidthRef").AsInt32().NotNullable()
                .WithColumn("HeightRef").AsInt32().NotNullable()
                .WithColumn("SamePlateDelay").AsInt32().NotNullable()
                .WithColumn("MinCharHeight").AsInt32().NotNullable()
                .WithColumn("MaxCharHeight").AsInt32().NotNullable()
                .WithColumn("MinGlobalConfidence").AsInt32().NotNullable()
                .WithColumn("MinCharacterConfidence").AsInt32().NotNullable()
                .WithColumn("MinNumCharacters").AsInt32().NotNullable()
                .WithColumn("MaxSlopeAngle").AsInt32().NotNullable()
                .WithColumn("GrammarStrict").AsBoolean().NotNullable()
                .WithColumn("BackgroundMode").AsInt32().NotNullable()
                .WithColumn("Countries").AsString().NotNullable()
                .WithColumn("ReadDoubleLine").AsBoolean().NotNullable()
                .WithColumn("AnalyticsComplexity").AsInt32().NotNullable()
                .WithColumn("IRFilterEnabled").AsBoolean().NotNullable()
                .WithColumn("LowContrastPlateSensitivity").AsInt32().NotNullable()
                .WithColumn("WriteToDisk").AsBoolean().NotNullable()
                .WithColumn("OutputPath").AsString().NotNullable();
        }
    }
}
