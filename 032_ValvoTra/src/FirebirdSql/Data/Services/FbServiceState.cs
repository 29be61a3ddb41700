/*
 * Two service states. Closed is zero, so a default value reads as Closed.
 */
using System.Net.Sockets;
using FirebirdSql.Data.Common;

namespace FirebirdSql.Data.Services;

public enum FbServiceState {
	Closed,
	Open
}
