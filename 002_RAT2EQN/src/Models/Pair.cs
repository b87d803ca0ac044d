/*
 * Holds one stage with its flow as a mutable point. ToString writes them as "stage,flow".
 */
namespace RAT2EQN.Models
{
    public class Pair
    {
        public Pair(double stage, double flow)
        {
            Stage = stage;
            Flow = flow;
        }
        public double Stage { get; set; }
        public double Flow { get; set; }

        public override string ToString()
        {
            return Stage + "," + Flow;
        }
    }
}
