/*
 * One free-text line, bound to the JSON name text.
 */
using Newtonsoft.Json;

namespace NewCatalogue.Desktop.Interfaces.DataStructures
{
    public class TextPosition
    {
        [JsonProperty("text")]
        public string Text { get; set; }
    }
}
