/*
 * Feeds hand-written FDT 1.2 XML to the runtime's schema parsers and checks the FDT 2 objects they
 * fill. The functions document yields function items and a default function, the same document
 * yields reports, and an item list yields data items and groups. Each parser takes the XML string
 * and an empty info object created by the test, and fills that object in place. The last test
 * instead runs the static XmlFunctions helpers on a startable-functions document that has no
 * namespace.
 */
using System.Linq;
using Fdt.Dtm.DataAccess;
using Fdt.Dtm.Functions;
using Fdt.Dtm.Reporting;
using MelmeNix.DtmRuntime.Fdt1.CompatibilityTools.XmlConverter.Deserialization.Schemas;
using MelmeNix.DtmRuntime.Fdt1.Project;
using Xunit;

namespace MelmeNix.DtmRuntime.Fdt1.Tests
{
    /// <summary>The FDT 1.2 XML converters: a DTM's functions, reports and item list as FDT 2 data types.</summary>
    public class XmlConverterTests
    {
        /// <summary>
        /// Namespace URIs of the FDT 1.2 schemas. The functions and item-list documents use them as
        /// default namespaces, DataTypes backs the fdt prefix and ApplicationIds the app prefix.
        /// </summary>
        private const string Functions = "http://www.hartcomm.org/fdtbase/datatypes/fdt-dtm-functions";
        private const string DataTypes = "http://www.hartcomm.org/fdtbase/datatypes/fdt-datatypes";
        private const string ApplicationIds = "http://www.hartcomm.org/fdtbase/datatypes/Fdt-FdtApplicationId";
        private const string ItemList = "http://www.hartcomm.org/fdtbase/datatypes/fdt-dtm-item-list";

        /// <summary>
        /// Shared by the function and report tests. It holds one standard function (7, printable,
        /// online parameterize), two labelled functions (1 printable with a GUI, 2 disabled and
        /// hidden) and a separator (3).
        /// </summary>
        private static readonly string FunctionsXml =
            "<FDT xmlns='" + Functions + "' xmlns:fdt='" + DataTypes + "' xmlns:app='" + ApplicationIds + "' defaultFunctionId='1'>"
            + "<Functions>"
            + "<StandardFunction functionId='7' help='Online parameters' printable='1'><app:ApplicationId applicationId='fdtOnlineParameterize'/></StandardFunction>"
            + "<Function functionId='1' label='Parameter' help='Edit the parameters' hasGUI='1' printable='1'><app:ApplicationId applicationId='fdtOfflineParameterize'/></Function>"
            + "<Function functionId='2' label='Reset' help='Reset the device'><Status enabled='0' hidden='1' separator='0'/></Function>"
            + "<Function functionId='3' label='-' help='-'><Status enabled='1' hidden='0' separator='1'/></Function>"
            + "</Functions></FDT>";

        [Fact]
        public void DtmFunctions_BecomeFunctionItems()
        {
            var info = new FunctionInfo();

            new DtmFunctionsSchema().ParseFdtElement(FunctionsXml, info);

            // Taken from the root element's defaultFunctionId attribute.
            Assert.Equal(1, info.DefaultFunctionId);
            // standard functions first, then functions; the separator is left out
            Assert.Equal(new[] { 7, 1, 2 }, info.FunctionItems.Cast<ExecutableFunction>().Select(f => f.FunctionId));
            // A function that carries an application id becomes a UiFunction. The standard
            // function has no label attribute, so its label is empty rather than null.
            var standard = (UiFunction)info.FunctionItems[0];
            Assert.Equal(ApplicationId.OnlineParameterize, standard.ApplicationId);
            Assert.Equal(string.Empty, standard.Label);
            var parameter = (UiFunction)info.FunctionItems[1];
            Assert.Equal("Parameter", parameter.Label);
            Assert.Equal(ApplicationId.OfflineParameterize, parameter.ApplicationId);
            // Reset has no application id and becomes a CommandFunction. Its Status element's
            // enabled 0 and hidden 1 map onto the two flags.
            var reset = (CommandFunction)info.FunctionItems[2];
            Assert.False(reset.Enabled);
            Assert.True(reset.Hidden);
        }

        [Fact]
        public void DtmFunctions_PrintableOnesBecomeReports()
        {
            var info = new ReportInfo();

            new DtmReportsSchema().ParseFdtElement(FunctionsXml, info);

            // the printable standard function gives a report named after its application id, the printable function
            // one with its label; the others are no reports
            Assert.Equal(new[] { "OnlineParameterize", "Parameter" }, info.AvailableReports.Select(r => r.Label));
            // Each report links by id to the function it came from, in the order the functions
            // appear: 7, then 1.
            Assert.Equal(new int?[] { 7, 1 }, info.AvailableReports.Cast<ExecutableReport>().Select(r => r.LinkedFunctionId));
        }

        [Fact]
        public void DtmItemList_BecomesDeviceDataItems()
        {
            string xml = "<FDT xmlns='" + ItemList + "' xmlns:fdt='" + DataTypes + "'><DtmItemInfoList>"
                + "<DtmItemInfo fdt:id='pv' fdt:name='Pressure' label='Primary value' fdt:dataType='float' fdt:writeAccess='false'/>"
                + "<DtmItemInfoGroup fdt:name='Limits'><DtmItemInfo fdt:id='hi' fdt:name='High' fdt:dataType='int' fdt:writeAccess='true'/></DtmItemInfoGroup>"
                + "</DtmItemInfoList></FDT>";
            var info = new DataInfo();

            new DtmItemListSchema().ParseFdtElement(xml, info);

            // The label attribute becomes the description and float maps to Float. A writeAccess
            // of false still leaves read access set.
            var pressure = Assert.IsType<Fdt.Dtm.DataAccess.Data>(info.DeviceDataItems[0]);
            Assert.Equal("Primary value", pressure.Description);
            Assert.Equal(Fdt.Datatypes.Datatype.Float, pressure.DatatypeInfo.Datatype);
            Assert.True(pressure.ReadAccess);
            Assert.False(pressure.WriteAccess);
            // A DtmItemInfoGroup becomes a DataGroup at its place in the list, holding its nested
            // items; int maps to Integer.
            var limits = Assert.IsType<DataGroup>(info.DeviceDataItems[1]);
            var high = Assert.IsType<Fdt.Dtm.DataAccess.Data>(Assert.Single(limits.DataItems));
            Assert.Equal(Fdt.Datatypes.Datatype.Integer, high.DatatypeInfo.Datatype);
            Assert.True(high.WriteAccess);
        }

        [Fact]
        public void DtmItemList_KeepsEveryItemAndGroup()
        {
            string xml = "<FDT xmlns='" + ItemList + "' xmlns:fdt='" + DataTypes + "'><DtmItemInfoList>"
                + "<DtmItemInfo fdt:id='pv' fdt:name='Pressure' fdt:dataType='float'/>"
                + "<DtmItemInfo fdt:id='sv' fdt:name='Temperature' fdt:dataType='float'/>"
                + "<DtmItemInfoGroup fdt:name='Limits'><DtmItemInfo fdt:id='hi' fdt:name='High' fdt:dataType='int'/><DtmItemInfo fdt:id='lo' fdt:name='Low' fdt:dataType='int'/></DtmItemInfoGroup>"
                + "<DtmItemInfoGroup fdt:name='Alarms'><DtmItemInfo fdt:id='al' fdt:name='Alarm' fdt:dataType='int'/></DtmItemInfoGroup>"
                + "</DtmItemInfoList></FDT>";
            var info = new DataInfo();

            new DtmItemListSchema().ParseFdtElement(xml, info);

            // Top-level items and groups keep document order, two items then two groups, and each
            // group keeps its own items in order.
            Assert.Equal(new[] { "Pressure", "Temperature", "Limits", "Alarms" }, info.DeviceDataItems.Select(i => i.Name));
            Assert.Equal(new[] { "High", "Low" }, ((DataGroup)info.DeviceDataItems[2]).DataItems.Select(i => i.Name));
        }

        [Fact]
        public void StartableFunctions_ForcedDefaultFunctionIdIsTheDefault()
        {
            const string id = "{6D3C1E52-0B7A-4C1B-9E0F-2A1D5C7B8E90}";
            // The function element's id equals DefaultFunctionId while its defaultStartAction is
            // false. The test expects both helpers, called with the true arguments, to return that
            // id.
            string xml = "<FDT><StartableFunctions><DefaultFunctionId>" + id + "</DefaultFunctionId>"
                + "<Function functionId='" + id + "' isMainEntry='true' defaultStartAction='false'/></StartableFunctions></FDT>";

            Assert.Equal(id, MelmeNix.Runtime.Utilities.Fdt1.XmlFunctions.GetDefaultFunctionId(xml, true, true));
            Assert.Equal(id, MelmeNix.Runtime.Utilities.Fdt1.XmlFunctions.GetDefaultChannelFunctionId(xml, true, out var function, true));
            // The channel helper also hands back the matching function through its out parameter.
            Assert.NotNull(function);
        }
    }
}
