/*
 * Writes an ini file into the logger's folder under the application data folder and initializes
 * the logger as a text log from its CSTESTS section. It then checks that two entries reach the
 * file in the ini's layout.
 */
using System;
using System.IO;
using AlmeDex.OBVARIX.Logger;
using Xunit;

namespace CsTests
{
  public class LoggerTests
  {
    [Fact]
    public void LoggerInitFromIniThenWriteLogAppendsEntryToTextFile()
    {
      DPSLogger.IniFileSubPath = @"\AlmeDexOBVARIX\DraveTecTests\";
      string iniDir = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + DPSLogger.IniFileSubPath;
      Directory.CreateDirectory(iniDir);
      string iniFile = iniDir + DPSLogger.IniFileName;
      // GLOBALS is off and CSTESTS on, at level d; a TRACE entry is written as DEBUG, as the
      // assertion below expects.
      File.WriteAllText(iniFile, "[GLOBALS]\nACTIVATE=N\n\n[CSTESTS]\nACTIVATE=S\nTYPE=Text\nLEVEL=d\nFILENAME=cstests.log\nLAYOUT=${level:uppercase=true} | ${message}\n");
      string logFile = Path.Combine(Path.GetDirectoryName(Path.GetFullPath(iniFile)), "cstests.log");
      // Deleted first so the file holds only this run's lines.
      File.Delete(logFile);

      Assert.Equal(0, DPSLogger.LoggerInit(DPSLogger.LoggerType.MANAGED, "cstests"));
      DPSLogger.WriteLog(DPSLogger.LogLevel.ERROR, "first entry");
      DPSLogger.WriteLog(DPSLogger.LogLevel.TRACE, "trace entry");
      // Flushed so that NLog has written both entries before the file is read.
      NLog.LogManager.Flush();

      string[] lines = File.ReadAllLines(logFile);
      Assert.Equal(new[] { "ERROR | first entry", "DEBUG | trace entry" }, lines);
    }
  }
}
