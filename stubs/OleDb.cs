// Stand-in for System.Data.OleDb, as stubs/OleDb.vb: the members dotForumClientThread calls, handed on to MySqlConnector.
using MySqlConnector;

namespace System.Data.OleDb
{
	internal class OleDbConnection
	{
		internal readonly MySqlConnection Inner;
		/// <summary>
		/// The connection string goes to a MySQL connection, not to an OLE DB provider.
		/// </summary>
		public OleDbConnection(string connectionString) { Inner = new MySqlConnection(connectionString); }
	}

	internal class OleDbCommand
	{
		internal readonly MySqlCommand Inner;
		public OleDbCommand(string commandText, OleDbConnection connection) { Inner = new MySqlCommand(commandText, connection.Inner); }
		public MySqlParameterCollection Parameters { get { return Inner.Parameters; } }
	}

	internal class OleDbDataAdapter
	{
		public OleDbCommand SelectCommand;
		public int Fill(DataSet dataSet) { return new MySqlDataAdapter(SelectCommand.Inner).Fill(dataSet); }
	}
}
