// Stand-in for one member of Microsoft.VisualBasic: Conversion.Hex(object), which on .NET
// throws OverflowException for a number past Long.MaxValue given as a string; Mono's returns
// 8000000000000000 instead. Compiled into ExceptionsSamples, where its calls find it first.
using Microsoft.VisualBasic.CompilerServices;

namespace ExceptionsSamples
{
    internal static class Conversion
    {
        public static string Hex(object Number)
        {
            return Microsoft.VisualBasic.Conversion.Hex(Conversions.ToLong(Number));
        }
    }
}
