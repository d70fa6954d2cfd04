// Stands in for DevExpress: namespaces that the project's files import without naming a type from them; a using
// directive needs the namespace to exist, so each holds one internal marker.
namespace DevExpress.XtraLayout.Utils { internal static class NamespaceMarker { } }
namespace DevExpress.XtraLayout.Customization { internal static class NamespaceMarker { } }
namespace DevExpress.XtraDialogs { internal static class NamespaceMarker { } }
namespace DevExpress.Tab.Native { internal static class NamespaceMarker { } }
