/*
 * Migration 48 adds Crosstime and MaxSearchTime to Aforos, with MaxSearchTime defaulting to
 * 24*60*60 = 86400. It also adds a 64-bit CrossTime and a HasExit flag defaulting to 0 to Plates.
 */
using FluentMigrator;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
	[Migration(48)]
	public class AddCrossPlate : PelrarixMigrationBase
	{
		protected override void MainDbUpgrade()
		{
			Alter.Table("Aforos")
			    .AddColumn("Crosstime").AsInt32().NotNullable().WithDefaultValue(0)
			    .AddColumn("MaxSearchTime").AsInt32().NotNullable().WithDefaultValue(24*60*60);

			Alter.Table("Plates")
			    .AddColumn("CrossTime").AsInt64().NotNullable().WithDefaultValue(0)
			    .AddColumn("HasExit").AsInt32().NotNullable().WithDefaultValue(0); // 0 false, 1 true
		}
	}
}
