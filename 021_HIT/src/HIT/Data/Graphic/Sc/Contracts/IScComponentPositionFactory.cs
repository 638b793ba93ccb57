namespace HIT.Data.Graphic.Sc.Contracts
{
    /// <summary>
    /// The insert points of an SC element's parts (ComponentPositionFactory); no caller reaches
    /// them through this interface.
    /// </summary>
    public interface IScComponentPositionFactory
    {
    }
}
