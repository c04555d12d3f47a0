/*
 * Serialises an XDocument to a string that keeps its XML declaration. It writes through
 * StringWriterUtf8, so the declaration names UTF-8 instead of the UTF-16 a plain StringWriter
 * reports.
 */
namespace LORLALIN.Extension
{
    using LORLALIN.IO;
    using System;
    using System.IO;
    using System.Text;
    using System.Xml.Linq;
    
    public static class XDocumentExtender
    {
        public static string ToStringIncludingDeclaration(this XDocument document)
        {
            if (document == null)
            {
                throw new ArgumentNullException("doc");
            }

            var sb = new StringBuilder();
            TextWriter writer = new StringWriterUtf8(sb);
            document.Save(writer);
            writer.Close();

            return sb.ToString();
        }
    }
}
