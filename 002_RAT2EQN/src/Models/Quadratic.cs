/*
 * Describes one quadratic segment over a stage span from Start to End. It holds three
 * coefficients, an Extrapolated flag and its own list of points. Both list constructors copy each
 * Pair into a new object, so later edits to the caller's pairs do not reach this segment.
 */
using System.Collections.Generic;

namespace RAT2EQN.Models
{
    public class Quadratic
    {
        public Quadratic()
        {
        }

        public Quadratic(List<Pair> newPoints)
        {
            Points = new List<Pair>();

            foreach (Pair p in newPoints)
            {
                Points.Add(new Pair(p.Stage, p.Flow));
            }
        }

        public Quadratic(List<Pair> newPoints, double start, double end)
        {
            Points = new List<Pair>();

            foreach (Pair p in newPoints)
            {
                Points.Add(new Pair(p.Stage, p.Flow));
            }

            Start = start;
            End = end;
        }



        public double LeadingCoefficient { get; set; }
        public double LinearCoefficient { get; set; }
        public double ConstantCoefficient { get; set; }
        public bool Extrapolated { get; set; }
        /// <summary>
        /// Stays null after the parameterless constructor, and ToString treats that like an empty
        /// list.
        /// </summary>
        public List<Pair> Points { get; set; } = null;
        public double Start { get; set; }
        public double End { get; set; }

        public override string ToString()
        {
            if (Points == null || Points.Count == 0) return "No points yet";
            return "Stage Range: " + Start + " to " + End;
        }
    }
}
