namespace JALREFEN.Interfaces
{
    /// <summary>
    /// A class that the frame loads by reflection (modAssemby.LoadObject) and that hands out the
    /// object to be used in its place.
    /// </summary>
    public interface IQuaneVelFactory
    {
        object FactoryLoadObject();
    }
}
