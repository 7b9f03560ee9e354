/*
 * Joins Nancy's basic-auth user validator and forms-auth user mapper into one service. It adds an
 * async check of whether a given request context is authenticated.
 */
using Nancy.Authentication.Basic;
using Nancy.Authentication.Forms;
using System.Threading.Tasks;

namespace Pelrarix.plugin.HelixServer.Services.Authentication
{
    public interface IAuthenticationService : IUserValidator, IUserMapper
    {
        Task<bool> IsAuthenticatedAsync(global::Nancy.NancyContext context);
    }
}
