/*
 * Migration 31 creates three tables: PlateSanctions, Sanctions and CameraSanctions. Column names
 * come from nameof on the model properties, so they match the models at build time. Renaming a
 * property later changes what this migration creates on a fresh database, but not on one that is
 * already migrated.
 */
using FluentMigrator;
using Pelrarix.Core.Datastore.Migration.Framework;
using Pelrarix.plugin.HelixServer.ImageProcessor.Sanctions.Models;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{

    [Migration(31)]
    public class AddSanctions : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            Create
                .TableForModel("PlateSanctions")
                    .WithColumn(nameof(PlateSanction.UserId)).AsString().NotNullable()
                    .WithColumn(nameof(PlateSanction.PlateId)).AsInt32().NotNullable().Indexed()
                    .WithColumn(nameof(PlateSanction.ImageIds)).AsString().NotNullable()
                    .WithColumn(nameof(PlateSanction.SanctionId)).AsInt32().Nullable().Indexed()
                    .WithColumn(nameof(PlateSanction.CancellationId)).AsInt32().Nullable().Indexed()
                    .WithColumn(nameof(PlateSanction.ExportedOn)).AsDateTime().Nullable().Indexed()
                    .WithColumn(nameof(PlateSanction.CreatedOn)).AsDateTime().NotNullable().Indexed()
                    .WithColumn(nameof(PlateSanction.CaseFile)).AsString().NotNullable().Indexed();

            Create
                .TableForModel("Sanctions")
                    .WithColumn(nameof(Sanction.ShortDescription)).AsString().NotNullable()
                    .WithColumn(nameof(Sanction.Type)).AsInt32().NotNullable()
                    .WithColumn(nameof(Sanction.Trigger)).AsInt32().NotNullable()
                    .WithColumn(nameof(Sanction.PenaltyMoney)).AsDouble().NotNullable()
                    .WithColumn(nameof(Sanction.Description)).AsString().NotNullable()
                    .WithColumn(nameof(Sanction.Rule)).AsString().NotNullable()
                    .WithColumn(nameof(Sanction.Article)).AsString().NotNullable()
                    .WithColumn(nameof(Sanction.Section)).AsString().Nullable()
                    .WithColumn(nameof(Sanction.Subsection)).AsString().Nullable()
                    .WithColumn(nameof(Sanction.BehaviorNumber)).AsString().Nullable()
                    .WithColumn(nameof(Sanction.PenaltyPoints)).AsInt32().NotNullable()
                    .WithColumn(nameof(Sanction.LegalText)).AsString().NotNullable();


            Create
                .TableForModel("CameraSanctions")
                    .WithColumn(nameof(CameraSanctions.CameraId)).AsInt32().NotNullable()
                    .WithColumn(nameof(CameraSanctions.SanctionIds)).AsString().NotNullable().WithDefaultValue("[]");


        }
    }
}
