// Stands in for DevExpress: namespaces that the project's files import without naming a type from them.
namespace DevExpress.XtraSpreadsheet.Commands { internal static class NamespaceMarker { } }
namespace DevExpress.XtraSpreadsheet.Import.Csv { internal static class NamespaceMarker { } }
namespace DevExpress.XtraSpreadsheet.Services { internal static class NamespaceMarker { } }
