/*
 * Result codes for a security reset, with Passed as 1 and Failed as -1.
 */
namespace PlusWebCommon
{
	using PlusCommon;
	using PlusDataTransfer;
	using PlusRepository;

	#region ENUMS
	public enum SecurityResetCode
	{
		Passed = 1
		, Failed = -1
	}
	#endregion
}
