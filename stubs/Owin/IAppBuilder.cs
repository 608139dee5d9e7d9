// Stands in for OWIN's IAppBuilder (Owin), which the package registry does not serve: the
// application's start-up class configures its web API on it, and the host built on it
// (Microsoft.Owin.Hosting) runs what was added, in the order it was added.
using System;
using System.Collections.Generic;

namespace Owin
{
    public interface IAppBuilder
    {
        IDictionary<string, object> Properties { get; }
        IAppBuilder Use(object middleware, params object[] args);
        object Build(Type returnType);
        IAppBuilder New();
    }
}
