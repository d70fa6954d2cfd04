// Stands in for DevExpress (DevExpress.XtraEditors.DXErrorProvider.DXValidationProvider): a validation component the
// configuration form declares; it holds no rules.
using System.ComponentModel;

namespace DevExpress.XtraEditors.DXErrorProvider
{
    public class DXValidationProvider : Component
    {
        public DXValidationProvider() { }
        public DXValidationProvider(IContainer container) { container?.Add(this); }
    }
}
