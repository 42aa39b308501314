// Stand-in for the FDT 3 CLR extension: the entry class of a CLR extension. The real one starts a surrogate process
// for the .NET Standard version and hands out an object loader that creates the DTM objects there; the stand-in's
// object loader creates them in this process, through the interaction manager.
using System;
using System.IO;
using System.Runtime.Serialization;
using System.Xml;
using Fdt.InteractionManagement;
using Fdt.InteractionManagement.Configuration;

namespace Fdt.ClrExtension
{
    public class ClrExtensionProxy : IClrExtensionProxy
    {
        public IObjectLoader GetObjectLoader(SurrogateTarget surrogateTarget, SurrogateConfiguration surrogateConfiguration)
        {
            if (surrogateTarget == null)
            {
                throw new ArgumentNullException(nameof(surrogateTarget));
            }

            var configuration = ReadConfiguration(surrogateConfiguration?.InteractionManagerConfiguration);
            var interactionManager = new InteractionManager(configuration);
            interactionManager.Initialize(false);
            return new InProcessObjectLoader(interactionManager);
        }

        private static InteractionManagerConfiguration ReadConfiguration(string serialized)
        {
            if (string.IsNullOrEmpty(serialized))
            {
                return new InteractionManagerConfiguration();
            }

            using (var reader = XmlReader.Create(new StringReader(serialized)))
            {
                return (InteractionManagerConfiguration)new DataContractSerializer(typeof(InteractionManagerConfiguration)).ReadObject(reader);
            }
        }
    }
}
