// Stands in for DevExpress: a namespace that the project's files import without naming a type from it.
namespace DevExpress.XtraCharts.Designer { internal static class NamespaceMarker { } }
