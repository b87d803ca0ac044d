/*
 * These tests cover RAT2EQN, which turns a stage-to-flow rating into logger polynomial tables
 * (.TAB) and error reports (.TXT). The Rating helper class holds a ten-point millimetre/litre
 * rating in .ED form and writes temp files. It runs the program's entry point with the console
 * captured, and it parses report rows and table values. JobTests run whole jobs from command-line
 * settings in V4, V4EX and NRL modes and check the written files. RuleTests call StageToFlow,
 * Program.LoadEDFile, AquariusRating and the Tideda parser directly. Parallel runs are off because
 * tests swap Console.Out, change the current directory and write into the executable's folder.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using RAT2EQN;
using RAT2EQN.Models;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace RAT2EQN.Tests
{
    static class Rating
    {
        // Stage in mm, flow in l/s, as a V4 recorder rates them. CRLF, as the .ED files come.
        public const string Ed = "Site 12345 Test river\r\nRating 1 from 2021\r\n\r\n" +
            "100 50\r\n200 210\r\n300 500\r\n400 920\r\n500 1480\r\n" +
            "600 2190\r\n700 3050\r\n800 4060\r\n900 5230\r\n1000 6570\r\n";

        /// <summary>
        /// Each access writes the .ED text to a new temp file and loads it again, so callers get a
        /// fresh list; the header comments are thrown away.
        /// </summary>
        public static List<Pair> Pairs => Program.LoadEDFile(Write(Path.GetTempFileName(), Ed), out _);

        public static string Write(string file, string text)
        {
            File.WriteAllText(file, text);
            return file;
        }

        public static string TempDir()
        {
            var dir = Path.Combine(Path.GetTempPath(), "rat2eqn-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            return dir;
        }

        /// <summary>
        /// The entry point takes a single string[] parameter, so args is wrapped as the one element
        /// of the argument array.
        /// </summary>
        public static string RunMain(params string[] args)
        {
            var output = new StringWriter();
            var old = Console.Out;
            Console.SetOut(output);
            try
            {
                typeof(StageToFlow).Assembly.EntryPoint.Invoke(null, new object[] { args });
            }
            finally
            {
                // Console output is restored in finally, so a Main that throws (wrapped in a
                // TargetInvocationException) does not leave later tests writing into the
                // StringWriter.
                Console.SetOut(old);
            }
            return output.ToString();
        }

        /// <summary>Within percent of expected, or 0.1 where the flow is near zero.</summary>
        public static void Near(double expected, double actual, double percent = 0.1)
        {
            // The tolerance is |expected| × percent / 100 + 0.1: for 6570 at 0.1 % that is 6.57 +
            // 0.1 = 6.67, and for a flow of 0 it is 0.1.
            Assert.InRange(Math.Abs(actual - expected), 0, Math.Abs(expected) * percent / 100 + 0.1);
        }

        /// <summary>The report rows marked '*': stage, FitQ, LoggerQ, RefQ, FitErr %, TotErr %.</summary>
        public static List<double[]> RatedRows(string txtFile)
        {
            // The leading '*' is dropped and the fields are split on runs of spaces; the '%' on
            // the error columns is trimmed before invariant-culture parsing.
            return File.ReadAllLines(txtFile).Where(l => l.StartsWith("*"))
                .Select(l => l.Substring(1).Split(' ', StringSplitOptions.RemoveEmptyEntries)
                    .Select(v => double.Parse(v.TrimEnd('%'), CultureInfo.InvariantCulture)).ToArray())
                .ToList();
        }

        /// <summary>The values of every .word/.byte/.dword/.float line of a .tab, in order.</summary>
        public static List<double> TabValues(string tabFile)
        {
            // Field 2 of each tab-separated line is the value; any "; ..." comment in a later
            // field is ignored.
            return File.ReadAllLines(tabFile).Where(l => l.StartsWith("\t."))
                .Select(l => double.Parse(l.Split('\t')[2], CultureInfo.InvariantCulture)).ToList();
        }
    }

    public class JobTests
    {
        [Fact]
        public void V4_ReadsNameEdBesideTheExecutable_WritesTabAndTxt()
        {
            // A bare job name is looked up beside the executable, so the .ED goes into the test
            // assembly's own folder.
            var dir = Path.GetDirectoryName(typeof(StageToFlow).Assembly.Location);
            Rating.Write(Path.Combine(dir, "JOBV4.ED"), Rating.Ed);

            var output = Rating.RunMain("JOBV4");

            Assert.Contains("Generation complete:", output);
            var tab = File.ReadAllLines(Path.Combine(dir, "JOBV4.TAB"));
            // The stage offset is the lowest rated stage, 100 mm.
            Assert.Contains("rat2eqn_stage_off = 100", tab);
            Assert.Contains("; NOTES: Site 12345 Test river", tab);
            Assert.Contains(";        Rating 1 from 2021", tab);
            // Each polynomial is 11 lines; the first starts at stage 0 after the offset.
            var first = Array.IndexOf(tab, "; polynomial 1");
            Assert.Equal("\t.word\t0\t; Lower stage range", tab[first + 1]);
            Assert.StartsWith("\t.word\t", tab[first + 3]);
            Assert.EndsWith("; X^2 coefficient", tab[first + 3]);
            var rows = Rating.RatedRows(Path.Combine(dir, "JOBV4.TXT"));
            // Nine starred rows are expected, 100 to 900; the top point, 1000, is not among them.
            Assert.Equal(new double[] { 100, 200, 300, 400, 500, 600, 700, 800, 900 }, rows.Select(r => r[0]));
            Assert.All(rows, r => Assert.InRange(Math.Abs(r[4]), 0, 0.1));
        }

        [Fact]
        public void V4EX_ExtrapolatesBothEnds_WritesBase2TabAndReport()
        {
            var dir = Rating.TempDir();
            var ed = Rating.Write(Path.Combine(dir, "JOB.ED"), Rating.Ed);

            Rating.RunMain("source=" + ed, "mode=V4EX", "ExtrapStageHigh=1200", "ExtrapFlowHigh=100000",
                "ExtrapStageLow=50", "ExtrapFlowLow=0", "MaxError=0.5", "StageRes=1", "FlowRes=1");

            var values = Rating.TabValues(Path.Combine(dir, "JOB.tab"));
            // 8 values a polynomial and 3 for the terminator: [start, end - 1, a, pa, b, pb, c, pc].
            Assert.Equal(3, values.Count % 8);
            Assert.InRange(values[0], 51, 99);           // the low extension reaches zero flow above 50 mm
            // The last polynomial runs from Count - 11 to Count - 4, so Count - 10 is its end - 1:
            // 1200 - 1 = 1199.
            Assert.Equal(1199, values[values.Count - 10]);
            // The terminator starts with two zeros.
            Assert.Equal(new double[] { 0, 0 }, values.Skip(values.Count - 3).Take(2));
            var txt = Path.Combine(dir, "JOB.txt");
            // One "(Extrapolated)" line is expected for each end.
            Assert.Equal(2, File.ReadAllLines(txt).Count(l => l.EndsWith("(Extrapolated)")));
            // The fit errors must be within the MaxError=0.5 given above.
            Assert.All(Rating.RatedRows(txt), r => Assert.InRange(Math.Abs(r[4]), 0, 0.5));
        }

        [Fact]
        public void NRL_WritesFloatTabAndReport()
        {
            var dir = Rating.TempDir();
            var ed = Rating.Write(Path.Combine(dir, "JOB.ED"), Rating.Ed);

            // TabFile and Results override the output paths derived from the source.
            Rating.RunMain("source=" + ed, "mode=NRL", "TabFile=" + dir + "/out.tab", "Results=" + dir + "/out.txt");

            var tab = File.ReadAllLines(Path.Combine(dir, "out.tab"));
            // The NRL table's first value is the lowest stage, 100, written as a float.
            Assert.Equal("\t.float\t100.0", tab[1]);
            // The table ends with two zeros and the top rated flow, 6570.
            Assert.Equal(new[] { "; End of table", "\t.float\t0.0", "\t.float\t0.0", "\t.float\t6570.0" }, tab.Skip(tab.Length - 4));
            var report = File.ReadAllLines(Path.Combine(dir, "out.txt"));
            Assert.Contains("; LOGGER POLYNOMIAL: BASE0 PSUEDO FLOATING POINT", report);
            Assert.All(Rating.RatedRows(Path.Combine(dir, "out.txt")), r => Assert.InRange(Math.Abs(r[4]), 0, 0.1));
        }

        [Fact]
        public void Messages_NoArgumentsAndUnknownMode()
        {
            // With no arguments the program answers "Unsupported command line"; mode matching is
            // case-sensitive, so "v4ex" is rejected.
            Assert.Contains("Unsupported command line", Rating.RunMain());
            Assert.Contains("Unknown MODE option", Rating.RunMain("source=x.ED", "mode=v4ex"));
        }

        [Fact]
        public void Settings_ALoneSettingCommasAndARelativeSourceFromAnotherFolder()
        {
            // The REL.ED source sits in the executable's folder, but the current directory is
            // switched to a fresh temp folder, so a relative source must be resolved against the
            // executable's folder.
            var dir = Path.GetDirectoryName(typeof(StageToFlow).Assembly.Location);
            Rating.Write(Path.Combine(dir, "REL.ED"), Rating.Ed);
            // The old REL.tab is removed, so the first assertion reads output from this run.
            File.Delete(Path.Combine(dir, "REL.tab"));
            var old = Directory.GetCurrentDirectory();
            Directory.SetCurrentDirectory(Rating.TempDir());
            try
            {
                // One setting alone: V4EX, the outputs beside the source in the executable's folder.
                Rating.RunMain("source=REL.ED");
                // A remainder of 3 when the count is split into eights marks the base-2 layout
                // that V4EX writes.
                Assert.Equal(3, Rating.TabValues(Path.Combine(dir, "REL.tab")).Count % 8);

                // The documented comma-separated form, and a lone comma.
                Rating.RunMain("source=REL.ED,", "mode=NRL,", ",", "StageRes=1");
                // The second run overwrites REL.tab with the float layout, starting at stage
                // 100.0.
                Assert.Equal("\t.float\t100.0", File.ReadAllLines(Path.Combine(dir, "REL.tab"))[1]);
            }
            finally
            {
                // Restoring the directory in finally keeps later tests from running inside the
                // temp folder.
                Directory.SetCurrentDirectory(old);
            }
        }
    }

    public class RuleTests
    {
        [Fact]
        public void LoadEDFile_HeaderPairsBlankAndBadLines()
        {
            var file = Rating.Write(Path.GetTempFileName(),
                "Title line\r\n\r\nSecond\r\n1.5\t\t20\r\n\r\n  2.5   30  \r\n-3 -4\r\nnot a pair\r\n5 6\r\n");

            var pairs = Program.LoadEDFile(file, out var comments);

            // The comments are the lines before the first pair, each followed by a newline, hence
            // the trailing empty element; "Title line", "", "Second" come first.
            Assert.Equal(new[] { "Title line", "", "Second", "" }, comments.Split(Environment.NewLine));
            // Tabs and runs of spaces both separate values, negatives are accepted, a blank line
            // after the pairs is skipped, and "not a pair" ends reading, so "5 6" is not loaded.
            Assert.Equal(new[] { "1.5,20", "2.5,30", "-3,-4" }, pairs.Select(p => p.ToString()));
            // The same file with LF endings must give the same pairs.
            var lf = Rating.Write(Path.GetTempFileName(), File.ReadAllText(file).Replace("\r\n", "\n"));
            Assert.Equal(pairs.Select(p => p.ToString()), Program.LoadEDFile(lf, out _).Select(p => p.ToString()));
        }

        [Fact]
        public void FractionalStageResolution_OffsetAndReportRowsOnItsGrid()
        {
            var dir = Rating.TempDir();
            var metres = new List<Pair> { new Pair(0.3, 1), new Pair(0.4, 2.5), new Pair(0.5, 4.6), new Pair(0.6, 7.2), new Pair(0.8, 14), new Pair(1.0, 22), new Pair(1.2, 32) };
            // The arguments are max error 0.1 %, stage resolution 0.1 m and flow resolution 1.
            var rating = new StageToFlow(metres, 0.1, 0.1, 1);

            rating.WriteV4(dir + "/m");

            // The offset is the lowest stage in metres, 0.3.
            Assert.Contains("rat2eqn_stage_off = 0.3", File.ReadAllLines(dir + "/m.TAB"));
            var rows = Rating.RatedRows(dir + "/m.TXT");
            // The report rows fall on the source stages, which lie on the 0.1 m grid.
            Assert.Equal(metres.Select(p => p.Stage), rows.Select(r => r[0]));
            // The total error at the first rated row is 0.
            Assert.Equal(0, rows[0][5]);
        }

        [Fact]
        public void Compression_KeepsEveryRatedPointWithinMaxError()
        {
            // This makes 41 points at stages 100 to 500 in steps of 10, with flow 0.02 × (stage −
            // 50)^1.7, a smooth curve that compression can thin out.
            var source = Enumerable.Range(10, 41).Select(i => new Pair(i * 10, 0.02 * Math.Pow(i * 10 - 50, 1.7))).ToList();

            var rating = new StageToFlow(source, 0.5, 1, 1);

            Assert.True(rating.Rating.CompressedRatingPairs.Count < source.Count);
            // Every source point, not only the kept ones, must interpolate within 0.5 %.
            Assert.All(source, p => Assert.InRange(Math.Abs(100 * (rating.Interpolate(p.Stage) - p.Flow) / p.Flow), 0, 0.5));
        }

        [Fact]
        public void Extrapolate_ReachesTheAskedStageOrFlow()
        {
            var byStage = new StageToFlow(Rating.Pairs, 0.1, 1, 1);
            // A flow of 1e9 is never reached, so the stage limit decides: the spline must end at
            // 1200 and start at 90.
            byStage.ExtrapolateHigh(1200, 1e9);
            byStage.ExtrapolateLow(90, -1e9);
            Assert.Equal(1200, byStage.Rating.CompressedSpline.Last().End);
            Assert.Equal(90, byStage.Rating.CompressedSpline.First().Start);

            var byFlow = new StageToFlow(Rating.Pairs, 0.1, 1, 1);
            // The rating tops out at 6570 by 1000 mm, so the flow of 8000 is reached before stage
            // 5000 and the spline ends where the flow is 8000; at the low end the flow of 10 is
            // reached before stage 0.
            byFlow.ExtrapolateHigh(5000, 8000);
            byFlow.ExtrapolateLow(0, 10);
            Assert.Equal(8000, byFlow.Interpolate(byFlow.Rating.CompressedSpline.Last().End), 6);
            Assert.Equal(10, byFlow.Interpolate(byFlow.Rating.CompressedSpline.First().Start), 6);

            var already = new StageToFlow(Rating.Pairs, 0.1, 1, 1);
            var segments = already.Rating.CompressedSpline.Count;
            // A stage of 900 is already inside the rating, so no segment may be added.
            already.ExtrapolateHigh(900, 1e9);
            Assert.Equal(segments, already.Rating.CompressedSpline.Count);
        }

        [Fact]
        public void IntegerEncodings_AsWrittenInTheTab_GiveTheFittedFlows()
        {
            var dir = Rating.TempDir();
            var rating = new StageToFlow(Rating.Pairs, 0.1, 1, 0.1);

            rating.WriteV4Base2(dir + "/b2.tab", dir + "/b2.txt");
            rating.WriteV4(dir + "/b10");

            // Base 2: counts of stage resolution in, counts of flow resolution out; words of 15 bits.
            var v = Rating.TabValues(dir + "/b2.tab");
            // The loop stops before the three terminator values.
            for (var i = 0; i + 8 <= v.Count - 3; i += 8)
            {
                // Each coefficient word must fit in ±32767.
                Assert.All(new[] { v[i + 2], v[i + 4], v[i + 6] }, w => Assert.InRange(Math.Abs(w), 0, 32767));
                // Start + 50 is a point inside the segment; with a stage resolution of 1 the
                // counts equal the stage in millimetres, and the result in counts × 0.1 is the
                // flow.
                var stage = v[i] + 50;
                var counts = v[i + 2] * Math.Pow(2, v[i + 3]) * stage * stage + v[i + 4] * Math.Pow(2, v[i + 5]) * stage + v[i + 6] * Math.Pow(2, v[i + 7]);
                Rating.Near(rating.Interpolate(stage), counts * 0.1);
            }

            // Base 10, V4: stages offset so the table starts at zero; X^2, X, C each word * 10^power.
            var tab = File.ReadAllLines(dir + "/b10.TAB");
            // The offset comes from the "rat2eqn_stage_off = …" line and is parsed in the current
            // culture.
            var offset = double.Parse(tab.Single(l => l.StartsWith("rat2eqn_stage_off")).Split('=')[1]);
            var w10 = tab.Where(l => l.StartsWith("\t.")).Select(l => double.Parse(l.Split('\t')[2])).ToList();
            // Eleven lines make one polynomial: start, then words at 2, 5 and 8 with their powers
            // of ten at 3, 6 and 9.
            for (var i = 0; i < w10.Count; i += 11)
            {
                Assert.All(new[] { w10[i + 2], w10[i + 5], w10[i + 8] }, w => Assert.InRange(Math.Abs(w), 0, 32767));
                var x = w10[i] + 50;
                var flow = w10[i + 2] * Math.Pow(10, w10[i + 3]) * x * x + w10[i + 5] * Math.Pow(10, w10[i + 6]) * x + w10[i + 8] * Math.Pow(10, w10[i + 9]);
                // The polynomial is in offset stage, so it is compared with the rating at x +
                // offset.
                Rating.Near(rating.Interpolate(x + offset), flow);
            }
        }

        [Fact]
        public void AquariusRating_TextThroughConvert_FollowsItsEquations()
        {
            // The title line carries the site id, the third line the units, and each row gives
            // stage, flow, offset, exponent and the equation.
            var text = "Rating table 12345 Test river\nexported\nm, m^3/s\n" +
                       "0.100, 0.000, 0.100, --, --\r\n" +
                       "0.300, 0.894, 0.100, 1.5, Q = 10.0*(y-0.1)^1.5\r\n" +
                       "0.600, 3.536, 0.100, 1.5, Q = 10.0*(y-0.1)^1.5\r\n" +
                       "1.000, 8.538, 0.100, 1.5, Q = 10.0*(y-0.1)^1.5\r\n" +
                       "2.000, 28.460, 0.100, 1.5, Q = 10.0*(y-0.1)^1.5\r\n";

            var rating = AquariusRating.LoadText(text);
            // The arguments are max error 0.5 % and stage and flow resolutions of 0.001.
            var stageToFlow = rating.Convert(0.5, 0.001, 0.001);

            Assert.Equal("12345", rating.SiteId);
            Assert.Equal("m", rating.StageUnits);
            Assert.Equal(0.1, rating.Ranges[0].StartStage);
            // Midpoints (0.2, 0.45, 0.8) are expected between the first four table stages, and
            // nothing from the 2.000 row.
            Assert.Equal(new[] { 0.1, 0.2, 0.3, 0.45, 0.6, 0.8, 1.0 }, stageToFlow.Rating.SourceRatingPairs.Select(p => Math.Round(p.Stage, 3)));
            foreach (var stage in new[] { 0.2, 0.45, 0.8 })
                Rating.Near(10.0 * Math.Pow(stage - 0.1, 1.5), stageToFlow.Interpolate(stage), 0.5);
        }

        [Fact]
        public void ParseTidedaRating_CommentsThenPairsUntilTheFirstOtherLine()
        {
            // The leading non-pair lines are comments; a blank line between pairs is skipped, and
            // "End" stops parsing, so "0.30 2.5" is ignored.
            var pairs = StageToFlow.ParseTidedaRating("QT file\r\nsite 1\r\n 0.10\t0.5\r\n\r\n0.20 1.5\r\nEnd\r\n0.30 2.5", out var comments);

            Assert.Equal("QT file" + Environment.NewLine + "site 1" + Environment.NewLine, comments);
            Assert.Equal(new[] { "0.1,0.5", "0.2,1.5" }, pairs.Select(p => p.ToString()));
            // Stage resolution 0.01 and flow resolution 0.1 give the formats "0.10" and "0.5";
            // FormatRating prints only the list it is given, not the third pair.
            var formats = new StageToFlow(new List<Pair>(pairs) { new Pair(0.3, 2.5) }, 0, 0.01, 0.1);
            Assert.Equal("0.10\t0.5" + Environment.NewLine + "0.20\t1.5" + Environment.NewLine, formats.FormatRating(pairs));
        }
    }
}
