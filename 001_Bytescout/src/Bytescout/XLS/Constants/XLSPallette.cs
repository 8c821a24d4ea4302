using System;
using System.Drawing;

namespace Bytescout.XLS.Constants
{
	/// <summary>
	/// Standard Color Palette for BIFF8.
	/// </summary>
	/// <remarks>
	/// This class contains the standard color palette for BIFF8.
	/// Some standard colors may not be exactly the same as the Color structure in the .NET framework. 
	/// Should that occur, an approximately equivalent color is substituted.<br />
	/// This class is used some what transparently by the colour properties of various classes
	/// <list type="bullet">
	/// <item><description><see cref="Cell.FillPatternForeColor"/></description></item>
	/// <item><description><see cref="Cell.FillPatternBackColor"/></description></item>
	/// <item><description><see cref="Cell.FontColor"/></description></item>
	/// <item><description><see cref="Cell.BorderColor"/></description></item>
	/// <item><description><see cref="Columns.FontColor"/></description></item>
	/// <item><description><see cref="Row.BorderColor"/></description></item>
	/// <item><description><see cref="Row.FontColor"/></description></item>
	/// <item><description><see cref="Row.FillPatternForeColor"/></description></item>
	/// <item><description><see cref="Row.FillPatternBackColor"/></description></item>
	/// <item><description><see cref="ExtendedFormat.FontColor"/></description></item>
	/// </list>
	/// </remarks>
	public static class XLSPallette
	{
		#region Consts ...
		/// <summary>
		/// Black
		/// </summary>
		public static Color Black = Color.Black;
		/// <summary>
		/// White
		/// </summary>
		public static Color White = Color.White;
		/// <summary>
		/// Red
		/// </summary>
		public static Color Red = Color.Red;
		/// <summary>
		/// Lime
		/// </summary>
		public static Color Lime = Color.Lime;
		/// <summary>
		/// Blue
		/// </summary>
		public static Color Blue = Color.Blue;
		/// <summary>
		/// Yellow
		/// </summary>
		public static Color Yellow = Color.Yellow;
		/// <summary>
		/// Magenta
		/// </summary>
		public static Color Magenta = Color.Magenta;
		/// <summary>
		/// Aqua
		/// </summary>
		public static Color Aqua = Color.Aqua;
		/// <summary>
		/// Maroon
		/// </summary>
		public static Color Maroon = Color.Maroon;
		/// <summary>
		/// Green
		/// </summary>
		public static Color Green = Color.Green;
		/// <summary>
		/// Navy
		/// </summary>
		public static Color Navy = Color.Navy;
		/// <summary>
		/// Olive
		/// </summary>
		public static Color Olive = Color.Olive;
		/// <summary>
		/// Purple
		/// </summary>
		public static Color Purple = Color.Purple;
		/// <summary>
		/// Teal
		/// </summary>
		public static Color Teal = Color.Teal;
		/// <summary>
		/// Silver
		/// </summary>
		public static Color Silver = Color.Silver;
		/// <summary>
		/// Gray
		/// </summary>
		public static Color Gray = Color.Gray;
		/// <summary>
		/// Fuchsia
		/// </summary>
		public static Color Fuchsia = Color.Fuchsia;
		/// <summary>
		/// Blue-Violet
		/// </summary>
		public static Color BlueViolet = Color.FromArgb (0x99, 0x99, 0xff);
		/// <summary>
		/// Cherry
		/// </summary>
		public static Color Cherry2 = Color.FromArgb (0x99, 0x33, 0x66);
		/// <summary>
		/// Coral
		/// </summary>
		public static Color Coral = Color.FromArgb (0xff, 0x80, 0x80);
		/// <summary>
		/// Corn Flower Blue
		/// </summary>
		public static Color CornFlower = Color.FromArgb (0x00, 0x66, 0xcc);
		/// <summary>
		/// Dark Violet
		/// </summary>
		public static Color DarkViolet = Color.FromArgb (0x66, 0x00, 0x66);
		/// <summary>
		/// Ivory
		/// </summary>
		public static Color Ivory = Color.FromArgb (0xff, 0xff, 0xcc);
		/// <summary>
		/// Light Turquois
		/// </summary>
		public static Color LightTurquois = Color.FromArgb (0xcc, 0xff, 0xff);
		/// <summary>
		/// Pastel Sky
		/// </summary>
		public static Color PastelSky = Color.FromArgb (0xcc, 0xcc, 0xff);
		/// <summary>
		/// Sky
		/// </summary>
		public static Color Sky = Color.FromArgb (0x00, 0xcc, 0xff);
		/// <summary>
		/// Pale Green
		/// </summary>
		public static Color PaleGreen = Color.FromArgb (0xcc, 0xff, 0xcc);
		/// <summary>
		/// Light Yellow
		/// </summary>
		public static Color LightYellow = Color.FromArgb (0xff, 0xff, 0x99);
		/// <summary>
		/// Pale Sky
		/// </summary>
		public static Color PaleSky = Color.FromArgb (0x99, 0xcc, 0xff);
		/// <summary>
		/// Rose
		/// </summary>
		public static Color Rose = Color.FromArgb (0xff, 0x99, 0xcc);
		/// <summary>
		/// Lilac
		/// </summary>
		public static Color Lilac = Color.FromArgb (0xcc, 0x99, 0xff);
		/// <summary>
		/// Light Brown
		/// </summary>
		public static Color LightBrown = Color.FromArgb (0xff, 0xcc, 0x99);
		/// <summary>
		/// Dark Sky
		/// </summary>
		public static Color DarkSky = Color.FromArgb (0x33, 0x66, 0xff);
		/// <summary>
		/// Dark Turquois
		/// </summary>
		public static Color DarkTurquois = Color.FromArgb (0x33, 0xcc, 0xcc);
		/// <summary>
		/// Grass
		/// </summary>
		public static Color Grass = Color.FromArgb (0x99, 0xcc, 0x00);
		/// <summary>
		/// Gold
		/// </summary>
		public static Color Gold = Color.FromArgb (0xff, 0xcc, 0x00);
		/// <summary>
		/// Light Orange
		/// </summary>
		public static Color LightOrange = Color.FromArgb (0xff, 0x99, 0x00);
		/// <summary>
		/// Orange
		/// </summary>
		public static Color Orange = Color.FromArgb (0xff, 0x66, 0x00);
		/// <summary>
		/// Dark Grey Blue
		/// </summary>
		public static Color DarkBlueGrey2 = Color.FromArgb (0x66, 0x66, 0x99);
		/// <summary>
		/// Grey 40%
		/// </summary>
		public static Color Grey40 = Color.FromArgb (0x96, 0x96, 0x96);
		/// <summary>
		/// Dark Grey Blue
		/// </summary>
		public static Color DarkBlueGrey = Color.FromArgb (0x00, 0x33, 0x66);
		/// <summary>
		/// Emerald
		/// </summary>
		public static Color Emerald = Color.FromArgb (0x33, 0x99, 0x66);
		/// <summary>
		/// Dark Green
		/// </summary>
		public static Color DarkGreen = Color.FromArgb (0x00, 0x33, 0x00);
		/// <summary>
		/// Dark Olive
		/// </summary>
		public static Color Olive2 = Color.FromArgb (0x33, 0x33, 0x00);
		/// <summary>
		/// Brown
		/// </summary>
		public static Color Brown = Color.FromArgb (0x99, 0x33, 0x00);
		/// <summary>
		/// Cherry
		/// </summary>
		public static Color Cherry = Color.FromArgb (0x99, 0x33, 0x66);
		/// <summary>
		/// Purple-Indigo
		/// </summary>
		public static Color Indigo = Color.FromArgb (0x33, 0x33, 0x99);
		/// <summary>
		/// Gray 80%
		/// </summary>
		public static Color Grey80 = Color.FromArgb (0x33, 0x33, 0x33);
		#endregion

		#region Colour Pallette

		/// <summary>
		/// The table has 66 entries, indexed by BIFF8 colour index. Entries 0x00-0x07 repeat
		/// 0x08-0x0f, and Index never returns them. 0x40 and 0x41 are the system window text and
		/// window colours. It must stay under 256 entries because Index counts with a byte.
		/// </summary>
		internal static Color[] Palette = new Color[] {
			/* 0x00 */ Black, White, Red, Lime, Blue, Yellow, Magenta, Aqua,
			/* 0x08 */ Black, White, Red, Lime, Blue, Yellow, Magenta, Aqua,
			/* 0x10 */ Maroon, Green, Navy, Olive,
			       /* 0x14 */ Purple, Teal, Silver, Gray, BlueViolet, Cherry2, Ivory, LightTurquois,
			/* 0x1c */ DarkViolet, Coral, CornFlower, PastelSky, Navy, Fuchsia, Yellow, Aqua,
			/* 0x24 */ Purple, Maroon, Teal, Blue, Sky, LightTurquois, PaleGreen, LightYellow,
			/* 0x2c */ PaleSky, Rose, Lilac, LightBrown, DarkSky, DarkTurquois, Grass, Gold,
			/* 0x34 */ LightOrange, Orange, DarkBlueGrey2, Grey40, DarkBlueGrey, Emerald, DarkGreen, Olive2,
			/* 0x3c */ Brown, Cherry, Indigo, Grey80,
			       /* 0x40 */ SystemColors.WindowText, SystemColors.Window
		};
	
		#endregion

		#region Methods ...

		/// <summary>
		/// Standard Index For a Color
		/// </summary>
		/// <param name="color">The RGB Color</param>
		/// <returns>Standard index</returns>
		public static byte Index (Color color)
		{
			// Color equality also compares the known-colour identity, so only the SystemColors
			// values themselves match here. A plain colour with the same ARGB goes on to the table
			// search.
			if (color == SystemColors.WindowText)
				return 64;
			
			if (color == SystemColors.Window)
				return 65;
			
			// The search starts at 8 so the duplicated first block is skipped. A colour listed
			// twice returns its lower index: Navy gives 0x12, and Cherry gives 0x19 because it has
			// the same value as Cherry2.
			for (byte i = 8; i < Palette.Length; ++i)
			{
				// Comparing ARGB means alpha counts for an exact match. The system colour entries
				// at 64 and 65 are compared by their current values here.
				if (color.ToArgb() == Palette[i].ToArgb())
					return i;
			}

			// find closest color
			int num, num2 = 800;
			byte num3 = 0;
			// This falls back to the nearest entry by summed absolute RGB difference, ignoring
			// alpha. 800 is above the largest possible sum of 765, so the first candidate always
			// takes the lead, and ties keep the lower index. For example, (0x98, 0x98, 0x98) is 6
			// away from Grey40 and returns 0x37.
			for (byte i = 8; i < Palette.Length; i++)
			{
				num = ((Math.Abs(color.R - Palette[i].R) + Math.Abs(color.G - Palette[i].G)) + Math.Abs(color.B - Palette[i].B));
				if (num2 > num)
				{
					num2 = num;
					num3 = i;
				}
			}
			return num3;
		}

		/// <summary>
		/// Standard Color for an Index
		/// </summary>
		/// <param name="Index">Color Index</param>
		/// <returns>RGB Color</returns>
		public static Color Colour (UInt16 Index)
		{
			// Indexes inside the table come straight from it, including the duplicated low block.
			if (Index < Palette.Length)
				return Palette[Index];

			// Out-of-table indexes map to a few special values and to Black for anything else, so
			// this never throws.
			switch (Index)
			{
				case 0x43: return SystemColors.ButtonFace; // Fallback color for Tile and Shadow
				case 0x4d: return SystemColors.WindowText; // Chart Foreground
				case 0x4e: return SystemColors.Window;     // Chart Background
				case 0x4f: return Black;                   // Chart Auto Scale
				case 0x50: return SystemColors.Info;       // Tool Tip Background
				case 0x51: return SystemColors.InfoText;   // Tool Tip Text
				case 0x7fff: return SystemColors.WindowText;
				default: /* Return some default if not found */ return Black;
			}
		}
		#endregion
	}
}
