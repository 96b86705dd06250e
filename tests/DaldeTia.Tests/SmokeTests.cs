using Xunit;
using DaldeTia.Com;

public class SmokeTests
{
    [Fact]
    public void MiComIsMade()
    {
        var m = new MiCom();
        Assert.NotNull(m.version);
    }
}
