/*
 * Runs the RADIUS console program with all four values given as arguments, against a host that
 * cannot resolve. It checks that the program prints its module and licence lines and still reaches
 * its end.
 */
namespace CSharpTests;

public class ProgramStartTests
{
    [Fact]
    public void RadiusProgramRunsToItsEndWithTypedInput()
    {
        var output = Programs.Run("009_RadiusProgram/src/bin/Debug/RadiusProgram.exe",
            "nothing-here.invalid", "demo", "secret-password", "secret");
        Assert.Contains("Module: AxNetwork.Radius", output);
        Assert.Contains("License Status: No license registered", output);
        Assert.Contains("CheckAccess", output);
        Assert.Contains("Ready", output);
    }
}
