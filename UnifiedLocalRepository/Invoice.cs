/*
 * Declares an empty Invoice class with no members or behavior.
 */
namespace UnifiedLocalRepository
{
    public class Invoice
    {
    }
}
