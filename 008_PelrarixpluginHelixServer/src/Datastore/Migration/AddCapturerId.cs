/*
 * Migration 19 adds a nullable CapturerId string to Cameras and an indexed ReplicationId integer
 * to Plates, whose existing rows take the default 0.
 */
using System;
using Pelrarix.Core.Datastore.Migration.Framework;
using FluentMigrator;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
    [Migration(19)]
    public class AddCapturerId : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            Alter.Table("Cameras")
                .AddColumn("CapturerId").AsString().Nullable();
            Alter.Table("Plates")
                .AddColumn("ReplicationId").AsInt32().Indexed().WithDefaultValue(0);
        }        
    }
}
