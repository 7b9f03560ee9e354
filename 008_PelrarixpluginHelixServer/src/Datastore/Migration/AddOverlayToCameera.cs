/*
 * Schema version 41 adds a nullable OverlayInfo text column to the Cameras table, so existing
 * cameras start with null.
 */
using System;
using FluentMigrator;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
    [Migration(41)]
    public class AddOverlayToCameera : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            Alter.Table("Cameras")
                .AddColumn("OverlayInfo").AsString().Nullable();
        }
    }

}
