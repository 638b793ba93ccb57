/*
 * Fetches one bar, with its parts, by the bar's name.
 */
namespace RENVAREX.Data.Graphic.Sc.Query
{
    internal interface IBarQuery
    {
        RENVAREX.Data.Models.Graphic.Sc.Bar GetBarByName(string barName);
    }
}
