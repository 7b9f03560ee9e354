/*
 * Async image operations: add, update, get, delete and paging. It also offers a date-limit lookup,
 * an existence check, setting the protect flag through an OCR image id, and updating an image's
 * plate id.
 */
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using Pelrarix.Core.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Images
{
    public interface IImageService
    {
        Task<Image> AddAsync(Image newImage);
        Task<Image> UpdateAsync(Image image);
        Task<Image> GetAsync(int id);
        Task DeleteAsync(int id);
        Task<PagingSpec<Image>> PagedAsync(PagingSpec<Image> pagingSpec);
        Task<List<Image>> FindImagesBeforeAsync(DateTime limit);
        Task<bool> ExistsAsync(int id);
        Task SetProtectAsync(int ocrImageId, bool newValue);
        Task UpdatePlateIdAsync(Image image);
    }
}
