/// <summary>
/// Holds one bus category together with its list of physical layers, both replaceable through the
/// getter and setter pairs. The constructor copies the given layers into a new FdtList and stores
/// null instead when the input is null or has no items, so callers must treat a null layer list as
/// none.
/// </summary>
internal sealed class BusEntry
{
    private Fdt.BusCategory category;

    private Fdt.FdtList<Fdt.Dtm.Network.PhysicalLayer> physicalLayers;

    public BusEntry(Fdt.BusCategory category, System.Collections.Generic.IEnumerable<Fdt.Dtm.Network.PhysicalLayer> physicalLayers)
    {
        this.category = category;
        this.physicalLayers = physicalLayers == null ? null : this.NullIfEmpty(new Fdt.FdtList<Fdt.Dtm.Network.PhysicalLayer>(physicalLayers));
    }

    public Fdt.BusCategory GetCategory()
    {
        return this.category;
    }

    public void SetCategory(Fdt.BusCategory value)
    {
        this.category = value;
    }

    public Fdt.FdtList<Fdt.Dtm.Network.PhysicalLayer> GetPhysicalLayers()
    {
        return this.physicalLayers;
    }

    public void SetPhysicalLayers(Fdt.FdtList<Fdt.Dtm.Network.PhysicalLayer> value)
    {
        this.physicalLayers = value;
    }

    private Fdt.FdtList<T> NullIfEmpty<T>(Fdt.FdtList<T> list) where T : Fdt.FdtDatatype<T>
    {
        if (list == null || list.Count <= 0)
            return null;

        return list;
    }
}
