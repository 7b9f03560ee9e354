/*
 * Schema version 44 adds optional identification and remarks columns to Cameras, and two optional
 * text columns to Sanctions for complaint origin and non-notification cause.
 */
using System;
using FluentMigrator;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
    [Migration(44)]
    public class AddNSerieMarcaModeloToCameraComplaintOrigen : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            // Every column here is nullable with a null default, so cameras already stored need no
            // backfill.
            Alter.Table("Cameras")
                .AddColumn("SerialNumber").AsString().Nullable().WithDefaultValue(null)
                .AddColumn("Brand").AsString().Nullable().WithDefaultValue(null)
                .AddColumn("Model").AsString().Nullable().WithDefaultValue(null)
                .AddColumn("Remarks").AsString().Nullable().WithDefaultValue(null);

            // Existing sanctions start with null in both new columns.
            Alter.Table("Sanctions")
                .AddColumn("ComplaintOrigin").AsString().Nullable().WithDefaultValue(null)
                .AddColumn("NonNotificationCause").AsString().Nullable().WithDefaultValue(null);
        }
    }
}
