/*
 * Defines an id-and-description lookup record and a derived class that adds nothing to it.
 */
using System;
namespace PlusDomain.Manu
{
    [Serializable]
    public class ServiceTestDetailResultDO
    {
        public int ServiceTestDetailResultID { get; set; }
        public string Description { get; set; }
    }
    public class ServiceTestDetailResult:ServiceTestDetailResultDO
    {
    }
}
