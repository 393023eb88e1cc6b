/*
 * Requests are held in SQLite rows, serialized with BinaryFormatter. The request manager reads
 * them back through GetPending and then calls Remove, SetRetries or MoveToDeadLetter by RequestId,
 * depending on how the dispatch went. Every operation opens its own connection from the stored
 * connection string and disposes it afterwards, so no connection is kept between calls. Each
 * table's autoincrement Sequence column gives the queue order, and RequestId is unique within a
 * table.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;
using Mono.Data.Sqlite;
using Microsoft.Practices.SmartClient.DisconnectedAgent;

namespace Valvatec.SmartClient.DisconnectedAgent
{
	/// <summary>
	/// A request waiting in the queue, with the number of retries it has had.
	/// </summary>
	internal class QueuedRequest
	{
		/// <summary>
		/// Deserialized from the row's Request column.
		/// </summary>
		public Request Request;
		/// <summary>
		/// The count of failed attempts the manager has recorded; it is 0 when a row is inserted
		/// and again whenever Move copies a row.
		/// </summary>
		public int Retries;
	}

	/// <summary>
	/// Keeps the queued requests, serialized, in two tables of an SQLite database: the pending
	/// requests in the table named after the queue, the dismissed and expired ones in its dead-letter
	/// table. The requests therefore survive a restart of the program.
	/// </summary>
	public class ExtendedDatabaseRequestQueue : IRequestQueue
	{
		private readonly string _connectionString;
		private readonly string _table;
		private readonly string _deadLetterTable;

		public event EventHandler<RequestEnqueuedEventArgs> RequestEnqueued;

		public ExtendedDatabaseRequestQueue(string connectionString, string queueName)
		{
			_connectionString = connectionString;
			_table = queueName;
			// For a queue named Orders, the dead letters go to OrdersDeadLetter.
			_deadLetterTable = queueName + "DeadLetter";

			string file = new SqliteConnectionStringBuilder(connectionString).DataSource;
			// SQLite needs the folder to exist before it can create the file; a relative Data
			// Source resolves against the current directory.
			string folder = Path.GetDirectoryName(Path.GetFullPath(file));
			Directory.CreateDirectory(folder);

			// Both tables share one layout so that Move can copy rows between them. IF NOT EXISTS
			// keeps existing tables and their rows at every start.
			Execute(String.Format("CREATE TABLE IF NOT EXISTS [{0}] (Sequence INTEGER PRIMARY KEY AUTOINCREMENT, RequestId TEXT NOT NULL UNIQUE, Retries INTEGER NOT NULL, Request BLOB NOT NULL);", _table));
			Execute(String.Format("CREATE TABLE IF NOT EXISTS [{0}] (Sequence INTEGER PRIMARY KEY AUTOINCREMENT, RequestId TEXT NOT NULL UNIQUE, Retries INTEGER NOT NULL, Request BLOB NOT NULL);", _deadLetterTable));
		}

		public void Enqueue(Request request)
		{
			byte[] contents;
			using (MemoryStream stream = new MemoryStream())
			{
				new BinaryFormatter().Serialize(stream, request);
				contents = stream.ToArray();
			}
			// RequestId is UNIQUE, so queuing the same request twice makes this insert throw, and
			// no event is raised.
			Execute(String.Format("INSERT INTO [{0}] (RequestId, Retries, Request) VALUES (@id, 0, @request);", _table), request.RequestId, contents);

			// Copying the handler to a local keeps a concurrent unsubscribe from leaving it null
			// between the check and the call. The manager subscribes here to wake its dispatch
			// thread.
			EventHandler<RequestEnqueuedEventArgs> handler = RequestEnqueued;
			if (handler != null)
			{
				handler(this, new RequestEnqueuedEventArgs(request));
			}
		}

		public int GetCount()
		{
			using (SqliteConnection connection = Open())
			using (SqliteCommand command = new SqliteCommand(String.Format("SELECT COUNT(*) FROM [{0}];", _table), connection))
			{
				// Counts only the pending table; dead letters are not included.
				return Convert.ToInt32(command.ExecuteScalar());
			}
		}

		/// <summary>
		/// The pending requests in the order they were queued.
		/// </summary>
		internal List<QueuedRequest> GetPending()
		{
			List<QueuedRequest> requests = new List<QueuedRequest>();
			using (SqliteConnection connection = Open())
			using (SqliteCommand command = new SqliteCommand(String.Format("SELECT Retries, Request FROM [{0}] ORDER BY Sequence;", _table), connection))
			using (SqliteDataReader reader = command.ExecuteReader())
			{
				while (reader.Read())
				{
					using (MemoryStream stream = new MemoryStream((byte[])reader["Request"]))
					{
						// An exception from deserializing any row ends the call with no list
						// returned.
						requests.Add(new QueuedRequest() { Retries = Convert.ToInt32(reader["Retries"]), Request = (Request)new BinaryFormatter().Deserialize(stream) });
					}
				}
			}
			return requests;
		}

		internal void Remove(Guid requestId)
		{
			// An id that is not in the table changes nothing.
			Execute(String.Format("DELETE FROM [{0}] WHERE RequestId = @id;", _table), requestId);
		}

		internal void SetRetries(Guid requestId, int retries)
		{
			// The blob is passed as null so that only @id and @retries get bound.
			Execute(String.Format("UPDATE [{0}] SET Retries = @retries WHERE RequestId = @id;", _table), requestId, null, retries);
		}

		internal void MoveToDeadLetter(Guid requestId)
		{
			// The dead-letter row starts again with Retries 0.
			Move(_table, _deadLetterTable, requestId);
		}

		/// <summary>
		/// Puts every dead letter back at the end of the queue, with no retries counted, and
		/// announces each as enqueued.
		/// </summary>
		internal void RequeueDeadLetters()
		{
			// All dead letters are read and this connection is closed before any is moved, so each
			// Move runs on its own connection with no reader open.
			List<Request> requests = new List<Request>();
			using (SqliteConnection connection = Open())
			using (SqliteCommand command = new SqliteCommand(String.Format("SELECT Request FROM [{0}] ORDER BY Sequence;", _deadLetterTable), connection))
			using (SqliteDataReader reader = command.ExecuteReader())
			{
				while (reader.Read())
				{
					using (MemoryStream stream = new MemoryStream((byte[])reader["Request"]))
					{
						requests.Add((Request)new BinaryFormatter().Deserialize(stream));
					}
				}
			}
			foreach (Request request in requests)
			{
				// The request goes to the end of the queue with a new Sequence and no retries, and
				// the event that follows wakes the manager.
				Move(_deadLetterTable, _table, request.RequestId);
				EventHandler<RequestEnqueuedEventArgs> handler = RequestEnqueued;
				if (handler != null)
				{
					handler(this, new RequestEnqueuedEventArgs(request));
				}
			}
		}

		private void Move(string fromTable, string toTable, Guid requestId)
		{
			using (SqliteConnection connection = Open())
			using (SqliteTransaction transaction = connection.BeginTransaction())
			{
				// The INSERT…SELECT copies the row and the DELETE removes it from the source,
				// inside one transaction. If the id already exists in the target table, the insert
				// throws and the transaction is not committed, so the row stays where it was. An
				// absent id affects no rows.
				using (SqliteCommand command = new SqliteCommand(String.Format("INSERT INTO [{1}] (RequestId, Retries, Request) SELECT RequestId, 0, Request FROM [{0}] WHERE RequestId = @id; DELETE FROM [{0}] WHERE RequestId = @id;", fromTable, toTable), connection, transaction))
				{
					command.Parameters.AddWithValue("@id", requestId.ToString());
					command.ExecuteNonQuery();
				}
				transaction.Commit();
			}
		}

		/// <summary>
		/// Binds only the parameters that are given, so the SQL must use exactly those names. Ids
		/// are bound in their string form to match the TEXT column.
		/// </summary>
		private void Execute(string sql, Guid? requestId = null, byte[] request = null, int? retries = null)
		{
			using (SqliteConnection connection = Open())
			using (SqliteCommand command = new SqliteCommand(sql, connection))
			{
				if (requestId.HasValue) command.Parameters.AddWithValue("@id", requestId.Value.ToString());
				if (request != null) command.Parameters.AddWithValue("@request", request);
				if (retries.HasValue) command.Parameters.AddWithValue("@retries", retries.Value);
				command.ExecuteNonQuery();
			}
		}

		/// <summary>
		/// The caller owns the open connection and must dispose it.
		/// </summary>
		private SqliteConnection Open()
		{
			SqliteConnection connection = new SqliteConnection(_connectionString);
			connection.Open();
			return connection;
		}
	}
}
