/*
 * Stores two doubles through write-only setters and returns their sum, difference, product or
 * quotient; an operand that has not been set stays zero.
 */
namespace ArithmeticClass
{
    public class Calculator
    {
        double dbl1, dbl2;

        public double dblFirst { set { dbl1 = value; } }

        public double dblSecond { set { dbl2 = value; } }

        public double Add2dbls()
        {
            return dbl1 + dbl2;
        }

        public double Diff2dbls()
        {
            return dbl1 - dbl2;
        }

        public double Mult2dbls()
        {
            return dbl1 * dbl2;
        }

        public double Div2dbls()
        {
            // Double division does not throw: 5 / 0 gives positive infinity, and 0 / 0 gives NaN.
            return dbl1 / dbl2;
        }

    }
}
