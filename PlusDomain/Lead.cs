/*
 * Entity half of LeadDO, adding no members of its own.
 */
namespace PlusDomain
{
    public class Lead : LeadDO
    {
    }
}
