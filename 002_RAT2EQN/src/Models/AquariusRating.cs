/*
 * Parses rating-table text into ordered stage ranges, each with a power equation, and samples them
 * into stage/flow pairs. LoadFile reads a file and passes its text to LoadText. LoadText takes the
 * header from line one, the units from line three, and the range rows from line four onward.
 * Convert walks Ranges in order, evaluates each equation at evenly spaced stages, and hands the
 * pairs and the resolution settings to StageToFlow.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Text.RegularExpressions;

namespace RAT2EQN.Models
{
    public class AquariusRating
    {
        public List<AquariusStageRange> Ranges { get; internal set; } = new List<AquariusStageRange>();
        public string FlowUnits { get; set; }
        public string Header { get; set; }
        public string RawText { get; private set; }
        public string SiteId { get; set; }
        public string StageUnits { get; set; }

        /// <summary>
        /// Each range adds its StartStage, plus its midpoint when steps is 2. A range's EndStage
        /// appears only as the next range's start. Example: range 0.2 to 0.5 (distance 0.3) gives
        /// stages 0.2 and 0.35.
        /// </summary>
        public StageToFlow Convert(double compressionRatio, double stageRes, double flowRes)
        {
            var list = new List<Pair>();
            for (var r = 0; r < Ranges.Count; r++)
            {
                var range = Ranges[r];
                var rangeDistance = range.EndStage - range.StartStage;
                var steps = getRangeSteps(rangeDistance);
                
                for (var i = 0; i < steps; i++)
                {
                    var newStage = ((range.StartStage) + ((rangeDistance * i) / steps));
                    list.Add(new Pair(newStage, range.Equation.Evaluate(newStage)));
                }
            }

            return new StageToFlow(list, compressionRatio, stageRes, flowRes);
        }

        /// <summary>
        /// Returns 2 only for mid-width ranges: at least 100 and below 500 for MM units, or at
        /// least 0.1 and below 0.5 otherwise. Every other width returns 1.
        /// </summary>
        private int getRangeSteps(double range)
        {
            if (StageUnits.ToUpperInvariant() == "MM")
            {
                if (range < 100)
                {
                    return 1;
                }
                else if (range < 500)
                {
                    return 2;
                }
                return 1;
            }

            if (range < 0.1)
            {
                return 1;
            }
            else if (range < 0.5)
            {
                return 2;
            }
            
            return 1;
        }

        public static AquariusRating LoadText(string txt)
        {
            AquariusRating rv = new AquariusRating();
            
            if (txt.Length == 0) return null;

            var lines = txt.Split('\n');
            if (lines.Length < 5) return null;

            rv.RawText = txt;
            rv.Header = lines[0];
            // With no match, Value is empty, so SiteId becomes the empty string.
            var heading = Regex.Match(lines[0], "\\s\\d{5,6}\\s");
            if (heading != null) rv.SiteId = heading.Value.Trim();

            // Line three must hold stage units, a comma, then flow units. Fewer than two fields
            // throws.
            var fields = lines[2].Split(',');
            rv.StageUnits = fields[0].Trim();
            rv.FlowUnits = fields[1].Trim();

            // The first range starts at -1 because no earlier row supplies its lower bound.
            var lastEnd = -1.0;
            for (var i = 3; i < lines.Length; i++)
            {
                var line = lines[i].Trim();
                
                // Blank rows and rows without exactly five fields come back null. They are skipped
                // and leave lastEnd unchanged.
                var item = AquariusStageRange.ParseItem(line);
                if (item != null)
                {
                    if (item.Equation != null)
                    {
                        item.StartStage = lastEnd;
                        lastEnd = item.EndStage;
                        rv.Ranges.Add(item);
                    }
                    else
                    {
                        // A row whose equation is '--' adds no range but still moves lastEnd, so
                        // the next range starts at its end stage.
                        lastEnd = item.EndStage;
                    }
                }
            }

            return rv;
        }

        public static AquariusRating LoadFile(string file)
        {
            // A missing file returns null, as does text with fewer than five lines.
            if (!File.Exists(file)) return null;

            var contents = File.ReadAllText(file);
            return LoadText(contents);
        }
    }
}
