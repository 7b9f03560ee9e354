/*
 * Schema version 46 creates the PendingPlatesMC table, which holds an action per plate with its
 * status, an external response code, the camera, plate number and image, and the creation and
 * last-attempt times.
 */
using System;
using FluentMigrator;
using FluentMigrator.Runner;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
    [Migration(46)]
    public class CreateTablePendingPlatesMC : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            // The unique PlateId allows at most one row per plate, and Status is indexed so rows
            // can be looked up by status; Date and Time are stored as strings, apart from the
            // DateTime columns.
            Create.TableForModel("PendingPlatesMC")
               .WithColumn("PlateId").AsInt32().NotNullable().Unique()
               .WithColumn("Action").AsString().NotNullable()
               .WithColumn("Status").AsInt32().NotNullable().Indexed()
               .WithColumn("ResponsCodeExt").AsInt32().NotNullable()
               .WithColumn("CameraId").AsInt32().NotNullable()
               .WithColumn("PlateNumber").AsString().NotNullable()
               .WithColumn("ImageId").AsInt32().NotNullable()
               .WithColumn("Date").AsString().NotNullable()
               .WithColumn("Time").AsString().NotNullable()
               .WithColumn("CreationDate").AsDateTime().NotNullable()
               .WithColumn("LastAttemp").AsDateTime();
        }
    }
}
