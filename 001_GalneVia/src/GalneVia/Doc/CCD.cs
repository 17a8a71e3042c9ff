/*
 * Converts text to and from a one-line form by swapping line feeds, double quotes and tabs for the
 * control characters ACK, NAK and SYN. It also holds the separator strings and newline constants
 * used elsewhere in the document code. ReplaceWithTokens encodes and ReplaceTokens decodes, and
 * CPage.NewObject runs the decoder on object data, format and attribute text.
 */
using System;
using Generic.Util;

namespace GalneVia.Doc
{
	internal class CCD
	{
    public const string CTRL_OP = ".";
    public const string PROP_SEP = "=";
    public const string MTHD_SEP_LEFT = "(";
    public const string MTHD_SEP_RIGHT = ")";
    public const string CSHARP_LINE_SEP = ";";
    public static string DQ = ""+chDQ;
    public const string DOCNAME = "doc";

    public const char chTAB = (char)9;
    public const char chCR = (char)13;
    public const char chLF = (char)10;
    public const char chDQ = (char)34;
    public const char chACK = (char)6;
    public const char chNAK = (char)21;
    public const char chSYN = (char)22;
    private static string ACK = ""+chACK;
    private static string NAK = ""+chNAK;
    private static string SYN = ""+chSYN;
    public static string NUL = "";

		/// <summary>
		/// Carriage returns are dropped rather than tokenized. For "a\r\nb", the CR goes and the LF
		/// becomes ACK, so ReplaceTokens gives back "a\nb".
		/// </summary>
		public static string ReplaceWithTokens( string s )
		{
			if ( s.IndexOf(CCD.chCR) != -1 ) {
				s = Util.CStringUtil.ReplaceString( s, ""+chCR, CCD.NUL );
			}
			if ( s.IndexOf(CCD.chLF) != -1 ) {
				s = s.Replace( CCD.chLF, CCD.chACK );
			}
			if ( s.IndexOf(CCD.chDQ) != -1 ) {
				s = s.Replace( CCD.chDQ, CCD.chNAK );
			}
			if ( s.IndexOf(CCD.chTAB) != -1 ) {
				s = s.Replace( CCD.chTAB, CCD.chSYN );
			}
			return s;
		}

		/// <summary>
		/// ACK, NAK or SYN characters already in the input also come back as LF, quote or tab,
		/// because the decoder cannot tell them from tokens.
		/// </summary>
		public static string ReplaceTokens( string s )
		{
			if ( s.IndexOf(CCD.chACK) != -1 ) {
				s = s.Replace( CCD.chACK, CCD.chLF );
			}
			if ( s.IndexOf(CCD.chNAK) != -1 ) {
				s = s.Replace( CCD.chNAK, CCD.chDQ );
			}
			if ( s.IndexOf(CCD.chSYN) != -1 ) {
				s = s.Replace( CCD.chSYN, CCD.chTAB );
			}
			return s;
		}
    
    public const string CRLF = "\r" + CCD.LF;
    public const string TAB_SPACES = "    ";
    public const string TAB = "\t";
    public const string CR = "\r";
    public const string LF = "\n";
		public static string newline = CCD.CRLF;
	}
}
