/*
 * Defines two flag sets whose bit values don't overlap. Backup bits run from 1 to 128 and restore
 * bits from 256 to 16384, so members of both sets fit in one integer without colliding.
 */
using System;
using FirebirdSql.Data.Common;

namespace FirebirdSql.Data.Services;

[Flags]
public enum FbBackupFlags {
	IgnoreChecksums = 1,
	IgnoreLimbo = 2,
	MetaDataOnly = 4,
	NoGarbageCollect = 8,
	OldDescriptions = 16,
	NonTransportable = 32,
	Convert = 64,
	Expand = 128,
}

[Flags]
public enum FbRestoreFlags {
	DeactivateIndexes = 256,
	NoShadow = 512,
	NoValidity = 1024,
	IndividualCommit = 2048,
	Replace = 4096,
	Create = 8192,
	UseAllSpace = 16384,
}

public delegate void ServiceOutputEventHandler(object sender, ServiceOutputEventArgs e);
