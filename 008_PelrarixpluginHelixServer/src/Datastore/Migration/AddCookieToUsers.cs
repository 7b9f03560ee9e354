/*
 * Migration 50 adds a nullable Cookie text column to Users, so existing rows simply hold null.
 */
using System;
using FluentMigrator;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
	[Migration(50)]
	public class AddCookieToUsers : PelrarixMigrationBase
	{
		protected override void MainDbUpgrade()
		{
			Alter.Table("Users")
			    .AddColumn("Cookie").AsString().Nullable();
		}
	}
}
