/*
 * FluentValidation rule requiring every id in a List<int> property to name an existing schedule.
 */
using System.Collections.Generic;
using FluentValidation.Validators;
using Pelrarix.Core.Datastore;
using Pelrarix.plugin.HelixServer.Services.Schedules;

namespace Pelrarix.plugin.HelixServer.Nancy.REST.Validation.ExistValidators
{
  public class ScheduleArrayValidator : PropertyValidator
  {
    private readonly IScheduleService _scheduleService;

    public ScheduleArrayValidator(IScheduleService scheduleService) : base("Schedule does not exist")
    {
      _scheduleService = scheduleService;
    }

    protected override bool IsValid(PropertyValidatorContext context)
    {
      // Any other type, including an int[], makes the as-cast return null and fails; an empty list
      // passes.
      var idList = context.PropertyValue as List<int>;

      if (idList == null)
      {
        return false;
      }

      if (idList.Count == 0)
      {
        return true;
      }

      // Each id is loaded synchronously, and a null result or ModelNotFoundException fails on the
      // first missing id. Duplicate ids are looked up again.
      foreach (var id in idList)
      {
        try
        {
          if (_scheduleService.GetAsync(id).GetAwaiter().GetResult() == null)
          {
            return false;
          }
        }
        catch (ModelNotFoundException)
        {
          return false;
        }
      }

      return true;
    }
  }
}
