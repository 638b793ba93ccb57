/*
 * Base for the Poco records. It gives each record a nullable Id, a ToString built by reflection,
 * and a shared comparer that judges records by Id alone, unlike the value comparers of the derived
 * classes.
 */
using System; 
using System.Collections.Generic; 
using System.ComponentModel; 
using System.Text; 
 
namespace HIT.Data.Elements.Poco { 
    public abstract class AbstractPocoBase { 
        public AbstractPocoBase( ) { } 
 
        public int? Id { get; set; } 
 
        public override string ToString( ) { 
            var properties = TypeDescriptor.GetProperties( this ); 
            var stringBuilder = new StringBuilder( ); 
 
            foreach (PropertyDescriptor properties_ in properties) 
                stringBuilder.AppendFormat( " {0} = {1} ", properties_.Name, properties_.GetValue( this ) ); 
 
            // Each pair is appended as ' Name = value ', so after Trim the pairs inside the braces
            // are separated by two spaces; the doubled braces in the format produce literal
            // braces.
            return String.Format( "{{ {0} }}", stringBuilder.ToString( ).Trim( ) ); 
        } 
 
        #region Members 
 
        public static readonly IEqualityComparer<AbstractPocoBase> IdComparer = new AbstractPocoBaseIdComparer( ); 
 
        #endregion Members 
    } 
 
    internal class AbstractPocoBaseIdComparer : IEqualityComparer<AbstractPocoBase> { 
        public bool Equals(AbstractPocoBase x, AbstractPocoBase y) { return x.Id == y.Id; } 
 
        /// <summary>
        /// Records without an Id all hash to 0, and since two null Ids compare equal, this comparer
        /// counts them as the same record.
        /// </summary>
        public int GetHashCode(AbstractPocoBase obj) { 
            if (obj == null) 
                return 0; 
            if (obj.Id.HasValue) 
                return obj.Id.Value; 
            return 0; 
        } 
    } 
} 
