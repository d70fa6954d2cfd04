// Stands in for DevExpress (DevExpress.Skins and DevExpress.UserSkins): there is no skin engine, so no skin is held;
// the registrations and the form-skin switch are kept as flags.
using System.Collections.Generic;

namespace DevExpress.Skins
{
    public class SkinContainer
    {
        public SkinContainer(string skinName, bool isEmbedded) { SkinName = skinName; IsEmbedded = isEmbedded; }
        public string SkinName { get; }
        public bool IsEmbedded { get; }
    }

    public class SkinManager
    {
        public static SkinManager Default { get; } = new SkinManager();
        public static bool AllowFormSkins { get; private set; }
        public static void EnableFormSkins() { AllowFormSkins = true; }

        /// <summary>The skins that can be chosen: none, since no skin is drawn.</summary>
        public List<SkinContainer> Skins { get; } = new List<SkinContainer>();
        public List<string> RegisteredSets { get; } = new List<string>();
    }
}

namespace DevExpress.UserSkins
{
    public static class BonusSkins
    {
        public static void Register() { DevExpress.Skins.SkinManager.Default.RegisteredSets.Add("Bonus"); }
    }

    public static class OfficeSkins
    {
        public static void Register() { DevExpress.Skins.SkinManager.Default.RegisteredSets.Add("Office"); }
    }
}
