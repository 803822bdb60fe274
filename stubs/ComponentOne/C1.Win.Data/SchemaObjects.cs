// Stand-in for the ComponentOne data component (C1.Data) schema objects, written from the program's calls.
// Contract between C1.Data's C1DataSet and the data-set definitions of the part slDataLibrary.
using System.Collections.Generic;

namespace C1.Data.SchemaObjects
{
    /// <summary>A named data set: its table views and the relations between them.</summary>
    public class DataSetDef
    {
        public string Name;
        public List<TableViewDef> TableViews = new List<TableViewDef>();
        public List<RelationDef> Relations = new List<RelationDef>();
    }

    /// <summary>One table view of a data set.</summary>
    public class TableViewDef
    {
        public string Name;
        /// <summary>SELECT ... FROM ... [WHERE ...], no ORDER BY.</summary>
        public string SelectCommand;
        /// <summary>Base table written back on Update; null = read-only.</summary>
        public string UpdateTable;
        public string[] PrimaryKey;
        /// <summary>Identity column of UpdateTable, null when none.</summary>
        public string IdentityColumn;
    }

    /// <summary>A parent/child relation between two table views.</summary>
    public class RelationDef
    {
        public string Name, ParentTableView, ChildTableView;
        public string[] ParentColumns, ChildColumns;
    }

    /// <summary>What a schema class (e.g. Syvoza.slDataLibrary.DataClass) gives C1DataSet.</summary>
    public interface IDataLibrary
    {
        DataSetDef GetDataSetDef(string name);
        /// <summary>Opened or not; built from the program's own connection settings.</summary>
        System.Data.IDbConnection CreateConnection();
    }
}
