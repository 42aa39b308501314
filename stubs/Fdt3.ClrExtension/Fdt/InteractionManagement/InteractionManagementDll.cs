// Stand-in for the FDT 3 interaction manager: marks the interaction manager assembly.
namespace Fdt.InteractionManagement
{
    public static class InteractionManagementDll
    {
    }
}
