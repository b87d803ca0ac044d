/*
 * Holds a power-law flow equation, Q = Multiplier*(stage+Offset)^Power. Evaluate computes flow for
 * a given stage, and ToString prints the same form.
 */
using System;

namespace RAT2EQN.Models
{
    public class AquariusEquation
    {
        public double Multiplier { get; set; }
        public double Offset { get; set; }
        public double Power { get; set; }

        public override string ToString()
        {
            return "Q = " + Multiplier + "*(y+" + Offset + ")^" + Power;
        }

        public double Evaluate(double stage)
        {
            return Multiplier * Math.Pow(stage + Offset, Power);
        }
    }
}
