/*
 * Wraps the image repository for the rest of the server: inserts, updates, lookups, paging and
 * deletion pass straight through, while SetProtectAsync and UpdatePlateIdAsync each write a single
 * column. It also handles IntegrityCheckCommand by hashing the files of images that have no SHA
 * yet and storing each hash as soon as it is computed.
 */
using System;
using System.Collections.Generic;
using System.Security.Cryptography;
using System.Threading;
using System.Threading.Tasks;
using NLog;
using Pelrarix.Common.Disk;
using Pelrarix.Common.EnvironmentInfo;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Messaging.Commands;
using Pelrarix.plugin.HelixServer.Jobs.Commands;

namespace Pelrarix.plugin.HelixServer.Services.Images
{
    public class ImageService : IImageService, IExecute<IntegrityCheckCommand>
    {
        private readonly IImageRepository _repo;
        private readonly IAppFolderInfo _appFolderInfo;
        private readonly IDiskProvider _diskProvider;
        private readonly Logger _logger;

        public ImageService(IImageRepository repo, IAppFolderInfo appFolderInfo, IDiskProvider diskProvider,
            Logger logger)
        {
            _repo = repo;
            _appFolderInfo = appFolderInfo;
            _diskProvider = diskProvider;
            _logger = logger;
        }

        public async Task<Image> AddAsync(Image newImage)
        {
            var saved = await _repo.InsertAsync(newImage)
                .ConfigureAwait(false);
            return saved;
        }

        public async Task<Image> UpdateAsync(Image image)
        {
            var updated = await _repo.UpdateAsync(image)
                .ConfigureAwait(false);
            return updated;
        }

        public async Task<Image> GetAsync(int id)
        {
            // The cast selects the GetAsync declared on IBasicRepositoryAsync<Image>.
            var image = await ((IBasicRepositoryAsync<Image>)_repo).GetAsync(id)
                .ConfigureAwait(false);
            return image;
        }

        public async Task DeleteAsync(int id)
        {
            await _repo.DeleteAsync(id).ConfigureAwait(false);
        }

        public async Task<PagingSpec<Image>> PagedAsync(PagingSpec<Image> pagingSpec)
        {
            var pp = await _repo.GetPagedAsync(pagingSpec)
                .ConfigureAwait(false);
            return pp;
        }

        public async Task<List<Image>> FindImagesBeforeAsync(DateTime limit)
        {
            var list = await _repo.FindImagesBeforeAsync(limit)
                .ConfigureAwait(false);
            return list;
        }

        public async Task<bool> ExistsAsync(int id)
        {
            var yes = await _repo.ExistsAsync(id)
                .ConfigureAwait(false);
            return yes;
        }

        /// <summary>
        /// Set the protected field for image with id ocrImageId
        /// </summary>
        /// <remarks>The protected field only</remarks>
        /// <param name="ocrImageId">Id of image to modify</param>
        /// <param name="newValue">New protected field value</param>
        public async Task SetProtectAsync(int ocrImageId, bool newValue)
        {
            // A stub carrying only Id and Protected is enough, because SetFieldsAsync writes just
            // the Protected column and leaves the rest of the row untouched.
            var smallimage = new Image {Id = ocrImageId, Protected = newValue};
            await _repo.SetFieldsAsync(smallimage, image => image.Protected).ConfigureAwait(false);
        }

        public async Task UpdatePlateIdAsync(Image image)
        {
            await _repo.SetFieldsAsync(image, m => m.PlateId)
                .ConfigureAwait(false);
        }

        /// <summary>
        /// Seals the images stored without a SHA: the SHA-256 of their file, that shows later whether the file was changed
        /// </summary>
        public void Execute(IntegrityCheckCommand message, CancellationToken cancellationToken)
        {
            // The query returns at most 25000 images, oldest first, so a single run hashes no more
            // than that; the rest are picked up by later runs.
            foreach (var image in _repo.FindImagesWithoutShaAsync().GetAwaiter().GetResult())
            {
                // Cancellation is checked between images; hashes already stored remain.
                if (cancellationToken.IsCancellationRequested)
                    return;
                // Images with no path or a missing file are skipped and keep a null SHA, so they
                // come back on the next run.
                if (image.Path == null || !_diskProvider.FileExists(image.Path))
                    continue;
                // BitConverter gives pairs like "AB-CD-..."; removing the dashes and lowercasing
                // yields 64 hex characters.
                using (var sha = SHA256.Create())
                using (var stream = _diskProvider.OpenReadStream(image.Path))
                    image.SHA = BitConverter.ToString(sha.ComputeHash(stream)).Replace("-", "").ToLowerInvariant();
                // Each hash is written immediately and only the SHA column is updated, so progress
                // survives an interrupted run.
                _repo.SetFieldsAsync(image, i => i.SHA).GetAwaiter().GetResult();
            }
        }
    }
}
