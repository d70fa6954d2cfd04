// Stands in for DevExpress: bar namespaces that the project's files import without naming a type from them; a using
// directive needs the namespace to exist, so each holds one internal marker.
namespace DevExpress.XtraBars.Docking2010.Customization { internal static class NamespaceMarker { } }
