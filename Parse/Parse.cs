/*
 * Static helpers for reading text settings: case-insensitive splitting of a string around a
 * marker, breaking a statement into a lowercased command and its value, counting occurrences, and
 * turning "x,y", "#RRGGBB" or "r,g,b" text into points and colors.
 */
using System;
using System.IO;
using System.Drawing;
using System.Globalization;
namespace Parse {
	public class Parse {
		public static string AddExtension ( string filename, string extension ) {
			return Path.HasExtension( filename ) ? filename : filename + extension;
		}
		public static string SplitLeft ( string string1, string string2 ) {
			// Both strings are lowercased, so the match ignores case, but the cut is taken from
			// the original string.
			int i = string1.ToLower().IndexOf( string2.ToLower() );
			if ( i == -1 ) return string1;
			return string1.Substring( 0, i );
		}
		/// <summary>
		/// Unlike SplitLeft, a missing marker gives an empty string rather than the whole input.
		/// </summary>
		public static string LastSplitLeft ( string string1, string string2 ) {
			int i = string1.ToLower().LastIndexOf( string2.ToLower() );
			if ( i == -1 ) return "";
			return string1.Substring( 0, i );
		}
		public static string SplitRight ( string string1, string string2 ) {
			int i = string1.ToLower().IndexOf( string2.ToLower() );
			if ( i == -1 ) return "";
			return string1.Substring( i + string2.Length );
		}
		/// <summary>
		/// With no match the whole input comes back; for example "a.b.c" split on "." gives "c".
		/// </summary>
		public static string LastSplitRight ( string string1, string string2 ) {
			int i = string1.ToLower().LastIndexOf( string2.ToLower() );
			if ( i == -1 ) return string1;
			return string1.Substring( i + string2.Length );
		}
		public static string InStatment ( string s ) {
			return SplitLeft( s, ";" ).Trim();
		}
		public static void SplitStatment( string Statment, ref string Command, ref string Value, string Delimiter ) {
			Command = SplitLeft( Statment, Delimiter ).TrimEnd().ToLower();
			Value = SplitRight( Statment, Delimiter ).TrimStart();
		}
		public static void SplitStatment( string Statment, ref string Command, ref string Value ) {
			SplitStatment( Statment, ref Command, ref Value, "=" );
		}
		public static int CountString ( string string1, string string2 ) {
			// Starting at minus the marker length makes the first search begin at 0; matches don't
			// overlap, so "aaaa" holds "aa" twice, and case is not ignored here.
			int x = -string2.Length, c = 0;
			do {
				x = string1.IndexOf( string2, x + string2.Length );
				if ( x == -1 ) break;
				c++;
			} while ( true );
			return c;
		}
		public static Point ToPoint ( string str ) {
			// Input with no comma throws on args[1]; a third value stays in the second piece and
			// fails to parse.
			string[] args = str.Split( ",".ToCharArray(), 2 );
			return new Point( int.Parse( args[ 0 ] ), int.Parse( args[ 1 ] ) );
		}
		public static PointF ToPointF ( string str ) {
			string[] args = str.Split( ",".ToCharArray(), 2 );
			return new PointF( float.Parse( args[ 0 ] ), float.Parse( args[ 1 ] ) );
		}
		/// <summary>
		/// Alpha is dropped, so ToColor reads the result back as opaque.
		/// </summary>
		public static string HexColor(Color col) {
			return "#" + col.R.ToString("X2") + col.G.ToString("X2") + col.B.ToString("X2");
		}
		public static Color ToColor ( string str ) {
			uint c;
			if ( str.StartsWith("#") ) {
				c = uint.Parse( str.Substring( 1 ), NumberStyles.AllowHexSpecifier );
				// A zero alpha byte is treated as omitted: "#FF0000" becomes 0xFFFF0000, opaque
				// red.
				if ( ( c & 0xFF000000 ) == 0 ) c |= 0xFF000000;
			} else {
				c = uint.Parse( str );
			}
			return Color.FromArgb((int)c);
		}
		public static Color ToColorRgb( string str ) {
			string[] args = str.Split( ",".ToCharArray(), 3 );
			return Color.FromArgb( int.Parse( args[ 0 ] ), int.Parse( args[ 1 ] ), int.Parse( args[ 2 ] ) );
		}
	}
}
