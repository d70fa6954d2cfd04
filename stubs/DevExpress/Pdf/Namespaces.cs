// Stands in for DevExpress: namespaces that the project's files import without naming a type from them.
namespace DevExpress.Pdf { internal static class NamespaceMarker { } }
namespace DevExpress.Pdf.Native { internal static class NamespaceMarker { } }
