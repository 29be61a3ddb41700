/*
 * Combinable validation flags as powers of two. No member uses the value 8.
 */
using System;
using FirebirdSql.Data.Common;

namespace FirebirdSql.Data.Services;

[Flags]
public enum FbValidationFlags {
	ValidateDatabase = 1,
	SweepDatabase = 2,
	MendDatabase = 4,
	CheckDatabase = 16,
	IgnoreChecksum = 32,
	KillShadows = 64,
	Full = 128
}
