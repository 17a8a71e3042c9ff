/*
 * Wraps text into lines no wider than a given width. Carriage returns are removed and tabs become
 * four spaces. The text is split into word, space and newline tokens, which are packed greedily
 * into lines. Widths are measured through CStringCalc with the font stored in a static field. The
 * function returns the total height, the line count times the sample line height times the line
 * spacing.
 */
using System;
using System.Drawing;
using System.Collections.Specialized;

using GalneVia.Util;

namespace GalneVia.Draw
{
	/// <summary>
	/// Summary description for CTextWrap.
	/// </summary>
	internal class CTextWrap
	{
		public CTextWrap()
		{
		}

		private const int TYPE_WORD = 0;
		private const int TYPE_NEWLINE = 1;
		private const int TYPE_SPACE = 2;

		/// <summary>
		/// Set at the start of WrapText and read by ExceedWrapWidth during that call, so wrapping
		/// relies on this shared value.
		/// </summary>
		private static Font m_currentFont = null;
		public static double WrapText(string text, Font font, double linespace, double wrapWidth,
			StringCollection lineList)
		{
			StringCollection linetypeList;
			linetypeList = new StringCollection();
			// The line-type results are collected and then discarded.
			return WrapText(text, font, linespace, wrapWidth, lineList, linetypeList);
		}

		/// <summary>
		/// Fills lineList with the lines and linetypeList with whether each line ended at a newline
		/// (1) or a wrap (0). For example, 4 lines at textH 15 and spacing 1 return 60.
		/// </summary>
		public static double WrapText(string text, Font font, double linespace, double wrapWidth,
			StringCollection lineList, StringCollection linetypeList)
		{
			string data = text;

			if (data.IndexOf("\r") >= 0)
			{
				// Remove carriage return
				data = CStringUtil.ReplaceString(data, "\r", "");
			}

			if (data.IndexOf("\t") >= 0)
			{
				// Replace tab with spaces
				data = CStringUtil.ReplaceString(data, "\t", "    ");
			}

			m_currentFont = font;
			
			StringCollection  wordList;
			StringCollection  typeList;

			wordList = new StringCollection();
			typeList = new StringCollection();
			String_To_Space_NewLine_Word(data, wordList, typeList);

			WrapToLines(wordList, typeList, wrapWidth, lineList, linetypeList);

			double textH;
			CStringCalc.CalcStringSize("World Wide Web", m_currentFont, out textH);
			
			double h;

			// Set the height
			h = textH * linespace * lineList.Count;
			// lineList.Count may be 0, which will cause h = 0
			return h;
		}

		/// <summary>
		/// Splits data into tokens, each with a type code in the parallel typeList. For example,
		/// "ab c\nd" becomes "ab"(word), " "(space), "c"(word), ""(newline), "d"(word). Each space
		/// is its own token, so runs of spaces are kept.
		/// </summary>
		private static void String_To_Space_NewLine_Word(string data, StringCollection wordList, StringCollection typeList)
		{
			int i;
			int lenData;
			lenData = data.Length;
			int last;
			last = 0;
			for (i = 0; i < lenData; i++)
			{
				if (data.Substring(i, 1) == "\n")
				{
					if (i == last)
					{
						wordList.Add("");
						typeList.Add("" + TYPE_NEWLINE);
					}
					else if (i - last > 0)
					{
						wordList.Add(data.Substring(last, i - last));
						typeList.Add("" + TYPE_WORD);
						wordList.Add("");
						typeList.Add("" + TYPE_NEWLINE);
					}
					
					last = i + 1;
				}
				else if (data.Substring(i, 1) == " ")
				{
					if (i == last)
					{
						wordList.Add(" ");
						typeList.Add("" + TYPE_SPACE);
					}
					else if (i - last > 0)
					{
						wordList.Add(data.Substring(last, i - last));
						typeList.Add("" + TYPE_WORD);
						wordList.Add(" ");
						typeList.Add("" + TYPE_SPACE);
					}
					last = i + 1;
				}
			}
			// Adds the text after the last separator as a final word. This is skipped when the
			// data ends with a space or newline.
			if (lenData - 1 - last >= 0)
			{
				wordList.Add(data.Substring(last, lenData - last));
				typeList.Add("" + TYPE_WORD);
			}
		}
		
		private static void WrapToLines(StringCollection wordList, StringCollection typeList, double wrapWidth,
			StringCollection lineList, StringCollection linetypeList)
		{
			int howMany;
			howMany = wordList.Count;
			string word, newWord, extractedWord, currentLine;
			currentLine = "";
			
			for (int i = 0; i < howMany; i++)
			{
				// A newline ends the line even when it is empty, so blank lines are kept.
				if (Convert.ToInt32(typeList[i]) == TYPE_NEWLINE)
				{
					// Store in lineList
					lineList.Add(currentLine);
					linetypeList.Add("" + TYPE_NEWLINE);
					currentLine = "";
				}
				else
				{
					word = wordList[i];
					if (word == "")
					{
						// do nothing
					}
					else
					{
						newWord = currentLine + word;
						// A token wider than the full width is split across lines by itself, after
						// flushing any pending text.
						if (ExceedWrapWidth(word, wrapWidth))
						{
							if (currentLine != "")
							{
								// Store in lineList
								lineList.Add(currentLine);
								linetypeList.Add("" + TYPE_WORD);
								currentLine = "";
							}

							while (ExceedWrapWidth(word, wrapWidth))
							{
								// Cuts off the longest prefix that fits and keeps the rest in
								// word. The part that fits is left for currentLine below.
								extractedWord = TruncateString(word, wrapWidth, out word);
								lineList.Add(extractedWord);
								linetypeList.Add("" + TYPE_WORD);
								// can't match, so Store in lineList

								// reset currentLine
								currentLine = "";
							}						
						}
						else if (ExceedWrapWidth(newWord, wrapWidth))
						{
							// We need to consider the space not included in the line but it is at the end
							if (word == " ")
							{
								// A space that would open the new line is dropped.
								word = "";
							}
							// Store in lineList
							lineList.Add(currentLine);
							linetypeList.Add("" + TYPE_WORD);
							currentLine = "";
						}
						currentLine = currentLine + word;
					}
				}
			}

			// If there is anything left in the line, store it in lineList
			if (currentLine != "")
			{
				// Store in lineList
				lineList.Add(currentLine);
				// The last line is recorded with the newline type.
				linetypeList.Add("" + TYPE_NEWLINE);
			}
		}

		private static bool ExceedWrapWidth(string sIn, double wrapWidth)
		{
			double textH;
			double textW;
			textW = CStringCalc.CalcStringSize(sIn, m_currentFont, out textH);
			return (textW > wrapWidth);
		}

		/// <summary>
		/// Returns the longest prefix of sIn that fits and puts the rest in sOut. For example, if
		/// "abc" fits but "abcd" does not, "abcdef" yields "abc" and "def".
		/// </summary>
		private static string TruncateString(string sIn, double wrapWidth, out string sOut)
		{
			string stmp = sIn;

			int lenS = stmp.Length;
			string tmpS;
			for (int lenTmpS = 0; lenTmpS < lenS; lenTmpS++)
			{
				tmpS = stmp.Substring(0, lenTmpS + 1);
				// always take at least one character so the caller makes progress
				if (lenTmpS > 0 && ExceedWrapWidth(tmpS, wrapWidth))
				{
					sOut = stmp.Substring(lenTmpS, lenS - lenTmpS);
					return stmp.Substring(0, lenTmpS);
				}
			}
			sOut = "";
			return stmp;

	}
	}
}
