// Stand-in for the FDT 2 common components: the texts of their trace messages. The texts are not to be had: each
// message gives its own name.
namespace Fdt
{
    public static class Messages
    {
        public static string CM_ClassicFdtOperationAnswerReceived
        {
            get { return nameof(CM_ClassicFdtOperationAnswerReceived); }
        }
    }
}
