/*
 * Schema version 45 replaces the trigram GIN index on Plates.PlateNumber with a newly named one,
 * and runs only on PostgreSQL.
 */
using FluentMigrator;
using Pelrarix.Core.Datastore.Migration.Framework;

namespace Pelrarix.plugin.HelixServer.Datastore.Migration
{
    [Migration(45)]
    public class CreateGinIndex : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            // The new index is built before the old one is dropped, so PlateNumber stays indexed
            // throughout; gin_trgm_ops needs the pg_trgm extension.
            IfDatabase("postgres").Execute.Sql("CREATE INDEX ix_plates_platenumber_gin2 ON public.\"Plates\" USING gin (\"PlateNumber\" COLLATE pg_catalog.\"default\" gin_trgm_ops) TABLESPACE pg_default;");
            // IF EXISTS lets the drop succeed where the older index was never created.
            IfDatabase("postgres").Execute.Sql("DROP INDEX IF EXISTS ix_plates_platenumber_gin;");
        }
    }
}
