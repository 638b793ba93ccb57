namespace HIT.Data
{
    /// <summary>
    /// A provider of linq2db connections and contexts over one database (<see cref="Linq2DbProvider"/>).
    /// </summary>
    public interface ILinq2DbProvider
    {
    }
}
