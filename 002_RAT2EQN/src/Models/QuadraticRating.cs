/*
 * Groups a rating's source stage/flow pairs and their compressed form, a list of quadratic
 * segments for each, and site details and notes. Every list starts empty, and FlowMultiplier and
 * MaxCompressionError default to 1.
 */
using System.Collections.Generic;

namespace RAT2EQN.Models
{
    public class QuadraticRating
    {
        public QuadraticRating() { }
        public QuadraticRating(List<Pair> source)
        {
            // Keeps the caller's list itself, so changes made to it show here.
            this.SourceRatingPairs = source;
        }

        public List<Pair> CompressedRatingPairs { get; internal set; } = new List<Pair>();
        public List<Quadratic> CompressedSpline { get; internal set; } = new List<Quadratic>();
        public double FlowMultiplier { get; internal set; } = 1;
        public double MaxCompressionError { get; set; } = 1;
        public string Notes { get; set; } = string.Empty;
        public string SiteId { get; set; } = string.Empty;
        public string SiteName { get; set; } = string.Empty;
        public List<Pair> SourceRatingPairs { get; internal set; } = new List<Pair>();
        public List<Quadratic> SourceSpline { get; internal set; } = new List<Quadratic>();
    }
}
