/*
 * Alert severity levels, numbered 0 (success) through 3 (error) in rising order.
 */
namespace PlusWebCommon
{
	public enum DisplayAlert
	{
		success = 0
		, info = 1
		, warning = 2
		, error = 3
	}
}
