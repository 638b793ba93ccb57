/*
 * Opens SQLite databases by file path and creates the file when it does not exist yet.
 * CreateConnection first tries the existing-file route, which reports a missing file with
 * FileNotFoundException. That exception is caught and turned into the create route, and the
 * created flag tells the caller which route ran. Both routes read DatabasePassword when they build
 * the connection.
 */
using System;
using System.Data.SQLite;
using System.IO;

namespace HIT.Data.Custom.Connection
{
    internal class ConnectionFactory
    {
        public ConnectionFactory()
        {
        }

        public string DatabasePassword { get; set; }

        /// <summary>
        /// Erzeugt eine SQLiteConnection
        /// </summary>
        /// <exception cref="InvalidOperationException">Datenbank/Datei existiert schon</exception>
        public SQLiteConnection CreateConnection(string path, out bool created)
        {
            // Stays false unless the missing-file route runs; RepositoryFactory uses true to
            // create the table in the new file.
            created = false;
            try
            {
                return createSQLiteConnectionForExistingFile(path);
            }
            catch(FileNotFoundException ex)
            {
                created = true;
               // ex.FileName is the path handed to the FileNotFoundException below, so the new
               // file gets the same path the caller asked for.
               return createSQLiteConnectionForNonExistingFile(ex.FileName);
            }
        }

        public SQLiteConnection CreateConnection(string path)
        {
            bool created = false;
            // Callers of this overload cannot tell a newly created empty file from an existing
            // database.
            return CreateConnection(path, out created);
        }

        /// <summary>
        /// Erzeugt eine SQLite-Connection
        /// </summary>
        /// <exception cref="FileNotFoundException">Datenbank nicht möglich</exception>
        private SQLiteConnection createSQLiteConnectionForExistingFile(string path)
        {
            if (File.Exists(path))
            {
                var sqlBuilder = new SQLiteConnectionStringBuilder()
                {
                    DataSource = path,
                    Password = this.DatabasePassword
                };

                // The connection is returned unopened, and the password travels in the connection
                // string.
                return new SQLiteConnection(sqlBuilder.ConnectionString);
            }
            else
            {
                throw new FileNotFoundException("Die Datenbank gibt es nicht.", path);
            }
        }

        /// <summary>
        /// Erzeugt SQLiteConnection zu der neuen existierenden Datenbank
        /// </summary>
        /// <exception cref="InvalidOperationException">Wenn die Datei schon existiert</exception>
        private SQLiteConnection createSQLiteConnectionForNonExistingFile(string path)
        {
            // True only if the file appeared after the check in
            // createSQLiteConnectionForExistingFile.
            if (File.Exists(path))
            {
                throw new InvalidOperationException($"Die Datenbank gibt es schon.");
            }
            else
            {
                var sqlBuilder = new SQLiteConnectionStringBuilder();
                sqlBuilder.DataSource = path;
                // CreateFile writes an empty database file; the password is then given through
                // SetPassword rather than the connection string.
                SQLiteConnection.CreateFile(path);

                var result = new SQLiteConnection(sqlBuilder.ConnectionString);
                result.SetPassword(this.DatabasePassword);
                return result;
            }
        }
    }
}
