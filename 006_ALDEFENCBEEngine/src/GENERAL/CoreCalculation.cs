/*
 * Abstract base whose subclasses produce a T in Calculate and vet one in internal CheckOutput; T
 * needs a parameterless constructor.
 */
using System.Runtime.CompilerServices;

namespace ALDEFEN.CBEEngine.GENERAL
{
    public abstract class CoreCalculation<T>: ICalculation<T> where T : new()
    {
        [MethodImpl(MethodImplOptions.NoInlining)]
        protected CoreCalculation()
        {
        }

        internal abstract void CheckOutput(T item);

        public abstract T Calculate();
    }
}
