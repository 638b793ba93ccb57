/*
 * Data-free marker for classes, applied at most once per class and inherited by derived classes.
 */
namespace FentaVan.Sql
{
    [System.AttributeUsage(System.AttributeTargets.Class,
        AllowMultiple = false, Inherited = true)]
    public class IgnoreInTestsAttribute
        : System.Attribute
    { }
}
