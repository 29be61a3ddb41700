/*
 * Declares an abstract base class with no members beyond a protected constructor.
 */
namespace TwinCAT.Ads.Internal
{
	public abstract class PlcOpenDateConverterBase
	{
		protected PlcOpenDateConverterBase()
		{
		}
	}
}
