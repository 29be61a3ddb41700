/*
 * Three server kinds. Default is zero, so an unset value selects Default.
 */
namespace FirebirdSql.Data.FirebirdClient;

public enum FbServerType {
	Default,
	Embedded,
	Context
}
