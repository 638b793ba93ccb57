using System;

namespace FentaVan.Extensions
{
    /// <summary>Argument guards.</summary>
    public static class GuardExtensions
    {
        /// <summary>Returns the value, or throws <see cref="ArgumentNullException"/> naming the argument when it is null.</summary>
        public static T ThrowIfNull<T>(this T value, string name)
        {
            if (value == null) throw new ArgumentNullException(name);
            return value;
        }
    }
}
