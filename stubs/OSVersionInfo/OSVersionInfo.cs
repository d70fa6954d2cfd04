// Stand-in for the JCS OSVersionInfo library (outside code, not served here): only the members that
// 005 MainDllUtl.iLibraryInit writes to its log, read from Environment.OSVersion.
using System;

namespace JCS
{
  public static class OSVersionInfo
  {
    /// <summary>The platform, e.g. "Unix" under Mono on Linux or "Win32NT" on Windows.</summary>
    public static string Name { get { return Environment.OSVersion.Platform.ToString(); } }

    /// <summary>The edition is not told by Environment.OSVersion: empty.</summary>
    public static string Edition { get { return string.Empty; } }

    public static string OSBits { get { return Environment.Is64BitOperatingSystem ? "64 bit" : "32 bit"; } }

    public static string ServicePack { get { return Environment.OSVersion.ServicePack; } }

    public static string VersionString { get { return Environment.OSVersion.VersionString; } }
  }
}
