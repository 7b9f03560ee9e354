using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.plugin.HelixServer.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Images
{
    public class ImageRepository : BasicRepository<Image>, IImageRepository
    {
        public ImageRepository(IHelixDatabase db, IEventAggregator eventAggregator) : base(db, eventAggregator)
        {
        }

        /// <summary>
        /// Whether an image exists
        /// </summary>
        /// <param name="id">Id of image to look for</param>
        /// <returns>whether image exists</returns>
        public async Task<bool> ExistsAsync(int id)
        {
            int rows = await DataMapper.Query<Image>()
                .Where(p => p.Id == id)
                .GetRowCountAsync()
                .ConfigureAwait(false);
            return rows == 1;
        }

        /// <summary>
        /// Return images before date
        /// </summary>
        public async Task<List<Image>> FindImagesBeforeAsync(DateTime limit)
        {
            var candidates = await Query
                .Where(c => c.Timestamp < limit && c.Protected == false)
                .OrderBy(c => c.Timestamp)
                .Page(1, 25000)
                .ToListAsync(600)
                .ConfigureAwait(false);
            return candidates;
        }


        /// <summary>
        /// Return the images whose SHA is not set yet
        /// </summary>
        public Task<List<Image>> FindImagesWithoutShaAsync()
        {
            return Query.Where(c => c.SHA == null).OrderBy(c => c.Timestamp).Page(1, 25000).ToListAsync(600);
        }
    }
}
