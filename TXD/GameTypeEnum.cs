namespace TXD
{
	/// <summary>
	/// The version stamps of the texture archive formats. The first format comes in two stamps
	/// (GTA3HD is the old-style stamp 0x310 of the same layout); GTAVC shares that layout, SA has
	/// its own.
	/// </summary>
	public enum GameTypeEnum
	{
		GTA3 = 134283263,	// 0x0800FFFF
		GTA3HD = 784,		// 0x00000310
		GTAVC = 268697599,	// 0x1003FFFF
		SA = 402915327		// 0x1803FFFF
	}
}
