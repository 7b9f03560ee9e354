/*
 * Defines the user object exchanged over the REST API and extension methods that convert between
 * it and the User model. Outbound mapping blanks the password and, unless the caller is allowed to
 * see them, the API and Pushbullet keys. Inbound mapping builds an active User from the submitted
 * fields.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Pelrarix.plugin.HelixServer.Nancy.REST;
using Pelrarix.plugin.HelixServer.Services.Authentication;
using Pelrarix.plugin.HelixServer.Services.Pushbullet;

namespace Pelrarix.plugin.HelixServer.API.Users
{
  public class UserResource : RestResource
  {
    public string Username { get; set; }
    public string Password { get; set; }
    public bool RememberMe { get; set; }
    public List<string> Claims { get; set; }
    public string Email { get; set; }
    public string FirstName { get; set; }
    public string LastName { get; set; }
    public bool Audited { get; set; }
    public string Language { get; set; }
    public string ApiKey { get; set; }
    public bool ResetApiKey { get; set; }
    public string UserId { get; set; }
    public List<int> PluginIds { get; set; }
    public DateTime PasswordExpirationDate { get; set; }
    public string PushbulletApiKey { get; set; }
    public List<PushbulletDevice> AvailablePushbulletDevices { get; set; }
    public List<PushbulletDevice> SelectedPushbulletDevices { get; set; }
  }

  public static class UserResourceMapper
  {
    /// <summary>
    /// A preserveApiKey of 0, or one equal to model.Id, keeps ApiKey, PushbulletApiKey and the
    /// selected devices; any other value blanks the keys and gives an empty device list. For
    /// example, preserveApiKey 5 with model.Id 5 keeps them, while model.Id 7 blanks them.
    /// AvailablePushbulletDevices is not set here.
    /// </summary>
    public static UserResource ToUserResource(this User model, List<int> pluginIds, int preserveApiKey)
    {
      if (model == null) return null;

      var userResource = new UserResource
      {
        Id = model.Id,
        UserId = model.UserId,
        Username = model.Username,
        Password = "",
        RememberMe = false,
        Claims = model.Claims,
        Email = model.Email,
        LastName = model.LastName,
        FirstName = model.FirstName,
        Audited = model.Audited,
        Language = model.Language,
        ApiKey = (preserveApiKey == 0 || preserveApiKey == model.Id) ? model.ApiKey : "",
        ResetApiKey = false,
        PluginIds = pluginIds,
        PasswordExpirationDate = model.PasswordExpirationDate,
        PushbulletApiKey = (preserveApiKey == 0 || preserveApiKey == model.Id) ? model.PushbulletApikey : "",
        SelectedPushbulletDevices = (preserveApiKey == 0 || preserveApiKey == model.Id) ? model.PushbulletSelectedDevices : new List<PushbulletDevice>()
      };

      return userResource;
    }

    /// <summary>
    /// Every mapped user is marked Active. ApiKey, ResetApiKey, RememberMe, PluginIds,
    /// PasswordExpirationDate and the available devices are not copied to the model.
    /// </summary>
    public static User ToModel(this UserResource resource)
    {
      if (resource == null)
        return null;

      var user = new User
      {
        Id = resource.Id,
        UserId = resource.UserId,
        Password = resource.Password,
        Username = resource.Username,
        Claims = resource.Claims,
        Active = true,
        LastName = resource.LastName,
        Email = resource.Email,
        FirstName = resource.FirstName,
        Audited = resource.Audited,
        Language = resource.Language,
        PushbulletApikey = resource.PushbulletApiKey,
        PushbulletSelectedDevices = resource.SelectedPushbulletDevices
      };

      return user;
    }

    /// <summary>
    /// Each resource receives the same pluginIds list instance, and a null user becomes a null
    /// entry.
    /// </summary>
    public static List<UserResource> ToResource(this IEnumerable<User> users, List<int> pluginIds, int preserveApiKey)
    {
      return users.Select(x => x.ToUserResource(pluginIds, preserveApiKey)).ToList();
    }
  }
}
