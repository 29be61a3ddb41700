// Stand-in for the DAO COM library: the engine, workspace, database, table, recordset and field
// objects that the editor's S7 symbol import opens. There is no Jet engine here.
namespace DAO
{
	public class PrivDBEngine { }
	public class Workspace { }
	public class Database { }
	public class TableDef { }
	public class Recordset { }
	public class Field { }
}
