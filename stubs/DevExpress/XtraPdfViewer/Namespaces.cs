// Stands in for DevExpress: a namespace that the project's files import without naming a type from it.
namespace DevExpress.XtraPdfViewer.Native { internal static class NamespaceMarker { } }
