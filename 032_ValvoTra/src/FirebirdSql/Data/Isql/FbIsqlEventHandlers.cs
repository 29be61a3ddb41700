/*
 * Declares two sender-plus-arguments delegates for the command executing and executed events.
 */
namespace FirebirdSql.Data.Isql;

public delegate void CommandExecutedEventHandler(object sender, CommandExecutedEventArgs e);
public delegate void CommandExecutingEventHandler(object sender, CommandExecutingEventArgs e);
