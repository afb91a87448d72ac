/*
 * Adds a navigable NMException object to the event fields.
 */
namespace PlusDomain
{
	public partial class NMEvent: NMEventDO
	{
        #region References

        public virtual NMException NMException { get; set; }

        #endregion
	}
}
