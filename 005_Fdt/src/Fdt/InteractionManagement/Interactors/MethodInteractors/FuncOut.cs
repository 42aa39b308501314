namespace Fdt.InteractionManagement.Interactors.MethodInteractors
{
    /// <summary>
    /// A method with one argument and one out parameter, such as IDataSubsetDictionary.TryGetValue.
    /// </summary>
    internal delegate TResult FuncOut<in TArg1, TOut, out TResult>(TArg1 arg1, out TOut out1);
}
