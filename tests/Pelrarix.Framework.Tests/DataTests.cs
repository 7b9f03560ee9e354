using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using System.Threading.Tasks;
using FluentMigrator;
using Marr.Data;
using Marr.Data.Mapping;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Datastore.Extensions;
using Pelrarix.Core.Datastore.Migration.Framework;
using Xunit;

namespace Pelrarix.Framework.Tests.Data
{
    public class Probe : NoDeleteModelBase
    {
        public string Name { get; set; }
        public List<int> Tags { get; set; }
        public bool Flag { get; set; }
        public DateTime TakenOn { get; set; }
        public int ParentId { get; set; }
        public LazyLoaded<Probe> Parent { get; set; }
    }

    [Migration(1)]
    public class CreateProbes : PelrarixMigrationBase
    {
        protected override void MainDbUpgrade()
        {
            Create.TableForModel("Probes")
                .WithColumn("Name").AsString()
                .WithColumn("Tags").AsString()
                .WithColumn("Flag").AsInt32()
                .WithColumn("TakenOn").AsDateTime()
                .WithColumn("ParentId").AsInt32()
                .WithColumn("Active").AsInt32()
                .WithColumn("DeletedOn").AsDateTime().Nullable();
        }
    }

    public class ProbeRepository : BasicRepository<Probe>
    {
        public ProbeRepository(IDatabase database) : base(database, null)
        {
        }

        public List<Probe> Find(Expression<Func<Probe, bool>> filter)
        {
            return Query.Where(filter).OrderBy(p => p.Id).ToList();
        }
    }

    public class NoDeleteProbeRepository : NoDeleteBasicRepository<Probe>
    {
        public NoDeleteProbeRepository(IDatabase database) : base(database, null)
        {
        }
    }

    /// <summary>Repositories over a plug-in database made and migrated by the framework (as 008 makes its own).</summary>
    public class DataTests
    {
        private static readonly Lazy<IDatabase> Database = new Lazy<IDatabase>(() =>
        {
            TestDb.Drop("pelrarix_fw_data");
            new FluentMappings(true).Entity<Probe>().RegisterModel("Probes").Relationship().HasOne(p => p.Parent, p => p.ParentId);
            return new DbFactory().Create(TestDb.Builder("pelrarix_fw_data"), MigrationType.Auto, "Pelrarix.Framework.Tests.Data", "Pelrarix.Framework.Tests", "Probes");
        });

        private readonly ProbeRepository _repository = new ProbeRepository(Database.Value);

        private Probe Add(string name, params int[] tags)
        {
            return _repository.Insert(new Probe { Name = name, Tags = tags.ToList(), TakenOn = DateTime.UtcNow });
        }

        [Fact]
        public async Task Repository_inserts_reads_updates_and_deletes()
        {
            var taken = new DateTime(2020, 5, 1, 10, 30, 0, DateTimeKind.Utc);
            var probe = _repository.Insert(new Probe { Name = "crud", Tags = new List<int> { 1, 2 }, Flag = true, TakenOn = taken });

            var read = await _repository.GetAsync(probe.Id);
            Assert.Equal(new[] { 1, 2 }, read.Tags);
            Assert.True(read.Flag);
            Assert.Equal(taken, read.TakenOn);
            Assert.Equal(DateTimeKind.Utc, read.TakenOn.Kind);

            read.Name = "crud2";
            read.Flag = false;
            _repository.Update(read);
            read.Name = "not written";
            read.Tags = new List<int> { 9 };
            await _repository.SetFieldsAsync(read, p => p.Tags);
            var updated = _repository.Get(probe.Id);
            Assert.Equal("crud2", updated.Name);
            Assert.False(updated.Flag);
            Assert.Equal(new[] { 9 }, updated.Tags);

            await _repository.DeleteAsync(probe.Id);
            Assert.Throws<ModelNotFoundException>(() => _repository.Get(probe.Id));
        }

        [Fact]
        public void No_delete_repository_keeps_the_row_marked_inactive()
        {
            var probe = Add("kept");

            new NoDeleteProbeRepository(Database.Value).Delete(probe.Id);

            var kept = _repository.Get(probe.Id);
            Assert.False(kept.Active);
            Assert.NotNull(kept.DeletedOn);
        }

        [Fact]
        public void Filters_match_wildcards_json_lists_and_given_ids()
        {
            var a = Add("WX1234AB", 3, 4);
            var b = Add("WX12C4", 4);
            var c = Add("QWX99", 30);
            var mine = new List<int> { a.Id, b.Id, c.Id };
            Expression<Func<Probe, bool>> strict = p => p.Name.StrictContains("WX12_4%");

            Assert.Equal(new[] { a.Id, b.Id, c.Id }, _repository.Find(p => p.Name.Contains("WX") && mine.Contains(p.Id)).Select(p => p.Id));
            Assert.Equal(new[] { a.Id, b.Id }, _repository.Find(p => mine.Contains(p.Id)).Where(strict.Compile()).Select(p => p.Id));
            Assert.Equal(new[] { a.Id, b.Id }, _repository.Find(strict).Where(p => mine.Contains(p.Id)).Select(p => p.Id));
            Assert.Equal(new[] { a.Id }, _repository.Find(p => p.Tags.Contains(3) && mine.Contains(p.Id)).Select(p => p.Id));
            Assert.Equal(new[] { b.Id }, _repository.Find(p => p.Tags.Contains(4) && p.Id != a.Id && mine.Contains(p.Id)).Select(p => p.Id));
            Assert.Equal(new[] { c.Id }, _repository.Find(p => !(p.Flag == false) || p.Name == "QWX99").Select(p => p.Id));
        }

        [Fact]
        public async Task Paging_filters_counts_sorts_and_takes_one_page()
        {
            var names = new[] { "page-b", "page-d", "page-a", "page-c", "page-e" };
            foreach (var name in names) Add(name);

            var page = await _repository.GetPagedAsync(new PagingSpec<Probe>
            {
                Page = 2,
                PageSize = 2,
                SortKey = "name",
                SortDirection = SortDirection.Descending,
                FilterExpression = p => p.Name.StrictContains("page-_")
            });

            Assert.Equal(5, page.TotalRecords);
            Assert.Equal(new[] { "page-c", "page-b" }, page.Records.Select(p => p.Name));
        }

        [Fact]
        public void Lazy_relation_loads_the_parent_on_first_use()
        {
            var parent = Add("parent");
            var child = _repository.Insert(new Probe { Name = "child", ParentId = parent.Id, Tags = new List<int>() });

            Assert.Equal("parent", _repository.Get(child.Id).Parent.Value.Name);
            Assert.Null(_repository.Get(parent.Id).Parent.Value);
        }
    }
}
