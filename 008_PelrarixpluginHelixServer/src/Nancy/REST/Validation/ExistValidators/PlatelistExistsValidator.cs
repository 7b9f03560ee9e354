/*
 * FluentValidation rule for a plate list id: null fails, and any other value is cast to int and
 * checked with the plate list service, so a value of another type throws rather than failing.
 */
using FluentValidation.Validators;
using Pelrarix.plugin.HelixServer.Services.Lists;

namespace Pelrarix.plugin.HelixServer.Nancy.REST.Validation.ExistValidators
{
	public class PlatelistExistsValidator : PropertyValidator
	{
		private readonly IPlateListService _plateListService;

		public PlatelistExistsValidator(IPlateListService plateListService) : base("List does not exist")
		{
			_plateListService = plateListService;
		}

		protected override bool IsValid(PropertyValidatorContext context)
		{
			if (context.PropertyValue == null)
			{
				return false;
			}

			return _plateListService.Exists((int)context.PropertyValue);
		}
	}
}
