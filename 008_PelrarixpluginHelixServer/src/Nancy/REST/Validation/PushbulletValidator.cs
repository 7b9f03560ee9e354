/*
 * Checks the Pushbullet settings of a whole user resource. A user with no API key passes;
 * otherwise the licence must include the Pushbullet feature, the key must fetch a device list, and
 * every selected device must appear in that list by iden.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using FluentValidation.Validators;
using Pelrarix.Common.Extensions;
using Pelrarix.Common.Licensing;
using Pelrarix.plugin.HelixServer.API.Users;
using Pelrarix.plugin.HelixServer.Services.Pushbullet;

namespace Pelrarix.plugin.HelixServer.Nancy.REST.Validation
{
    public class PushbulletValidator : PropertyValidator
    {
        private readonly ILicenseChecker _licenseChecker;
        private readonly IPushbulletService _pushService;


        public PushbulletValidator(IPushbulletService pushService, ILicenseChecker licenseChecker) : base("Invalid pushbullet configuration")
        {
            _pushService = pushService;
            _licenseChecker = licenseChecker;
        }

        protected override bool IsValid(PropertyValidatorContext context)
        {
            UserResource user = context.PropertyValue as UserResource;

            if (user == null)
            {
                return false;
            }

            // A null, empty or whitespace key skips every later check.
            if (user.PushbulletApiKey.IsNullOrWhiteSpace())
            {
                return true;
            }

            if (!_licenseChecker.CheckFeature(LicenseFeatureEnum.PushBullet))
            {
                return false;
            }

            //Now check if Api key is valid and _selected devices are in available devices
            try
            {
                // Devices are fetched before the selection is examined, so a key whose lookup
                // throws fails even when no device is selected.
                List<PushbulletDevice> actualDevices =  _pushService.GetDevices(user.PushbulletApiKey).GetAwaiter().GetResult();

                if (user.SelectedPushbulletDevices == null || user.SelectedPushbulletDevices.Count == 0)
                {
                    return true;
                }

                // User has Pushbullet selected _selected devices, but actualDevices are null (Cannot get devices from Pushbullet API)
                if (actualDevices == null)
                {
                    return false;
                }


                // Each selected device needs an actual device with an equal iden, and a single
                // unmatched iden fails the whole user.
                if (user.SelectedPushbulletDevices.Any(userSelectedDevice => !actualDevices.Any(d => d.iden.Equals(userSelectedDevice.iden))))
                {
                    return false;
                }


            }
            catch (Exception)
            {
                // Any exception from the lookup or the comparisons counts as invalid.
                return false;
            }

            return true;
        }
    }
}
