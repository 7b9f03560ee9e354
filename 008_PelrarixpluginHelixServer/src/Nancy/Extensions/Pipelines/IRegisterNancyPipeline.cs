/*
 * Implementations attach their own hooks to the Nancy request pipelines passed in.
 */
using Nancy.Bootstrapper;

namespace Pelrarix.plugin.HelixServer.Nancy.Extensions.Pipelines
{
    public interface IRegisterNancyPipeline 
    {
        void Register(IPipelines pipelines);
    }
}
