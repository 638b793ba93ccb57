/*
 * Sorts Hit2Element lists by main type into four groups: M, D and Z types, followed by all others.
 * Each group is sorted by its own chain of size and reinforcement keys. Order builds each later
 * group from what the earlier ones left and joins them with Union, so the groups keep their order.
 * Except and Union use the element's default equality, so duplicates appear once.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using FentaVan.Extensions;
using HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Elements;

namespace HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Views
{
    static class OrderHelper
    {
        public static List<Hit2Element> Order(this IEnumerable<Hit2Element> elements)
        {
            elements.ThrowIfNull("elements");

            // The partial results are deferred queries, so the input is enumerated several times
            // and has to be re-enumerable.
            var order1 = elements.FilterByMainType(
                "MVX",
                "MVXL",
                "MV",
                "MD").OrderM();

            var order2 = elements.Except(order1).FilterByMainType(
                "DD",
                "DDL",
                "DVL").OrderD();

            var order3 = elements.Except(order1).Except(order2).FilterByMainType(
                "ZVX",
                "ZDX",
                "ZV",
                "ZD").OrderZ();

            // Any element whose MainType is in none of the lists, including a null MainType, lands
            // here; an element of type "XY" comes after every Z element.
            var order4 = elements.Except(order1).Except(order2).Except(order3).OrderO();
            return order1.Union(order2).Union(order3).Union(order4).ToList();
        }

        public static IEnumerable<Hit2Element> FilterByMainType(this IEnumerable<Hit2Element> elements, params string[] mainTypes)
        {
            elements.ThrowIfNull("elements");
            mainTypes.ThrowIfNull("mainTypes");
            // This is an exact, case-sensitive string match, so "mv" does not select "MV"
            // elements.
            return elements.Where(e => mainTypes.Contains(e.MainType));
        }

        /// <summary>
        /// Every group starts with type, insulating width, height and length. This one then breaks
        /// ties by height offset before the bar, bracket and cover keys.
        /// </summary>
        private static IOrderedEnumerable<Hit2Element> OrderM(this IEnumerable<Hit2Element> elements)
        {
            elements.ThrowIfNull("elements");

            return elements.OrderBy(e => e.MainType)
                .ThenBy(e => e.InsulatingWidth)
                .ThenBy(e => e.Height)
                .ThenBy(e => e.Length)
                .ThenBy(e => e.HeightOffset)
                .ThenBy(e => e.ShearbarDiameter)
                .ThenBy(e => e.CompoundShearBrackets)
                .ThenBy(e => e.Tensionbars)
                .ThenBy(e => e.Shearbars)
                .ThenBy(e => e.ConcreteCover);
        }

        /// <summary>
        /// Unlike the M order, Shearbars comes before Tensionbars here, and there is no height
        /// offset or bracket key.
        /// </summary>
        private static IOrderedEnumerable<Hit2Element> OrderD(this IEnumerable<Hit2Element> elements)
        {
            elements.ThrowIfNull("elements");

            return elements.OrderBy(e => e.MainType)
                .ThenBy(e => e.InsulatingWidth)
                .ThenBy(e => e.Height)
                .ThenBy(e => e.Length)
                .ThenBy(e => e.ShearbarDiameter)
                .ThenBy(e => e.Shearbars)
                .ThenBy(e => e.Tensionbars)
                .ThenBy(e => e.ConcreteCover);
        }

        /// <summary>
        /// Stops at Shearbars, with no tension bar or concrete cover key.
        /// </summary>
        private static IOrderedEnumerable<Hit2Element> OrderZ(this IEnumerable<Hit2Element> elements)
        {
            elements.ThrowIfNull("elements");

            return elements.OrderBy(e => e.MainType)
                .ThenBy(e => e.InsulatingWidth)
                .ThenBy(e => e.Height)
                .ThenBy(e => e.Length)
                .ThenBy(e => e.ShearbarDiameter)
                .ThenBy(e => e.CompoundShearBrackets)
                .ThenBy(e => e.Shearbars);
        }

        /// <summary>
        /// Uses only the four shared keys: for two elements with equal type and width and heights
        /// 180 and 200, the 180 one comes first.
        /// </summary>
        private static IOrderedEnumerable<Hit2Element> OrderO(this IEnumerable<Hit2Element> elements)
        {
            elements.ThrowIfNull("elements");

            return elements.OrderBy(e => e.MainType)
                .ThenBy(e => e.InsulatingWidth)
                .ThenBy(e => e.Height)
                .ThenBy(e => e.Length);
        }
    }
}
