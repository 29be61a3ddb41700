/*
 * Three shutdown modes numbered 0 to 2. Forced is the default zero value.
 */
using System.Net.Sockets;
using FirebirdSql.Data.Common;

namespace FirebirdSql.Data.Services;

public enum FbShutdownMode {
	Forced,
	DenyTransaction,
	DenyConnection
}
