using System;
using System.Drawing;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// The series colours handed out in turn, and the shading rules for 3D sides, raised borders
	/// and scaled surface colours.
	/// </summary>
	[CLSCompliant(true)]
	public class DefaultColors
	{
		private static readonly Color[] colors = new Color[] {
			Color.RoyalBlue, Color.Firebrick, Color.ForestGreen, Color.Gold, Color.DarkOrchid,
			Color.DarkOrange, Color.Teal, Color.SaddleBrown, Color.HotPink, Color.SlateGray,
			Color.YellowGreen, Color.SkyBlue };

		/// <summary>
		/// The colour at the index, wrapping round the list; a negative index counts from the end.
		/// </summary>
		public static Color GetNextColor(int index)
		{
			int i = index % colors.Length;
			if (i < 0)
				i += colors.Length;
			return colors[i];
		}

		/// <summary>
		/// The colour darkened by the percent (0 keeps it, 100 gives black); the alpha is kept.
		/// </summary>
		public static Color GetShadowColor(Color c, int shadePercent)
		{
			float f = (100 - Math.Max(0, Math.Min(100, shadePercent))) / 100.0f;
			return Color.FromArgb(c.A, (int)(c.R * f), (int)(c.G * f), (int)(c.B * f));
		}

		/// <summary>
		/// The colour darkened by the default 3D shade amount of 40 percent.
		/// </summary>
		public static Color GetShadowColor(Color c)
		{
			return GetShadowColor(c, 40);
		}

		/// <summary>
		/// The colour taken 40 percent of the way to white; the alpha is kept.
		/// </summary>
		public static Color GetLighterColor(Color c)
		{
			return Color.FromArgb(c.A, c.R + (255 - c.R) * 40 / 100, c.G + (255 - c.G) * 40 / 100, c.B + (255 - c.B) * 40 / 100);
		}

		/// <summary>
		/// The colour at percent (0 to 100, clamped; NaN counts as 0) of the way from the first
		/// colour to the second.
		/// </summary>
		public static Color GetIncrementalColor(Color from, Color to, float percent)
		{
			float f = float.IsNaN(percent) ? 0 : Math.Max(0, Math.Min(1, percent / 100.0f));
			return Color.FromArgb(
				(int)(from.A + (to.A - from.A) * f),
				(int)(from.R + (to.R - from.R) * f),
				(int)(from.G + (to.G - from.G) * f),
				(int)(from.B + (to.B - from.B) * f));
		}
	}
}
