/*
 * Three trigger action values numbered 0 to 2, with Insert at zero.
 */
namespace FirebirdSql.Data.Server;

public enum FbTriggerActionType {
	Insert,
	Delete,
	Update
}
