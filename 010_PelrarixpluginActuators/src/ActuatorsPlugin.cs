/*
 * Fires hardware actuators in response to plate events. For an authorized or blacklisted plate it
 * loads the associations stored for the reporting plate reader and keeps those whose EventType
 * matches the event. For each actuator id listed in them, it loads the actuator, picks the
 * IController class whose name equals the actuator's Type and builds it through the service
 * factory. It then calls Trigger. Each id runs in its own try block, so a missing actuator or
 * controller is logged and the remaining ids are still handled. The start event registers the
 * table mappings for both stored models.
 */
using System;
using System.Linq;

using NLog;

using Pelrarix.Common;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.LifeCycle;
using Pelrarix.Core.Messaging;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.Core.PlateReaders.Events;
using Pelrarix.plugin.Actuators.Controllers;

namespace Pelrarix.plugin.Actuators
{
    /// <summary>
    ///     Actuators plugin class
    /// </summary>
    public class ActuatorsPlugin : IHandle<PluginStartEvent>,
        IHandle<PluginStopEvent>,
        IHandle<PlateAuthorizedEvent>,
        IHandle<PlateBlacklistEvent>
    {
        private readonly IActuatorService _actuatorService;
        private readonly IActuatorPlateReaderService _actuatorPlateReaderService;
        private readonly Logger _logger;
        /// <summary>
        /// Used both to list the IController implementations and to build the one an actuator's
        /// Type selects.
        /// </summary>
        private readonly IServiceFactory _serviceFactory;

        /// <summary>
        ///     Default constructor
        /// </summary>
        /// <param name="serviceFactory">Service factory</param>
        /// <param name="actuatorService">Actuator service</param>
        /// <param name="actuatorPlateReaderService">Association service</param>
        /// <param name="logger">Logger</param>
        public ActuatorsPlugin(
            IServiceFactory serviceFactory,
            IActuatorService actuatorService,
            IActuatorPlateReaderService actuatorPlateReaderService,
            Logger logger)
        {
            _actuatorService = actuatorService;
            _serviceFactory = serviceFactory;
            _actuatorPlateReaderService = actuatorPlateReaderService;
            _logger = logger;
        }

        //------------------------------------------------------
        //
        //  IHandle<PlateAuthorizedEvent> Implementation
        //
        //------------------------------------------------------
        /// <inheritdoc/>
        public void Handle(PlateAuthorizedEvent message)
        {
            // An empty association table gives Count 0, so the handler returns before logging or
            // looking anything up.
            if (!_actuatorPlateReaderService.Any())
            {
                return;
            }
            
            _logger.Info("Authorized plate {0} on ID {1}", message.Plate.PlateNumber, message.PlateReaderId);
            // Only this reader's associations with EventType Authorized are used. The ids in each
            // association are triggered in list order, so an id listed twice is triggered twice.
            foreach (var actuatorPlateReader in _actuatorPlateReaderService
                                                    .GetByPlateReaderId(message.PlateReaderId)
                                                    .Where(x=>x.EventType==ActuatorType.Authorized)
                                                    .ToList())
            {
                foreach (int actuatorId in actuatorPlateReader.ActuatorIds)
                {
                    try
                    {
                        // The handler is synchronous, so it blocks until the async lookup
                        // finishes.
                        Actuator actuator = _actuatorService.GetAsync(actuatorId).GetAwaiter().GetResult();
                        // A null result is logged as a wrong actuator id for this reader, and
                        // nothing is triggered.
                        if (actuator != null)
                        {
                            // Matches class names ignoring case, so Type "axiscontroller" selects
                            // AxisController. Single throws InvalidOperationException when no
                            // class name matches, or more than one does, which includes a null
                            // Type.
                            Type actuatorControllerType =
                                _serviceFactory.GetImplementations(typeof(IController))
                                    .Single(s => s.Name.Equals(actuator.Type, StringComparison.InvariantCultureIgnoreCase));

                            // The "as" cast yields null when the built object is not an
                            // IController, which the else branch logs.
                            IController actuatorController = _serviceFactory.Build(actuatorControllerType) as IController;

                            if (actuatorController != null)
                            {
                                // A false result is only logged; the trigger is not retried.
                                if (actuatorController.Trigger(actuator))
                                {
                                    _logger.Info("Triggering channel {0} on actuator {1}",
                                      actuator.Channel, actuator.Id);

                                }
                                else
                                {
                                    _logger.Warn("Couldn't initializing controller {0}",
                                        actuator.Id);
                                }
                            }
                            else
                            {
                                _logger.Warn("Couldn't create controller {0}", actuator.Id);
                            }
                        }
                        else
                        {
                            _logger.Warn("Wrong actuator ID ({0}) set for PlateReaderId ({1})",
                            actuatorId, message.PlateReaderId);
                        }

                    }
                    catch (ModelNotFoundException ex)
                    {
                        // Logged, and the loop goes on to the next actuator id.
                        _logger.Warn("Item not found: " + ex.Message, ex);
                    }
                    catch (InvalidOperationException ex)
                    {
                        // Catches Single's failure to find exactly one controller; any other
                        // exception type leaves the handler and skips the remaining ids.
                        _logger.Warn("No single controller found for actuator {0}: {1}", actuatorId, ex.Message);
                    }
                }
            }
        }

        //------------------------------------------------------
        //
        //  IHandle<PluginStopEvent> Implementation
        //
        //------------------------------------------------------
        /// <inheritdoc/>
        public void Handle(PluginStopEvent message)
        {
        }

        //------------------------------------------------------
        //
        //  IHandle<PluginStartEvent> Implementation
        //
        //------------------------------------------------------
        /// <inheritdoc/>
        public void Handle(PluginStartEvent message)
        {
            //Register database tables
            TableMapping.Map();
        }

        //------------------------------------------------------
        //
        //  IHandle<PlateBlacklistEvent> Implementation
        //
        //------------------------------------------------------

        /// <inheritdoc/>
        public void Handle(PlateBlacklistEvent message)
        {
            // Logged for every blacklisted plate, even when the reader has no associations.
            _logger.Info("Blacklisted plate {0} on ID {1}", message.Plate.PlateNumber, message.PlateReaderId);
            // Same per-actuator flow as the authorized handler, limited to associations whose
            // EventType is Blacklist.
            foreach (var actuatorPlateReader in _actuatorPlateReaderService
                                                    .GetByPlateReaderId(message.PlateReaderId)
                                                    .Where(x => x.EventType == ActuatorType.Blacklist))
            {
                foreach (int actuatorId in actuatorPlateReader.ActuatorIds)
                {
                    try
                    {
                        // Blocks on the async lookup because the handler is synchronous.
                        Actuator actuator = _actuatorService.GetAsync(actuatorId).GetAwaiter().GetResult();
                        if (actuator != null)
                        {
                            // Type must name exactly one controller class, ignoring case.
                            // Otherwise Single throws and the catch below logs it.
                            Type actuatorControllerType =
                                _serviceFactory.GetImplementations(typeof(IController))
                                    .Single(s => s.Name.Equals(actuator.Type, StringComparison.InvariantCultureIgnoreCase));

                            // Null when the built object is not an IController.
                            IController actuatorController = _serviceFactory.Build(actuatorControllerType) as IController;

                            if (actuatorController != null)
                            {
                                if (actuatorController.Trigger(actuator))
                                {
                                    _logger.Info("Triggering channel {0} on actuator {1}",
                                      actuator.Channel, actuator.Id);

                                }
                                else
                                {
                                    _logger.Warn("Couldn't initializing controller {0}",
                                        actuator.Id);
                                }
                            }
                            else
                            {
                                _logger.Warn("Couldn't create controller {0}", actuator.Id);
                            }
                        }
                        else
                        {
                            _logger.Warn("Wrong actuator ID ({0}) set for PlateReaderId ({1})",
                            actuatorId, message.PlateReaderId);
                        }

                    }
                    catch (ModelNotFoundException ex)
                    {
                        // Logged, and the next actuator id is still processed.
                        _logger.Warn("Item not found: " + ex.Message, ex);
                    }
                    catch (InvalidOperationException ex)
                    {
                        // Covers no match, or several matches, between controller class names and
                        // actuator.Type.
                        _logger.Warn("No single controller found for actuator {0}: {1}", actuatorId, ex.Message);
                    }
                }
            }
        }
    }
}
