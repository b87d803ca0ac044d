/*
 * Reads a table of stage and flow pairs from a text file, builds a StageToFlow rating from them,
 * optionally extends it at its high and low ends, and writes it out. Main picks the path from the
 * command line: a lone site name goes to runV4, which reads that name plus ".ED" from the
 * executable's folder, while key=value settings choose runV4Ex or runNRL, which find the source
 * through resolveFile. Each run method loads pairs with LoadEDFile, whose header text becomes the
 * rating's notes, stores a new StageToFlow in the shared static field, and finishes with that
 * object's write call.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text.RegularExpressions;
using RAT2EQN.Models;

namespace RAT2EQN
{
    class Program
    {
        /// <summary>
        /// Each run method replaces this before writing, and Main runs only one mode, so one rating
        /// is built per run.
        /// </summary>
        private static StageToFlow _stageToFlow;

        static void Main(string[] args)
        {
            // Settings and .ED files write decimals with a point, whatever the machine's culture.
            CultureInfo.CurrentCulture = CultureInfo.InvariantCulture;
            // The banner prints before any argument check, so it shows on every run, including one
            // with a bad command line.
            showHeader();
            if (args.Length == 0)
            {
                Console.WriteLine("Unsupported command line");
                System.Threading.Thread.Sleep(5000); //pause for 5 seconds then exit
                return;
            }
            // A single argument without '=' is a site name; a lone key=value setting goes on to the
            // settings below.
            if ((args.Length == 1)&&(Regex.IsMatch(args[0], "^[^=]+$")))
            {
                runV4(args[0]);  //assumes args[0] is the Site Name and ED file name
                Console.WriteLine("Generation complete:");
            }
            else
            {
               //Settings based command line like the NZ "RAT2EQN source=T1234121, mode=V4EX, ExtrapStageLow=0, ExtrapFlowLow=0, ExtrapStageHigh=0, ExtrapFlowHigh=0, MaxError=0.1, StageRes=1.0, FlowRes=1.0"

                string source = null;
                string tab = null;
                string results = null;
                string mode = "V4EX";
                double extrapFlowHigh = -1;  // -1 means do not extrapolate
                double extrapFlowLow = -1;   // -1 means do not extrapolate
                double extrapStageHigh = -1; // -1 means do not extrapolate
                double extrapStageLow = -1;  // -1 means do not extrapolate
                // The defaults of maximum error 0.1 and both resolutions 1.0 match the fixed
                // values runV4 passes to StageToFlow.
                double maxError = 0.1;
                double stageRes = 1.0;
                double flowRes= 1.0;

                foreach (string arg in args)
                {
                    // An argument without '=' is skipped, and the comma after a setting, as in the
                    // example above, is dropped. A value containing '=' is cut at the second '='.
                    // Unknown keys are ignored.
                    var subArgs = arg.Split('=');
                    if (subArgs.Length < 2) continue;
                    // Keys are upper-cased so "MaxError" and "MAXERROR" both match, but values
                    // keep their case, so the mode check below is exact: "mode=v4ex" prints
                    // "Unknown MODE option".
                    var key = subArgs[0].Trim().ToUpper();
                    var value = subArgs[1].Trim().TrimEnd(',');
                    switch (key)
                    {
                        case "SOURCE":
                            source = value;
                            break;
                        case "MODE":
                            mode = value;
                            break;
                        case "EXTRAPSTAGEHIGH":
                            // Numbers parse under the invariant culture set at the top; a value
                            // that isn't a number throws here, and nothing in Main catches it.
                            extrapStageHigh = double.Parse(value);
                            break;
                        case "EXTRAPFLOWHIGH":
                            extrapFlowHigh = double.Parse(value);
                            break;
                        case "EXTRAPSTAGELOW":
                            extrapStageLow = double.Parse(value);
                            break;
                        case "EXTRAPFLOWLOW":
                            extrapFlowLow = double.Parse(value);
                            break;
                        case "MAXERROR":
                            maxError = double.Parse(value);
                            break;
                        case "STAGERES":
                            stageRes = double.Parse(value);
                            break;
                        case "FLOWRES":
                            flowRes = double.Parse(value);
                            break;
                        case "TABFILE":
                            tab = value;
                            break;
                        case "RESULTS":
                            results = value;
                            break;
                    }
                }
                // runV4 receives only the source name; every other setting is ignored in that
                // mode.
                switch (mode)
                {
                    case "V4":
                        runV4(source);
                        break;
                    case "V4EX":
                        runV4Ex(source, tab, results, extrapStageHigh, extrapFlowHigh, extrapStageLow, extrapFlowLow,maxError,stageRes,flowRes);
                        break;
                    case "NRL":
                        runNRL(source, tab, results, extrapStageHigh, extrapFlowHigh, extrapStageLow, extrapFlowLow, maxError, stageRes, flowRes);
                        break;
                    default:
                        Console.WriteLine("Unknown MODE option");
                        break;
                }
            }
        }


        /// <summary>
        /// Returns the pairs in file order and passes the text before them out through comments.
        /// Reading has three phases: lines up to the first pair line form the header, then pairs
        /// are parsed until a non-blank line fails the pattern, and anything after that line is
        /// never read. A file with no pair line gives an empty list and puts every line into the
        /// header.
        /// </summary>
        public static List<Pair> LoadEDFile(string file, out string comments)
        {
            var pairs = new List<Pair>();

            // CR LF, LF and CR line ends all split into lines.
            var lines = File.ReadAllLines(file);
            // A pair is two plain decimals with optional signs and one space between them, such as
            // "-0.5 12" or "1.25 340.0"; exponents like "1e3" and a trailing point like "5." don't
            // match.
            var reg = new Regex("^[+-]?(\\d*\\.)?\\d+\\s[+-]?(\\d*\\.)?\\d+$");
            int index = 0;
            string header = string.Empty;

            while (index < lines.Length)
            {
                var s = cleanLineText(lines[index]);
                if (!reg.IsMatch(s))
                {
                    // Blank lines before the data are kept as well, each adding an empty line to
                    // the header.
                    header = header + s+Environment.NewLine; //not a number pair                  
                    index++;
                }
                else
                {
                    // The header is printed only once a pair line is found, so a file without data
                    // prints none.
                    Console.WriteLine("Found Header:\r\n"+header);
                    Console.WriteLine("Loading data points:");
                    break;
                }        
            }


            while (index < lines.Length)
            {
                var s = cleanLineText(lines[index]);
                // Blank lines between pairs are skipped without ending the data.
                if (string.IsNullOrEmpty(s))
                {
                    index++;
                    continue;
                }

                if (reg.IsMatch(s))
                {
                    var strs = s.Split(new[] { ' ', ',' }, StringSplitOptions.RemoveEmptyEntries);

                    try
                    {
                        var x = strs[0].Trim();
                        var y = strs[1].Trim();
                        var pair = new Pair(double.Parse(x), double.Parse(y));

                        pairs.Add(pair);
                        Console.WriteLine(x + "\t" + y);
                    }
                    catch
                    {
                        // A pair that fails to parse is reported and left out, and reading goes on
                        // with the next line.
                        Console.WriteLine("Error parsing line:" + s);
                    }
                }
                else
                {
                    Console.WriteLine("Error parsing line:" + s);
                    // The first non-blank line after the data that isn't a pair ends the load, so
                    // trailing notes are neither parsed nor added to the header.
                    break;
                }
                index++;
            }

            comments = header;

            return pairs;
        }

        private static string cleanLineText(string line)
        {
            // Trimming, turning tabs into spaces and collapsing runs of spaces lets the pair
            // pattern demand a single separator: "1.0\t\t 2.0" becomes "1.0 2.0".
            line = line.Trim();
            line = line.Replace('\t', ' ');
            while (line.IndexOf("  ") >= 0)
            {
                // Each Replace pass halves a run of spaces, so the loop repeats until no double
                // space is left.
                line = line.Replace("  ", " ");
            }
            return line;
        }

        private static void runV4(string schemeName)
        {
            // CodeBase is a file URI, and LocalPath turns it into a path whose folder holds the
            // executable and the .ED file.
            string path = Path.GetDirectoryName(new Uri(System.Reflection.Assembly.GetExecutingAssembly().CodeBase).LocalPath);  //need the file Path not the URL.


            var pairs = LoadEDFile(path + Path.DirectorySeparatorChar + schemeName + ".ED", out string comments);
            _stageToFlow = new StageToFlow(pairs, 0.1, 1, 1);
            // The site ID and site name both take the scheme name, and the output base path is the
            // input path without its extension.
            _stageToFlow.Rating.Notes = comments;
            _stageToFlow.Rating.SiteId = schemeName;
            _stageToFlow.Rating.SiteName = schemeName;
            _stageToFlow.WriteV4(path + Path.DirectorySeparatorChar + schemeName, true);
        }

        private static void runV4Ex(string source, string tabFile, string resultsFile, double extrapStageHigh, double extrapFlowHigh, double extrapStageLow, double extrapFlowLow, double maxerror, double stageResolution, double flowResolution)
        {
            var file = resolveFile(source);

            var pairs = LoadEDFile(file, out string comments);
            _stageToFlow = new StageToFlow(pairs, maxerror, stageResolution, flowResolution);
            _stageToFlow.Rating.Notes = comments;
            // Extrapolation runs when either the stage or the flow limit is zero or more, so a
            // lone "ExtrapStageHigh=5" calls ExtrapolateHigh(5, -1) with the unset flow still at
            // -1. The high end is extended before the low end, both after the rating is built and
            // before it is written.
            if ((extrapStageHigh>=0)||(extrapFlowHigh>=0))
            {
                _stageToFlow.ExtrapolateHigh(extrapStageHigh, extrapFlowHigh);
            }
             if(( extrapStageLow>= 0 )|| (extrapFlowLow>=0))
            {
                _stageToFlow.ExtrapolateLow(extrapStageLow, extrapFlowLow);
            }
            FileInfo f = null;
            string fname = null;
            // The default names come from the resolved file, so the outputs go beside the source. For
            // example, "T1.ED" gives "T1.tab" and "T1.txt" in the executable folder.
            if (string.IsNullOrEmpty(tabFile))   //make V4 file name from source file
            
            {
                f = new FileInfo(file);
                fname=f.Name;
                // Cutting the extension's length off the name keeps any earlier dots: "T1.v2.ED"
                // becomes "T1.v2.tab", and a name with no extension just gains ".tab".
                fname = fname.Substring(0, fname.Length - f.Extension.Length) + ".tab";
                tabFile = f.DirectoryName + Path.DirectorySeparatorChar + fname;
           }
            if (string.IsNullOrEmpty(resultsFile))  //make V4 file name from source file
            {
                f = new FileInfo(file);
                fname = f.Name ;
                fname = fname.Substring(0,fname.Length-f.Extension.Length) + ".txt";
                resultsFile = f.DirectoryName + Path.DirectorySeparatorChar + fname;
            }
            // TABFILE and RESULTS paths given as settings are used as written; only the source
            // goes through resolveFile.
            _stageToFlow.WriteV4Base2(tabFile, resultsFile, true);
        }
        /// <summary>
        /// Takes the same steps and builds the same default output names as runV4Ex; only the final
        /// write call differs, using WriteFloat.
        /// </summary>
        private static void runNRL(string source, string tabFile, string resultsFile, double extrapStageHigh, double extrapFlowHigh, double extrapStageLow, double extrapFlowLow, double maxerror, double stageResolution, double flowResolution)
        {
            var file = resolveFile(source);

            var pairs = LoadEDFile(file, out string comments);
            _stageToFlow = new StageToFlow(pairs, maxerror, stageResolution, flowResolution);
            _stageToFlow.Rating.Notes = comments;
            if ((extrapStageHigh >= 0) || (extrapFlowHigh >= 0))
            {
                _stageToFlow.ExtrapolateHigh(extrapStageHigh, extrapFlowHigh);
            }
            if ((extrapStageLow >= 0) || (extrapFlowLow >= 0))
            {
                _stageToFlow.ExtrapolateLow(extrapStageLow, extrapFlowLow);
            }
            FileInfo f = null;
            string fname = null;
            if (string.IsNullOrEmpty(tabFile))   //make V4 file name from source file

            {
                f = new FileInfo(file);
                fname = f.Name;
                fname = fname.Substring(0, fname.Length - f.Extension.Length) + ".tab";
                tabFile = f.DirectoryName + Path.DirectorySeparatorChar + fname;
            }
            if (string.IsNullOrEmpty(resultsFile))  //make V4 file name from source file
            {
                f = new FileInfo(file);
                fname = f.Name;
                fname = fname.Substring(0, fname.Length - f.Extension.Length) + ".txt";
                resultsFile = f.DirectoryName + Path.DirectorySeparatorChar + fname;
            }
            _stageToFlow.WriteFloat(tabFile, resultsFile, true);
        }

        private static string resolveFile(string source)
        {
            // Drive paths like "C:\data\T1.ED" and share paths like "\\host\share\T1.ED" match
            // when every folder name uses only letters, digits and underscores. A null source, as
            // when no SOURCE setting is given, makes Regex.IsMatch throw.
            if (Regex.IsMatch(source, @"^(?:[a-zA-Z]\:|\\\\[\w\.]+\\[\w.$]+)\\(?:[\w]+\\)*\w([\w.])+$"))
            {
                //is a full drive or UNC path
                return source;
            }
            else
            {
                string path = Path.GetDirectoryName(new Uri(System.Reflection.Assembly.GetExecutingAssembly().CodeBase).LocalPath);  //need the file Path not the URL.
                // A relative name such as "data\T1.ED" lands under the executable folder, while a
                // rooted path the pattern rejected, such as one with a space in a folder name,
                // still comes back unchanged, since Path.Combine returns a rooted second argument
                // as it is.
                return Path.Combine(path, source);
            }
        }

        private static void showHeader()
        {
            Console.WriteLine("==============================================================================");
            Console.WriteLine("=                              RAT2EQN                                       =");
            Console.WriteLine("=                   Riverbank Hydrometrics 2021                              =");
            Console.WriteLine("==============================================================================");
            Console.WriteLine();
        }
    }
}
