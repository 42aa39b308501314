/*
 * Checks two things of the FDT 1.2 runtime in the shared frame. The first is that its factory
 * comes out of the IoC container as the expected type from the expected assembly. The second is
 * that the COM message filter interface lays out its methods in the vtable order that COM expects.
 */
using System.Linq;
using System.Runtime.InteropServices;
using MelmeNix.Runtime;
using Xunit;

namespace MelmeNix.DtmRuntime.Fdt1.Tests
{
    [Collection(Fdt1RuntimeCollection.Name)]
    public class RuntimeTests
    {
        private readonly Fdt1RuntimeFixture fixture;

        public RuntimeTests(Fdt1RuntimeFixture fixture)
        {
            this.fixture = fixture;
        }

        [Fact]
        public void Start_LoadsTheFdt1RuntimeByItsAssemblyName()
        {
            var factory = fixture.Aspects.IocContainer.Resolve<IDtmRuntimeFactoryFdt1>(true);

            Assert.IsType<DtmRuntimeFactoryFdt1>(factory);
            Assert.Equal("RuntimeFrame.DtmRuntime.FdtVersions.Fdt1", factory.GetType().Assembly.GetName().Name);
        }

        /// <summary>The COM message filter that the runtime registers: its methods take the slots of IMessageFilter after IUnknown's three.</summary>
        [Fact]
        public void MessageFilter_TakesTheComSlotsInTheirOrder()
        {
            var slots = new[] { "HandleInComingCall", "RetryRejectedCall", "MessagePending" }
                .Select(name => Marshal.GetComSlotForMethodInfo(typeof(MelmeNix.DtmRuntime.Fdt1.Project.IOleMessageFilter).GetMethod(name)));

            // Declaring the methods in another order, or basing the interface on IDispatch, would
            // shift these numbers.
            Assert.Equal(new[] { 3, 4, 5 }, slots);
        }
    }
}
