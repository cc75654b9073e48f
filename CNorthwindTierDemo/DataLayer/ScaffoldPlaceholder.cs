/*
 * Declares an empty public class whose only constructor takes no arguments and does nothing.
 */
namespace CNorthwindTierDemo.DataLayer
{
	public class ScaffoldPlaceholder
	{
		public ScaffoldPlaceholder()
		{
		}
	}
}
