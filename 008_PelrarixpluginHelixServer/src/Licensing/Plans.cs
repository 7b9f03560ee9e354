/*
 * HelixFeatures numbers the tiers and two add-ons; HelixMaximumPlates gives each tier a plate
 * count.
 */
namespace Pelrarix.plugin.HelixServer.Licensing
{
	public enum HelixFeatures
	{
		Basic = 1,
		Standard = 354,
		Pro = 353,
		Enterprise = 352,
		Ultimate = 351,
		Pushbullet = 11,
		Crosstime = 13
	}

	public enum HelixMaximumPlates
	{
		Basic = 100000,
		Standard = 1000000,
		Pro = 10000000,
		Enterprise = 50000000,
		Ultimate = -1
	}
}
