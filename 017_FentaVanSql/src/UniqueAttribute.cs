/*
 * Attribute for properties, applicable once per property and inherited by overrides;
 * ConstraintName stays null unless passed to the constructor or set.
 */
using System;

namespace FentaVan.Sql
{
    [AttributeUsage(AttributeTargets.Property, AllowMultiple = false, Inherited = true)]
    public class UniqueAttribute : Attribute
    {
        public UniqueAttribute() { }

        public UniqueAttribute(string constraintName) => ConstraintName = constraintName;

        public string ConstraintName { get; set; }
    }
}
