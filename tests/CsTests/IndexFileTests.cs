/*
 * Round-trips the batch index file through CXmlIndexFileEx: SerializzaBase writes it and
 * DeserializzaBase reads it back. A truncated XML file must instead leave the object empty,
 * invalid and holding an error.
 */
using System.IO;
using AlmeDex.OBVARIX.Utilities;
using Xunit;

namespace CsTests
{
  public class IndexFileTests
  {
    [Fact]
    public void BatchIndexFileIsWrittenAndReadBack()
    {
      string file = Path.Combine(Path.GetTempPath(), "cstests-index", "batch.index");
      var index = new CXmlIndexFileEx { FileName = "lotto.zip", MailSubject = "Invio fatture", TotLottiFatt = 2 };
      // The last constructor argument reads back as LottoFatt, and the one before it as TotFatt.
      index.DatiFatture.Add(new CXmlFileData("12", "2026-12-01", "TD01", "H1", "a.pdf", "allegato", "V1", "S", "100", "7", "K1", "122.00", 1));
      index.DatiFatture.Add(new CXmlFileData("13", "2026-12-02", "TD04", "H2", "", "", "V1", "S", "101", "8", "K2", "-10.00", 2));

      // If writing fails, the object's error message becomes the assertion's message.
      Assert.True(index.SerializzaBase(file), index.GetErrorMsg());
      // Read through a new instance, so every value must come from the file.
      CXmlIndexFileEx back = new CXmlIndexFileEx().DeserializzaBase(file);

      Assert.Equal("lotto.zip", back.FileName);
      Assert.Equal(2, back.TotLottiFatt);
      Assert.Equal(2, back.DatiFatture.Count);
      Assert.Equal("-10.00", back.DatiFatture[1].TotFatt);
      Assert.Equal(2, back.DatiFatture[1].LottoFatt);
    }

    [Fact]
    public void UnreadableIndexFileGivesAnEmptyInvalidObjectWithTheError()
    {
      string file = Path.Combine(Path.GetTempPath(), "cstests-index", "broken.index");
      Directory.CreateDirectory(Path.GetDirectoryName(file));
      // XML that stops inside an element and can't be parsed.
      File.WriteAllText(file, "<CXmlIndexFileEx><FileName>x");
      var index = new CXmlIndexFileEx { FileName = "old" };

      // On failure the instance called is returned, not a new one, with its FileName emptied.
      CXmlIndexFileEx back = index.DeserializzaBase(file);

      Assert.Same(index, back);
      Assert.False(back.IsValid());
      Assert.Equal("", back.FileName);
      Assert.NotEqual("", back.GetErrorMsg());
    }
  }
}
