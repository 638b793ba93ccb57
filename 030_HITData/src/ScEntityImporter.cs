/*
 * Writes resistance assignments and the properties and sections they refer to into a database, or
 * empties those tables. The constructor builds the connection string once, and Clean and Import
 * each open their own connection from it. Import inserts the referenced rows first and copies
 * their generated identities into each assignment's key fields. Only after that does it insert the
 * assignments themselves, so no assignment is stored pointing at an unsaved row.
 */
namespace HIT.Data
{
    using HIT.Data.Conversation;
    using HIT.Data.Models.Resistance.SC;
    using LinqToDB;
    using LinqToDB.Data;
    using LinqToDB.DataProvider.SQLite;
    using System.Collections.Generic;
    using JetOleDb;
    using System.Linq;

    public sealed class ScEntityImporter
    {
        /// <summary>
        /// Built once in the constructor and reused by every connection that Clean and Import open.
        /// </summary>
        private readonly string m_connectionString;

        public ScEntityImporter(string fileName)
        {
            var csb = new OleDbConnectionStringBuilder
            {
                Provider = "Microsoft.ACE.OLEDB.12.0",
                DataSource = fileName,
            };

            // The builder has no typed property for this key, so the password is added by its raw
            // name.
            csb.Add("Jet OLEDB:Database Password", "<database-password>");

            m_connectionString = csb.ConnectionString;
        }

        public void Clean()
        {
            using (var scConnection = new DataConnection(SQLiteTools.GetDataProvider(SQLiteProvider.System), m_connectionString))
            {
                // Assignments are removed before the sections and properties they point to through
                // their key fields.
                scConnection.GetTable<ResistanceAssignment>().Delete();
                scConnection.GetTable<ResistanceSection>().Delete();
                scConnection.GetTable<Properties>().Delete();
            }
        }

        /// <summary>
        /// Every assignment must have Properties and all three sections set, because a null one
        /// throws when its Id is read.
        /// </summary>
        public void Import(List<ResistanceAssignment> assignments)
        {
            using (var scConnection = new DataConnection(SQLiteTools.GetDataProvider(SQLiteProvider.System), m_connectionString))
            {
                // An Id of 0 marks an unsaved row. An object shared by several assignments gets
                // its Id on the first pass, so later passes skip it and it is inserted only once.
                foreach (var properties in assignments.Select(a => a.Properties))
                {
                    if (properties.Id == 0)
                    {
                        // The generated identity is written back onto the object so the key-copy
                        // step below can read it.
                        properties.Id = scConnection.InsertWithInt32Identity(properties);
                    }
                }

                // Sections A, B1 and B4 follow the same insert-once rule as the properties.
                foreach (var sectionA in assignments.Select(a => a.SectionA))
                {
                    if (sectionA.Id == 0)
                    {
                        sectionA.Id = scConnection.InsertWithInt32Identity(sectionA);
                    }
                }

                foreach (var sectionB1 in assignments.Select(a => a.SectionB1))
                {
                    if (sectionB1.Id == 0)
                    {
                        sectionB1.Id = scConnection.InsertWithInt32Identity(sectionB1);
                    }
                }

                foreach (var sectionB4 in assignments.Select(a => a.SectionB4))
                {
                    if (sectionB4.Id == 0)
                    {
                        sectionB4.Id = scConnection.InsertWithInt32Identity(sectionB4);
                    }
                }

                // Keys are copied only after every referenced row has its identity. Copied
                // earlier, new rows would still be stored as 0.
                assignments.ForEach(a => a.PropertiesId = a.Properties.Id);
                assignments.ForEach(a => a.SectionAId = a.SectionA.Id);
                assignments.ForEach(a => a.SectionB1Id = a.SectionB1.Id);
                assignments.ForEach(a => a.SectionB4Id = a.SectionB4.Id);

                // Assignments go last so their key fields already point at inserted rows, and one
                // with a nonzero Id is not inserted again.
                foreach (var assignment in assignments)
                {
                    if (assignment.Id == 0)
                    {
                        assignment.Id = scConnection.InsertWithInt32Identity(assignment);
                    }
                }
            }
        }
    }
}
