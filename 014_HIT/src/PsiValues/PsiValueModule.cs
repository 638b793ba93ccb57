/*
 * Declares an empty class with no members, fields or behaviour.
 */
namespace HIT.PsiValues
{
    public class PsiValueModule
    {
    }
}
