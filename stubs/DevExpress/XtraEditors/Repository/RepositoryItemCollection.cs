// Stands in for DevExpress (DevExpress.XtraEditors.Repository.RepositoryItemCollection): the repository items a tree
// list or ribbon keeps; Add(name) makes a new item of the kind named (for "CheckEdit", a RepositoryItemCheckEdit).
using System;
using System.Collections.ObjectModel;

namespace DevExpress.XtraEditors.Repository
{
    public class RepositoryItemCollection : Collection<RepositoryItem>
    {
        public void AddRange(RepositoryItem[] items) { foreach (var item in items) Add(item); }

        /// <summary>Adds and returns a new repository item of the kind whose name follows "RepositoryItem".</summary>
        public RepositoryItem Add(string editorName)
        {
            var type = typeof(RepositoryItem).Assembly.GetType(typeof(RepositoryItem).FullName + editorName, true);
            var item = (RepositoryItem)Activator.CreateInstance(type);
            Add(item);
            return item;
        }
    }
}
