/*
 * FluentValidation rule where a null zone id passes, leaving the property optional, while any
 * other value is cast to int and must exist in the zone service.
 */
using FluentValidation.Validators;
using Pelrarix.plugin.HelixServer.Services.Zones;

namespace Pelrarix.plugin.HelixServer.Nancy.REST.Validation.ExistValidators
{
	public class ZoneExistsValidator : PropertyValidator
	{
		private readonly IZoneService _zoneService;

		public ZoneExistsValidator(IZoneService zoneService) : base("Zone does not exist")
		{
			_zoneService = zoneService;
		}

		protected override bool IsValid(PropertyValidatorContext context)
		{
			if (context.PropertyValue == null)
			{
				return true;
			}

			return _zoneService.Exists((int)context.PropertyValue);
		}
	}
}
