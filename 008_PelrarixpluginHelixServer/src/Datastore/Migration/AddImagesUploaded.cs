/*
 * Migration 20 adds an indexed ImagesUploaded integer to Plates; existing rows, and new rows given
 * no value, start at 0.
 */
using Pelrarix.Core.Datastore.Migration.Framework;
using FluentMigrator;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
    [Migration(20)]
    public class AddImagesUploaded : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            Alter.Table("Plates")
                .AddColumn("ImagesUploaded").AsInt32().Indexed().WithDefaultValue(0);
        }        
    }
}
