/*
 * Attaches one relative path string to a class, which derived classes inherit and readers get
 * through RelativePath.
 */
namespace FentaVan.Sql
{
    [System.AttributeUsage(System.AttributeTargets.Class,
        AllowMultiple = false, Inherited = true)]
    public sealed class RelativeScriptPathAttribute
        : System.Attribute
    {
        public string RelativePath { get; }

        /// <summary>
        /// Stores the argument as given, without checking for null or empty.
        /// </summary>
        public RelativeScriptPathAttribute(string relativePath)
        {
            RelativePath = relativePath;
        }
    }
}
