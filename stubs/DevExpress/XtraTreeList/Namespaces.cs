// Stands in for DevExpress: tree-list namespaces that the project's files import without naming a type from them; a
// using directive needs the namespace to exist, so each holds one internal marker.
namespace DevExpress.XtraTreeList.Nodes.Operations { internal static class NamespaceMarker { } }
namespace DevExpress.XtraTreeList.Menu { internal static class NamespaceMarker { } }
namespace DevExpress.XtraTreeList.StyleFormatConditions { internal static class NamespaceMarker { } }
namespace DevExpress.XtraTreeList.Data { internal static class NamespaceMarker { } }
