/*
 * Builds two plugin entries under the current user's registry before each test and deletes the
 * whole tree afterwards. The tests then check that the factory loads the DLL named for an ATR, and
 * returns null for a disabled entry or a missing DLL.
 */
using System;
using Microsoft.Win32;
using Xunit;
using ZapCard.plugin;

namespace CsTests
{
  /// <summary>
  /// Shares a collection with other tests that use the same registry keys, so they do not run in
  /// parallel.
  /// </summary>
  [Collection("ZapCard plugins")]
  public class PluginTests : IDisposable
  {
    const string Root = @"Software\Cyberia\ZapCard\Plugins";

    public PluginTests()
    {
      using (RegistryKey key = Registry.CurrentUser.CreateSubKey(Root + @"\TestCard"))
      {
        // The key's default value holds the DLL file name that the factory loads.
        key.SetValue("", "TestPlugin.dll");
        key.SetValue("ATR", "3B:TEST");
        key.SetValue("Enabled", 1);
      }
      using (RegistryKey key = Registry.CurrentUser.CreateSubKey(Root + @"\MissingCard"))
        key.SetValue("", "NoSuchPlugin.dll");
    }

    public void Dispose()
    {
      // false: no exception if the tree is already gone.
      Registry.CurrentUser.DeleteSubKeyTree(Root, false);
    }

    [Fact]
    public void FactoryCreatesThePluginFromTheDllThatPluginInfoNames()
    {
      PluginInfo info = PluginInfo.FindPluginFromATR("3B:TEST");

      object plugin = PluginFactory.Create(info, typeof(IZapCardPlugin));

      Assert.IsAssignableFrom<IZapCardPlugin>(plugin);
      Assert.Equal("TestPlugin.TestCardPlugin", plugin.GetType().FullName);
      Assert.Equal(0, ((IZapCardPlugin)plugin).GetLastError());
    }

    [Fact]
    public void FactoryRefusesADisabledPluginAndAMissingDll()
    {
      var disabled = new PluginInfo("TestCard");
      disabled.Enabled = false;

      Assert.Null(PluginFactory.Create(disabled, typeof(IZapCardPlugin)));
      // A new PluginInfo reads Enabled as false, so setting the property wrote through to the
      // registry.
      Assert.False(new PluginInfo("TestCard").Enabled);
      // The entry exists but its DLL does not; the factory yields null rather than throwing.
      Assert.Null(PluginFactory.Create(new PluginInfo("MissingCard"), typeof(IZapCardPlugin)));
    }
  }
}
