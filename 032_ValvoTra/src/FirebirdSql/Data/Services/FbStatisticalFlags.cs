/*
 * Combinable statistics flags, each a distinct power of two from 1 to 16.
 */
using System;
using FirebirdSql.Data.Common;

namespace FirebirdSql.Data.Services;

[Flags]
public enum FbStatisticalFlags {
	DataPages = 1,
	DatabaseLog = 2,
	HeaderPages = 4,
	IndexPages = 8,
	SystemTablesRelations = 16,
}
