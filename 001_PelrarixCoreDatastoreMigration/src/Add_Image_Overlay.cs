/*
 * Migration 19 creates an ImageOverlay table with defaults for every column: text values and
 * positions as JSON-style arrays, and fixed font, colour, quality and plate settings. It then
 * gives each HelixPlateReaders row two string columns that hold overlay ids.
 */
using FluentMigrator;
using Pelrarix.Core.Datastore.Converters;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.Core.Datastore.Migration
{
    [Migration(19)]
    public class Add_Image_Overlay : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            Create.TableForModel("ImageOverlay")
                .WithColumn("TextValue").AsString().NotNullable().WithDefaultValue("[\"$timestamp$\"]")
                .WithColumn("TextPosition").AsString().NotNullable().WithDefaultValue("[\"0,0\"]")
                .WithColumn("Font").AsString().NotNullable().WithDefaultValue("Arial,32")
                .WithColumn("Forecolor").AsString().NotNullable().WithDefaultValue("White")
                .WithColumn("Backcolor").AsString().NotNullable().WithDefaultValue("Black")
                .WithColumn("ImageQuality").AsInt32().NotNullable().WithDefaultValue(90)
                .WithColumn("PlateColor").AsString().NotNullable().WithDefaultValue("Red")
                .WithColumn("PlateWidth").AsDouble().NotNullable().WithDefaultValue(0);
            // HelixPlateReaders exists only after migration 18 renames VaxALPR, so this step
            // depends on 18 running first; both id columns start as the empty array "[]".
            Alter.Table("HelixPlateReaders").AddColumn("OCRImageOverlayId").AsString().NotNullable().WithDefaultValue("[]");
            Alter.Table("HelixPlateReaders").AddColumn("EnvironmentImageOverlayId").AsString().NotNullable().WithDefaultValue("[]");
        }
    }
}
