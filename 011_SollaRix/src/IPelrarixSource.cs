/*
 * Describes a camera source: the filter class id to add to a graph, the media subtype the sample
 * grabber should ask for, and how to configure that filter.
 */
using System;
using DirectShowLib;

namespace SollaRix
{
    public interface IPelrarixSource
    {
        Guid FilterGuid { get; }

        Guid SubType { get; }

        IBaseFilter ConfigureSource(IGraphBuilder graphBuilder, IBaseFilter baseFilter,
            string user, string pass, string address, int port, int width, int height, int fps, int timeout,
            string optional);
    }
}
