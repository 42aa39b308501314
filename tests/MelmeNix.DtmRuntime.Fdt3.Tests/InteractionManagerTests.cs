/*
 * Starts a second runtime frame, apart from the shared fixture's frame, whose settings name
 * RecordingInteractionManager as the custom interaction manager for FDT 3, runs one catalog update
 * over the fixture's DTM folder, and checks that the manager's static counter rose by one.
 */
using System;
using System.Security;
using System.Threading;
using MelmeNix.Runtime;
using RuntimeExample;
using Xunit;

namespace MelmeNix.DtmRuntime.Fdt3.Tests
{
    [Collection(Fdt3RuntimeCollection.Name)]
    public class InteractionManagerTests
    {
        private readonly Fdt3RuntimeFixture fixture;

        public InteractionManagerTests(Fdt3RuntimeFixture fixture)
        {
            this.fixture = fixture;
        }

        /// <summary>
        /// A custom interaction manager switched on in the settings (section interactionManagerFdt3: its use, assembly
        /// and class) is the one the FDT 3 runtime creates and initializes for loading DTM objects in process when the
        /// catalog update starts its CLR extension.
        /// </summary>
        [Fact]
        public void CustomInteractionManagerNamedInTheSettingsIsTheOneUsed()
        {
            // The fixture's settings plus the interactionManagerFdt3 section; both paths are
            // XML-escaped because they go into attribute values.
            string configuration = "<configuration><appSettings><settings>"
                + "<add key=\"EnabledFdtVersions\" value=\"3\"/>"
                + "<add key=\"LocalManifestRoot\" value=\"" + SecurityElement.Escape(fixture.ManifestRoot) + "\"/>"
                + "<interactionManagerFdt3>"
                + "<add key=\"UseCustomInteractionManager\" value=\"true\"/>"
                + "<add key=\"AssemblyPath\" value=\"" + SecurityElement.Escape(typeof(RecordingInteractionManager).Assembly.Location) + "\"/>"
                + "<add key=\"ClassName\" value=\"" + typeof(RecordingInteractionManager).FullName + "\"/>"
                + "</interactionManagerFdt3>"
                + "</settings></appSettings></configuration>";
            // Its own database folder under the fixture's root, so this frame does not share the
            // fixture's database; the fixture deletes the root on dispose.
            var environment = new TestEnvironment(new FolderDatabase(System.IO.Path.Combine(fixture.RootFolder, "database-custom-im")));
            // The counter is static and shared across frames, so the test compares with its value
            // before this start rather than zero: if it reads 1 here, it must read 2 afterwards.
            int initialized = RecordingInteractionManager.Initialized;
            IRuntimeFrame frame = new RuntimeFrameFactory().CreateRuntimeFrame(configuration);
            frame.Start(environment, new UserInformation(), environment);
            try
            {
                using (IDTMCatalog catalog = frame.GetDTMCatalog(DataAccessModeEnum.readwrite, environment))
                using (var updated = new ManualResetEvent(false))
                {
                    catalog.Events.Updated += (sender, message) => updated.Set();
                    catalog.Update();
                    Assert.True(updated.WaitOne(TimeSpan.FromMinutes(1)), "catalog update did not finish. " + environment.Errors());
                }

                Assert.Equal(initialized + 1, RecordingInteractionManager.Initialized);
            }
            finally
            {
                // In finally so a failed assertion still releases this frame.
                frame.DisposeRequest(true);
            }
        }
    }
}
