/*
 * Holds shared-string entries and turns them, and other strings, into length-prefixed byte
 * layouts. SharedStringEntry pairs text with an optional block of formatting-run bytes.
 * StringKeyHasher orders the entries, and CellValueEncoder builds the encoded forms.
 */
using System;
using System.Collections.Generic;
using System.Text;

namespace Bytescout.XLS.Records2
{
	internal class SharedStringEntry
	{
		internal string Text;
		internal byte[] FormattingRuns;
		public SharedStringEntry(string S)
		{
			Text = S;
		}
		public SharedStringEntry(string S, byte[] format) : this(S)
		{
			FormattingRuns = format;
		}
		public override int GetHashCode()
		{
			if(FormattingRuns != null)
			{
				string s = Text + FormattingRuns.ToString();
				return s.GetHashCode();
			}
			else
			{
				return Text.GetHashCode();
			}
		}
		/// <summary>
		/// Tells apart any two entries that differ in text or formatting runs, which the hash code
		/// cannot; base64 holds no '\0', so the runs and the text cannot run into each other.
		/// </summary>
		internal string Key
		{
			get { return (FormattingRuns == null ? "" : Convert.ToBase64String(FormattingRuns)) + "\0" + Text; }
		}

	}

	/// <summary>
	/// Orders entries by Text alone, case-sensitively, so entries that differ only in formatting
	/// runs compare as equal.
	/// </summary>
	internal class StringKeyHasher : IComparer<SharedStringEntry>
	{
		public int Compare(SharedStringEntry x, SharedStringEntry y)
		{
			return string.Compare(x.Text, y.Text, false);
		}

	}
	
	internal static class CellValueEncoder
	{
		public static byte[] EncodeString(string s)
		{
			return EncodeShortUnicode(s);
		}
		/// <summary>
		/// One length byte holding the character count, a flag byte of 1, then UTF-16LE text. For
		/// example, "ab" becomes 02 01 61 00 62 00.
		/// </summary>
		public static byte[] EncodeShortUnicode(string s)
		{
			List<byte> list = new List<byte>();
			list.Add((byte)s.Length);
			list.Add(1);
			list.AddRange(Encoding.Unicode.GetBytes(s));
			return list.ToArray();
		}
		/// <summary>
		/// Same layout as the short form, but with a 16-bit character count.
		/// </summary>
		public static byte[] EncodeUnicode(string s)
		{
			List<byte> list = new List<byte>();
			list.AddRange(BitConverter.GetBytes((ushort)s.Length));
			list.Add(1);
			list.AddRange(Encoding.Unicode.GetBytes(s));
			return list.ToArray();
		}
		/// <summary>
		/// Writes a 16-bit character count, then flag 1 for plain text or 9 when runs follow. With
		/// runs, a 16-bit run count comes before the text and the run bytes come last. The count is
		/// the byte length divided by 4, so each run takes 4 bytes. For example, "Hi" without runs
		/// gives 02 00 01 48 00 69 00.
		/// </summary>
		public static byte[] EncodeSharedString(SharedStringEntry s)
		{
			List<byte> list = new List<byte>();
			list.AddRange(BitConverter.GetBytes((ushort)s.Text.Length));
			if(s.FormattingRuns != null)
			{
				list.Add(9);
				list.AddRange(BitConverter.GetBytes((ushort)(s.FormattingRuns.Length / 4)));
				list.AddRange(Encoding.Unicode.GetBytes(s.Text));
				list.AddRange(s.FormattingRuns);
			}
			else
			{
				list.Add(1);
				list.AddRange(Encoding.Unicode.GetBytes(s.Text));
			}
			return list.ToArray();
		}
		/// <summary>
		/// A length byte, then Encoding.Default bytes, with no flag byte. The prefix counts
		/// characters, not encoded bytes.
		/// </summary>
		public static byte[] EncodeShortAnsi(string s)
		{
			List<byte> list = new List<byte>();
			list.Add((byte)s.Length);
			Encoding encoding = Encoding.Default;
			list.AddRange(encoding.GetBytes(s));
			return list.ToArray();
		}

	}
}
