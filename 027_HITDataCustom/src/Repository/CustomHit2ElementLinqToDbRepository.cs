/*
 * Repository over TAB_ELEMENTS that writes each change to the database at once through the
 * LinqToDB context, so Submit has nothing to do.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using HIT.Contract;
using HIT.Data.Custom.Elements;
using HIT.Data.Custom.Mapping;
using HIT.Data.Custom.Properties;
using LinqToDB;
using LinqToDB.Expressions;
using LinqToDB.Mapping;

namespace HIT.Data.Custom.Repository
{
    internal class CustomHit2ElementLinqToDbRepository : IRepository<Hit2DataElement>
    {
        private readonly DbHit2DataElement _db;

        public CustomHit2ElementLinqToDbRepository(DbHit2DataElement db)
        {
            _db = db ?? throw new ArgumentNullException(nameof(db));
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }

        public IEnumerator<Hit2DataElement> GetEnumerator()
        {
            // ToList loads the whole table, so enumeration works on a snapshot, and the query runs
            // again on every call.
            return _db.Elements.ToList().GetEnumerator();
        }

        // 2020-01-26 Aufpassen wenn nur Prefix verändert w√ºrde es nicht als gleich behandelt.
        public void Add(Hit2DataElement item)
        {
            // This check enumerates, and so loads, the whole table.
            if (this.Any(elem => elem.Equals(item)))
            {
                throw new InvalidOperationException(Resources.EXC_ALREADY_IN_SERIES);
            }

            _db.Insert(item);
        }

        public void Remove(Hit2DataElement item)
        {
            var name = item.Name;
            // Deletes by primary key, with the column compared against the captured name; if no
            // row has that name, nothing is deleted.
            _db.Elements.Delete(el => el.Name == name);
        }

        public void Update(Hit2DataElement item)
        {
            var name = item.Name;
            _db.Elements.Where(el => el.Name == name && !el.Equals(item)).Set(el => el, () => item).Update();
        }

        public void Submit()
        {
        }
    }
}
