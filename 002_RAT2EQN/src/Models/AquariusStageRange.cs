namespace RAT2EQN.Models
{
    public class AquariusStageRange
    {
        public AquariusEquation Equation { get; set; } = new AquariusEquation();
        public double StartStage { get; set; }
        public double EndStage { get; set; }
        public double Discharge { get; set; }
        public double Offset { get; set; }
        public double Slope { get; set; }

        /// <summary>
        /// Expects exactly five comma fields: end stage, discharge, offset, slope, equation. Blank
        /// or otherwise shaped lines give null. Non-numeric fields make double.Parse throw, and
        /// parsing follows the current culture.
        /// </summary>
        internal static AquariusStageRange ParseItem(string line)
        {
            if (string.IsNullOrEmpty(line)) return null;

            var parts = line.Split(',');
            if (parts.Length != 5) return null;

            var sr = new AquariusStageRange();
            sr.EndStage = double.Parse(parts[0].Trim());
            sr.Discharge = double.Parse(parts[1].Trim());
            sr.Offset = double.Parse(parts[2].Trim());

            // A "--" slope is read as 1.0.
            if (parts[3].Contains("--"))
            {
                sr.Slope = 1.0;
            }
            else
            {
                sr.Slope = double.Parse(parts[3].Trim());
            }

            var equationString = parts[4];
            // A "--" equation keeps the row with a null Equation, so the caller can still use its
            // end stage.
            if (equationString.Contains("--"))
            {
                sr.Equation = null;
                return sr;
            }

            // Only the form "Q = a*(y-b)^c" yields the tokens Q, a, y, b, c read below. A '+'
            // inside the brackets gives too few tokens and throws. The '-' is a split character, so
            // b comes back without its sign and the additive Offset is -b.
            var nums = equationString.Split(new char[] { '=', ' ', '*', '(', '-', ')', '^' }, System.StringSplitOptions.RemoveEmptyEntries);
            sr.Equation.Multiplier = double.Parse(nums[1].Trim());
            sr.Equation.Offset = -double.Parse(nums[3].Trim());
            sr.Equation.Power = double.Parse(nums[4].Trim());

            return sr;
        }
    }
}
