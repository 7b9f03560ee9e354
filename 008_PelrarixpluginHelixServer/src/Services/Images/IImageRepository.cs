/*
 * Image storage contract over the shared async repository. It adds lookups of images before a date
 * limit and of images without a SHA value, plus an existence check by id.
 */
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using Pelrarix.Core.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Images
{
    public interface IImageRepository : IBasicRepositoryAsync<Image>
    {
        Task<List<Image>> FindImagesBeforeAsync(DateTime limit);

        Task<bool> ExistsAsync(int id);

        Task<List<Image>> FindImagesWithoutShaAsync();
    }
}
