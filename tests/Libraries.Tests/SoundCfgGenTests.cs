/*
 * Builds throwaway folders of empty wave files, runs SoundCfgGen over them and checks the
 * sound.cfg text it writes: which entries appear, which files stand in for missing ones, and how
 * AutoBrake changes the brake section.
 */
using System.IO;
using Xunit;

public class SoundCfgGenTests
{
    static string Folder(params string[] waves)
    {
        // The random name keeps runs apart, and the trailing separator stays because files are
        // only found when SearchDirectory ends with one.
        string dir = Path.Combine(Path.GetTempPath(), "scfg" + Path.GetRandomFileName()) + Path.DirectorySeparatorChar;
        Directory.CreateDirectory(dir);
        foreach (string w in waves) File.WriteAllText(dir + w, "");
        return dir;
    }

    static string Generate(string dir, bool autoBrake)
    {
        var gen = new scfggen.SoundCfgGen { SearchDirectory = dir, AutoBrake = autoBrake };
        // Nothing here creates the out subfolder, so Generate has to create it before writing.
        string cfg = Path.Combine(dir, "out", "sound.cfg");
        gen.Generate(cfg);
        return File.ReadAllText(cfg);
    }

    [Fact]
    public void ListsOnlyTheWavesPresentWithFallbacks()
    {
        // The right-side open entry falls back to DoorOpn.wav, both close entries use DoorCls.wav,
        // and the absent Run1 gets no line.
        string dir = Folder("Run0.wav", "Run2.wav", "DoorOpnL.wav", "DoorOpn.wav", "DoorCls.wav", "Air.wav", "Brake.wav");
        string cfg = Generate(dir, false);
        Assert.Contains("0 = Run0.wav", cfg);
        Assert.DoesNotContain("Run1.wav", cfg);
        Assert.Contains("2 = Run2.wav", cfg);
        Assert.Contains("Open Left = DoorOpnL.wav", cfg);
        Assert.Contains("Open Right = DoorOpn.wav", cfg);
        Assert.Contains("Close Left = DoorCls.wav", cfg);
        Assert.Contains("Close Right = DoorCls.wav", cfg);
        Assert.Contains("BC Release High = Air.wav", cfg);
        Assert.Contains("[Brake Handle]", cfg);
        Assert.Contains("Min = Brake.wav", cfg);
        Assert.DoesNotContain("BP Decomp", cfg);
    }

    [Fact]
    public void AutoBrakeListsDecompressionInsteadOfHandle()
    {
        string cfg = Generate(Folder("Brake.wav", "AirHigh.wav", "Air.wav"), true);
        Assert.Contains("BP Decomp = Brake.wav", cfg);
        Assert.DoesNotContain("[Brake Handle]", cfg);
        // When AirHigh.wav is present, it wins over Air.wav for the release entry.
        Assert.Contains("BC Release High = AirHigh.wav", cfg);
        Assert.DoesNotContain("BC Release High = Air.wav", cfg);
    }

    [Fact]
    public void DirectoryWithoutSeparatorFindsNothing()
    {
        string dir = Folder("Run0.wav");
        string cfg = Generate(dir.TrimEnd(Path.DirectorySeparatorChar), false);
        Assert.DoesNotContain("Run0.wav", cfg);
    }
}
