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
    }
}
