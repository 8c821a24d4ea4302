/*
 * Translates between text marked with HTML-like tags (b, i, s, u, sub, sup, and font with size,
 * color and face) and a list of 4-byte formatting runs. ToFontRunBytes walks the text with a
 * three-state scanner and keeps a stack of nested fonts. It writes a character position and a
 * font-table index each time text resumes after a tag. ToHtml goes the other way, wrapping each
 * run's slice of the raw string in tags from BuildTags that ToFontRunBytes can read back.
 * StripTags uses the same scanner to keep only the text.
 */
using System;
using System.Collections.Generic;
using System.Drawing;

using Bytescout.XLS;
using Bytescout.XLS.Records;
using Bytescout.XLS.Constants;

namespace BiffExport {

    /// <summary>
    /// Converts between tag-marked text and formatting runs, resolving fonts through the shared
    /// font table so indexes match the workbook's font records. A '&lt;' or '&amp;' of the text
    /// itself is marked as &amp;lt; or &amp;amp;.
    /// </summary>
    class HtmlRichTextConverter
    {
        /// <summary>
        /// Scanner states shared by ToFontRunBytes and StripTags. ReadText is inside plain text and
        /// ReadTag is between '&lt;' and '&gt;'. WhiteText is right after a '&gt;', where the next
        /// character decides whether another tag follows or text, and so a new run, begins.
        /// </summary>
        private enum State
        {
            ReadText,
            ReadTag,
            WhiteText
        }

        /// <summary>
        /// Supplied by the caller. GetFontIndex maps fonts to indexes in it and ToHtml looks fonts
        /// up by index in it, so both directions use the same records.
        /// </summary>
        private FontTable fontTable;
        public HtmlRichTextConverter(FontTable fonttable)
        {
            fontTable = fonttable;
        }

        /// <summary>
        /// Returns consecutive 4-byte runs, each a 16-bit start position in the decoded text
        /// followed by a 16-bit font index. For "&lt;b&gt;ab&lt;/b&gt;c", the b tag makes a bold
        /// font and 'a' writes run (0, bold index). Then "&lt;/b&gt;" pops back to the basic font
        /// and 'c' writes (2, basic index), giving 8 bytes. Text before the first tag gets no run,
        /// and several tags in a row yield one run for the font in force when text resumes.
        /// </summary>
        public byte[] ToFontRunBytes(string text, Bytescout.XLS.BiffFont BasicFont)
        {
            List<byte> Result = new List<byte>();

            State state = State.ReadText;

            BiffFont currentFont = new BiffFont(BasicFont);
            Stack<BiffFont> Fonts = new Stack<BiffFont>();

            // The stack's top always equals the font in force, and its bottom holds the base font,
            // so closing the outermost tag restores BasicFont's settings.
            Fonts.Push(new BiffFont(currentFont));
            // s collects the decoded text, so its length is the start position of the next run. qt
            // tracks whether the scanner is inside double quotes, and r holds the tag's
            // space-separated tokens, with the tag name first.
            string s = "";
            bool qt = false;
            List<string> r = new List<string>();
            for (int sIndex = 0; sIndex < text.Length; sIndex++)
            {
                switch (state)
                {
                    case State.ReadText:
						if (text[sIndex] == '<')
						{
							state = State.ReadTag;
							r.Clear();
						}
						else
						{
							// ReadChar may consume a whole &lt; or &amp; mark and move sIndex to
							// its end, so s grows by one character per mark.
							s += ReadChar(text, ref sIndex);
						}
						break;
                    case State.ReadTag:
						if (text[sIndex] == '>')
						{
							state = State.WhiteText;
							r[0] = r[0].ToLower();
							switch (r[0])
							{
								case "b":
									currentFont = new BiffFont(currentFont, currentFont.Font.Style | System.Drawing.FontStyle.Bold);
									break;
								case "i":
									currentFont = new BiffFont(currentFont, currentFont.Font.Style | System.Drawing.FontStyle.Italic);
									break;
								case "s":
									currentFont = new BiffFont(currentFont, currentFont.Font.Style | System.Drawing.FontStyle.Strikeout);
									break;
								case "u":
									// "<u double>" gives a double underline; any other form,
									// including "<u>", gives a single one.
									if (r.Count > 1)
                                    {
										if(r[1] == "double")
                                        {
											currentFont = new BiffFont(currentFont, FontUnderlineStyle.Double);
											break;
                                        }
                                    }
									currentFont = new BiffFont(currentFont, FontUnderlineStyle.Single);
									break;
								case "sub":
									currentFont = new BiffFont(currentFont, FontEscapementType.Subscript);
									break;
								case "sup":
									currentFont = new BiffFont(currentFont, FontEscapementType.Superscript);
									break;
								case "font":
									if(r.Count > 1)
                                    {
										for(int i = 1; i < r.Count; i++)
                                        {
											// Splitting on both '=' and ':' accepts "size=12pt"
											// and "size:12pt" alike. Quotes were already dropped,
											// so face="Sans Serif" arrives as the single token
											// face=Sans Serif.
											string[] abc = r[i].Split(new char[] { '=',':' }, StringSplitOptions.RemoveEmptyEntries);
											switch (abc[0])
											{
												case "color":
													{
														if (abc.Length > 1)
														{
                                                            Color selcol;
                                                            // "rgb(10,20,30)" loses its "rgb(" prefix and ")"
                                                            // suffix to give "10,20,30", and Convert.ToByte
                                                            // throws OverflowException for a part above 255.
                                                            // Other values, such as "#FF0000" or color names, go
                                                            // to ColorTranslator.FromHtml.
                                                            if (abc[1].Length > 4 && abc[1].Substring(0, 4) == "rgb(")
                                                            {
                                                                string[] rgb = abc[1].Substring(4, abc[1].Length - 5).Split(new char[] { ',' });
                                                                int r_c = Convert.ToByte(rgb[0]);
                                                                int g_c = Convert.ToByte(rgb[1]);
                                                                int b_c = Convert.ToByte(rgb[2]);
                                                                selcol = Color.FromArgb(r_c, g_c, b_c);
                                                            }
                                                            else
                                                            {
                                                                selcol = ColorTranslator.FromHtml(abc[1]);
                                                            }
															currentFont = new BiffFont(currentFont, selcol);
															
														}
													}
													break;
												case "face":
                                                    {
                                                        if (abc.Length > 1)
                                                        {
                                                            currentFont = new BiffFont(currentFont, abc[1]);
                                                        }
                                                    }
                                                    break;
												case "size":
                                                    {
														if (abc.Length > 1)
														{
															string SizeStr;
                                                            // A "pt" suffix gives the point size directly, e.g.
                                                            // 12pt becomes 12; fractional sizes are kept.
                                                            if(abc[1].Length >= 2 && abc[1].Substring(abc[1].Length-2, 2) == "pt")
                                                            {
                                                                SizeStr = abc[1].Substring(0, abc[1].Length - 2);
                                                            }
                                                            else
                                                            {
                                                                // HTML size numbers 2 to 7 map to 8, 10, 12, 16, 20
                                                                // and 24 points; any other value, "1" included,
                                                                // falls to 6 points.
                                                                switch (abc[1])
                                                                {
                                                                    case "2":
                                                                        SizeStr = "8";
                                                                        break;
                                                                    case "3":
                                                                        SizeStr = "10";
                                                                        break;
                                                                    case "4":
                                                                        SizeStr = "12";
                                                                        break;
                                                                    case "5":
                                                                        SizeStr = "16";
                                                                        break;
                                                                    case "6":
                                                                        SizeStr = "20";
                                                                        break;
                                                                    case "7":
                                                                        SizeStr = "24";
                                                                        break;
                                                                    default:
                                                                        SizeStr = "6";
                                                                        break;
                                                                }
                                                            }
															currentFont = new BiffFont(currentFont, Convert.ToSingle(SizeStr, System.Globalization.CultureInfo.InvariantCulture));
														}
                                                    }
                                                    break;
											}
                                        }
                                    }
									break;
							}
							// A closing tag reaches here with a name such as "/b" that no case
							// matched, so its only effect is the pop. Any closing tag pops one
							// level whatever its name, which is why BuildTags writes exactly one
							// close per open.
							if (r[0][0] == '/')
							{
								Fonts.Pop();
								currentFont = new BiffFont(Fonts.Peek(), Fonts.Peek().Font.Style);
							}
							else
							{
								Fonts.Push(new BiffFont(currentFont, currentFont.Font.Style));
							}
						}
						else if (text[sIndex] == '"')
						{
							// Quote characters are not kept in the token; they only stop spaces
							// from splitting it.
							qt = !qt;
							continue;
						}
						else if (text[sIndex] == ' ' && !qt)
						{
							r.Add("");
							continue;
						}
						else
						{
							if (r.Count == 0)
								r.Add("");
							r[r.Count-1] = r[r.Count - 1] + text.Substring(sIndex, 1);
							continue;
						}
						break;
                    case State.WhiteText:
						if (text[sIndex] == '<')
						{
							state = State.ReadTag;
							r.Clear();
						}
						else
						{
							byte[] by = new byte[2];
							// s.Length counts the decoded characters before this one, which is the
							// run's start position.
							BitConverter.GetBytes((ushort)s.Length).CopyTo(by, 0);
							Result.AddRange(by);

							BitConverter.GetBytes(this.GetFontIndex(currentFont)).CopyTo(by, 0);

							Result.AddRange(by);

							state = State.ReadText;
							// The character that ended the WhiteText state is text, so it is read
							// into s after the run is written.
							s += ReadChar(text, ref sIndex);
						}
						break;
				}
			}

			return Result.ToArray();
		}

		/// <summary>
		/// Rebuilds tag-marked text from a raw string and its runs, which must be in rising IndChar
		/// order. Text before the first run gets BasicFont's tags. Each run covers its IndChar up
		/// to the next run's IndChar, or to the end for the last run. For "abc" with runs at 0
		/// (bold) and 2 (plain), the output is basic tags around "", then bold tags around "ab",
		/// then plain tags around "c".
		/// </summary>
		public string ToHtml(string RawString, Bytescout.XLS.Records.FormattingRun[] Runs, Bytescout.XLS.BiffFont BasicFont)
		{
			string result = "";

			if (Runs.Length > 0)
			{
				List<string> tags = this.BuildTags(BasicFont);
				result = tags[0];
				// Escape is applied only to text, never to the tags, so a literal '<' in the text
				// cannot be read back as a tag.
				result += Escape(RawString.Substring(0, Runs[0].IndChar));
				result += tags[1];
			}

			for (int i = 0; i < Runs.Length; i++)
			{
				// Font index 4 is never used in the file, so indexes above it are one past the
				// font's place in the table.
				List<string> Tags = this.BuildTags(fontTable[Runs[i].IndFont > 4 ? Runs[i].IndFont - 1 : Runs[i].IndFont]);
				result += Tags[0];
				if (i == Runs.Length - 1)
				{
					result += Escape(RawString.Substring(Runs[i].IndChar));
				}
				else
				{
					result += Escape(RawString.Substring(Runs[i].IndChar, Runs[i + 1].IndChar - Runs[i].IndChar));
				}
				result += Tags[1];
			}

			return result;
		}

		private ushort GetFontIndex(BiffFont font)
        {
			return this.fontTable.GetFontIndex(font);
		}

		/// <summary>
		/// Returns the opening tags at index 0 and the closing tags at index 1. The font tag comes
		/// first, and b, i, s, u and sub or sup follow in that order. Each closing tag is inserted
		/// at the front, so bold italic gives "...&lt;b&gt;&lt;i&gt;" and
		/// "&lt;/i&gt;&lt;/b&gt;&lt;/font&gt;".
		/// </summary>
		private List<string> BuildTags(BiffFont Font)
        {
			string Tag = "";
			string CloseTag = "";
			List<string> Result;

			Tag = "<font";
			CloseTag = "</font>";

			// Size is written with a "pt" suffix so ToFontRunBytes reads it back as points, not as
			// an HTML size number, and with the invariant '.' that ToFontRunBytes parses.
			Tag += " size=" + Font.Font.Size.ToString(System.Globalization.CultureInfo.InvariantCulture) + "pt";
			Tag += " color=" + ColorTranslator.ToHtml(Font.FontColor);
			// The face is quoted so that a name with spaces stays one token when ToFontRunBytes
			// splits the tag on spaces.
			Tag += " face=\"" + Font.Font.Name + "\"";
			Tag += ">";

			if (Font.Font.Bold)
            {
				Tag += "<b>";
				CloseTag = CloseTag.Insert(0, "</b>");
            }
			if (Font.Font.Italic)
			{
				Tag += "<i>";
				CloseTag = CloseTag.Insert(0, "</i>");
			}
			if (Font.Font.Strikeout)
			{
				Tag += "<s>";
				CloseTag = CloseTag.Insert(0, "</s>");
			}
			if (Font.Underline != FontUnderlineStyle.None)
			{
				// Accounting underlines are written as plain single or double ones, so they come
				// back from ToFontRunBytes without the accounting form. "<u double>" is the form
				// ToFontRunBytes reads as double.
				switch (Font.Underline)
                {
					case FontUnderlineStyle.Single:
					case FontUnderlineStyle.SingleAccounting:
					default:
						Tag += "<u>";
						break;
					case FontUnderlineStyle.Double:
					case FontUnderlineStyle.DoubleAccounting:
						Tag += "<u double>";
						break;
				}
				CloseTag = CloseTag.Insert(0, "</u>");
			}
			if (Font.Escapement != FontEscapementType.None)
			{
				if (Font.Escapement == FontEscapementType.Subscript)
				{
					Tag += "<sub>";
					CloseTag = CloseTag.Insert(0, "</sub>");
				}
				if (Font.Escapement == FontEscapementType.Superscript)
				{
					Tag += "<sup>";
					CloseTag = CloseTag.Insert(0, "</sup>");
				}
			}

			Result = new List<string>();
			Result.Add(Tag);
			Result.Add(CloseTag);

			return Result;
		}

		/// <summary>
		/// Returns only the text, with &amp;lt; and &amp;amp; marks decoded, using the same states
		/// as ToFontRunBytes but keeping neither tag content nor fonts.
		/// </summary>
		public static string StripTags(string s)
        {
			State state = State.ReadText;

			string result = "";
			for (int sIndex = 0; sIndex < s.Length; sIndex++)
			{
				switch (state)
				{
					case State.ReadText:

						if (s[sIndex] == '<')
							state = State.ReadTag;
						else
						{
							result += ReadChar(s, ref sIndex);
						}
						break;
					case State.ReadTag:

						if (s[sIndex] == '>')
							state = State.WhiteText;

						break;
					case State.WhiteText:
						if (s[sIndex] == '<')
						{
							state = State.ReadTag;
						}
						else
						{
							state = State.ReadText;
							result += ReadChar(s, ref sIndex);
						}
						break;
				}
			}
			
			return result;
		}

		/// <summary>
		/// The text with its '&amp;' and '&lt;' marked, as ReadChar reads them back.
		/// </summary>
		private static string Escape(string text)
		{
			return text.Replace("&", "&amp;").Replace("<", "&lt;");
		}

		/// <summary>
		/// The character at sIndex, reading the marks &amp;lt; and &amp;amp; as one '&lt;' or '&amp;'
		/// and leaving sIndex on the mark's last character.
		/// </summary>
		private static string ReadChar(string text, ref int sIndex)
		{
			if (string.CompareOrdinal(text, sIndex, "&lt;", 0, 4) == 0)
			{
				sIndex += 3;
				return "<";
			}
			if (string.CompareOrdinal(text, sIndex, "&amp;", 0, 5) == 0)
			{
				sIndex += 4;
				return "&";
			}
			return text.Substring(sIndex, 1);
		}
	}
}
