/*
 * Bundles the article, work and text positions plus two display flags into one JSON object, which
 * is the payload handed over in ProcessContentTakenOverEventArgs.
 */
using Newtonsoft.Json;
using System.Collections.Generic;

namespace NewCatalogue.Desktop.Interfaces.DataStructures
{
    /// <summary>
    /// ProcessContent
    /// </summary>
    public class ProcessContent
    {
        [JsonProperty("showInclusiveTexts")]
        public bool ShowInclusiveTexts { get; set; }

        [JsonProperty("useCalculatedWorks")]
        public bool UseCalculatedWorks { get; set; }

        /// <summary>
        /// These lists have no initializer, so each stays null when the JSON omits it; check for
        /// null before iterating.
        /// </summary>
        [JsonProperty("articlePositions")]
        public List<ArticlePosition> ArticlePositions { get; set; }

        [JsonProperty("workPositions")]
        public List<WorkPosition> WorkPositions { get; set; }

        [JsonProperty("textPositions")]
        public List<TextPosition> TextPositions { get; set; }
    }
}
