/*
 * Checks the Parse helpers on the text the program reads, covering cfg statements, route paths,
 * points and colours, what each split variant returns when the marker is absent, and which
 * exceptions bad numbers raise.
 */
using System;
using System.Drawing;
using Xunit;
using P = Parse.Parse;

public class ParseTests
{
    [Fact]
    public void SplitsStatementsAsTheProgramReadsThem()
    {
        // a panel2.cfg line and a route path, as CPanel and openDoc split them
        string command = null, value = null;
        // The command comes back lower-cased, and InStatment cuts the value down to Kmph.
        P.SplitStatment("Subject = Kmph ; speed", ref command, ref value);
        Assert.Equal("subject", command);
        Assert.Equal("Kmph", P.InStatment(value));
        // The marker matches regardless of case, and the result lacks the trailing backslash, so
        // the test appends one.
        Assert.Equal(@"C:\Bve\", P.LastSplitLeft(@"C:\Bve\Railway\route\a.csv", @"\railway\") + @"\");
        Assert.Equal("Track", P.SplitLeft("Track.Sta", "."));
        Assert.Equal("Sta", P.SplitRight("Track.Sta", "."));
        Assert.Equal(new Point(12, -3), P.ToPoint("12,-3"));
        Assert.Equal(Color.FromArgb(255, 255, 0, 0), P.ToColor("#FF0000"));
        // A decimal string is read as a whole ARGB value: 270544960 equals 0x10203040.
        Assert.Equal(Color.FromArgb(0x10203040), P.ToColor("270544960"));
    }

    [Fact]
    public void MissingMarkersFallBackPerVariant()
    {
        Assert.Equal("abc", P.SplitLeft("abc", ";"));
        Assert.Equal("", P.SplitRight("abc", ";"));
        Assert.Equal("", P.LastSplitLeft("abc", ";"));
        Assert.Equal("abc", P.LastSplitRight("abc", ";"));
    }

    [Fact]
    public void MalformedNumbersThrow()
    {
        Assert.Throws<FormatException>(() => P.ToPoint("3,4,5"));
        Assert.Throws<IndexOutOfRangeException>(() => P.ToPoint("3"));
        Assert.Throws<FormatException>(() => P.ToColor("#GG0000"));
    }
}
