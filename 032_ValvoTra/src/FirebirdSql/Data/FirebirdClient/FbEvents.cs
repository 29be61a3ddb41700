/*
 * Declares three handler delegates. Each takes a sender object and a typed event-argument object.
 */
using System.Security;

namespace FirebirdSql.Data.FirebirdClient;

public delegate void FbRemoteEventEventHandler(object sender, FbRemoteEventEventArgs e);
public delegate void FbRowUpdatedEventHandler(object sender, FbRowUpdatedEventArgs e);
public delegate void FbRowUpdatingEventHandler(object sender, FbRowUpdatingEventArgs e);
