namespace MelmeNix.Runtime.Utilities.Fdt3
{
    internal static class DeploymentAndRegistryFdt3
    {
    }
}
