using System;
using ArithmeticClass;

// Sets two operands on the part 019 Calculator and prints its four results.
class Program
{
    static void Main()
    {
        var calculator = new Calculator { dblFirst = 7, dblSecond = 2 };
        Console.WriteLine("7 + 2 = " + calculator.Add2dbls());
        Console.WriteLine("7 - 2 = " + calculator.Diff2dbls());
        Console.WriteLine("7 * 2 = " + calculator.Mult2dbls());
        Console.WriteLine("7 / 2 = " + calculator.Div2dbls());
    }
}
