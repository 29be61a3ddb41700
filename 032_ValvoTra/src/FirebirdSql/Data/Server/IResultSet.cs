/*
 * Internal contract with a boolean Read, an index-based GetValue returning object, and Close.
 */
using FirebirdSql.Data.Isql;

namespace FirebirdSql.Data.Server;

internal interface IResultSet {
	void Close();
	object GetValue(int i);
	bool Read();
}
