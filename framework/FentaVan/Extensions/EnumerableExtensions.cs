/*
 * LINQ shorthands: a null sequence read as empty, and a Select under the name Convert.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace FentaVan.Extensions
{
    public static class EnumerableExtensions
    {
        public static IEnumerable<T> EmptyIfNull<T>(this IEnumerable<T> source)
        {
            return source ?? Enumerable.Empty<T>();
        }

        /// <summary>Each element converted by <paramref name="converter"/>.</summary>
        public static IEnumerable<TResult> Convert<TSource, TResult>(this IEnumerable<TSource> source, Func<TSource, TResult> converter)
        {
            // Lazy: the converter runs only as the result is enumerated.
            return source.Select(converter);
        }
    }
}
