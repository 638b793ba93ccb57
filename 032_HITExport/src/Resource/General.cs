/*
 * Looks up the Description text in the embedded General resources under the current UI culture;
 * one manager, built when the type initialises, serves every read.
 */
using System.Resources;

namespace HIT.Export.Resource
{
    /// <summary>The texts the export tables share (General.resx).</summary>
    internal static class General
    {
        private static readonly ResourceManager resourceManager = new ResourceManager("HIT.Export.Resource.General", typeof(General).Assembly);

        internal static string Description
        {
            get { return resourceManager.GetString("Description"); }
        }
    }
}
