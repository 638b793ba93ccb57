using System;
using System.ComponentModel.Design;

namespace FentaVan.Extensions
{
    /// <summary>Typed access to a service container: a service is registered and found under its key type.</summary>
    public static class ServiceContainerExtensions
    {
        public static T GetService<T>(this IServiceProvider provider) where T : class
        {
            return provider.GetService(typeof(T)) as T;
        }

        public static void AddService<T>(this IServiceContainer container, T service) where T : class
        {
            container.AddService(typeof(T), service);
        }

        public static void RemoveService<T>(this IServiceContainer container) where T : class
        {
            container.RemoveService(typeof(T));
        }
    }
}
