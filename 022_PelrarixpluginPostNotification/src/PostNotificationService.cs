/*
 * Forwards lookups, inserts and deletes of notification settings to the repository unchanged. The
 * plugin uses it to find a reader's endpoint before each message.
 */
using NLog;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Messaging.Events;

namespace Pelrarix.plugin.PostNotification
{
    public interface IPostNotificationService
    {
        PostNotificationModel FindByPlateReaderId(int ID);
        PostNotificationModel Insert(PostNotificationModel model);
        void Delete(int Id);
    }
    public class PostNotificationService : IPostNotificationService
    {
        private readonly IPostNotificationRepository _mirameRepository;
        private readonly IEventAggregator _eventAggregator;
        private readonly Logger _logger;

        public PostNotificationService(IPostNotificationRepository mirameRepository, IEventAggregator eventAggregator, Logger logger)
        {
            _mirameRepository = mirameRepository;
            _eventAggregator = eventAggregator;
            _logger = logger;
        }

        /// <summary>
        /// Returns null when the reader has no settings row, which makes the plugin skip the event;
        /// duplicate rows make it throw.
        /// </summary>
        public PostNotificationModel FindByPlateReaderId(int ID)
        {
            return _mirameRepository.FindByPlateReaderId(ID);
        }

        /// <summary>
        /// Returns whatever the repository's Insert returns for the stored model.
        /// </summary>
        public PostNotificationModel Insert(PostNotificationModel model)
        {
            return _mirameRepository.Insert(model);
        }
        public void Delete(int Id)
        {
            _mirameRepository.Delete(Id);
        }
    }
}
