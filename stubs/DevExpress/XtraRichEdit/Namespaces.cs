// Stands in for DevExpress: namespaces that the project's files import without naming a type from them.
namespace DevExpress.XtraRichEdit.API.Native { internal static class NamespaceMarker { } }
namespace DevExpress.XtraRichEdit.Export.Rtf { internal static class NamespaceMarker { } }
