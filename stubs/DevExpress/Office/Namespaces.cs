// Stands in for DevExpress: namespaces of the document controls' common core that the project's files import
// without naming a type from them.
namespace DevExpress.Office.Utils { internal static class NamespaceMarker { } }
namespace DevExpress.Office.Layout { internal static class NamespaceMarker { } }
