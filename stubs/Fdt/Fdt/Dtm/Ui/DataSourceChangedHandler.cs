// Stand-in for the FDT 2 common components: raised when a DTM user interface changes its data source.

namespace Fdt.Dtm.Ui
{
    public delegate void DataSourceChangedHandler(DataSource newDataSource);
}
