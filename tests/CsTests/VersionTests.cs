/*
 * Checks the library's version text, its number form, and that the number reaches
 * MinVerNewCreateTablesRetVal.
 */
using AlmeDex.OBVARIX.FEP;
using Xunit;

namespace CsTests
{
  public class VersionTests
  {
    [Fact]
    public void VersionTextHasFourPartsAndNumberLeavesOutRevision()
    {
      Assert.Equal("1.1.1.0", DPFEPlibrary.GetVersion());
      Assert.Equal(10101, DPFEPlibrary.GetVersionNumber());
      Assert.True(DPFEPlibrary.GetVersionNumber() >= DPFEPlibrary.MinVerNewCreateTablesRetVal);
    }
  }
}
