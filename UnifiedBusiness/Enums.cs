namespace UnifiedBusiness
{
    public static class Enums
    {
        /// <summary>The companies of the unified database (its jurisdictions' CompanyId); this program's is 2.</summary>
        public enum Company
        {
            Provision = 2
        }
    }
}
