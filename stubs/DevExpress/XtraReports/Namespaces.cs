// Stands in for DevExpress: namespaces that the project's files import without naming a type from them.
namespace DevExpress.XtraReports { internal static class NamespaceMarker { } }
namespace DevExpress.XtraReports.UI { internal static class NamespaceMarker { } }
