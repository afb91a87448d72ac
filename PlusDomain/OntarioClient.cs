/*
 * Adds a navigable Client to the client's enrolment fields.
 */
namespace PlusDomain
{
	public partial class OntarioClient: OntarioClientDO
	{
        #region References

        public virtual Client Client { get; set; }

        #endregion
	}
}
