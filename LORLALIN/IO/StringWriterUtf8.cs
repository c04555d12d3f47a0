/*
 * A StringWriter whose Encoding property reports UTF-8, so writers that read it, such as
 * XDocument.Save, declare UTF-8 although the text still lands in a .NET string. The constructors
 * only pass through to StringWriter.
 */
namespace LORLALIN.IO
{
    using System;
    using System.IO;
    using System.Text;

    public class StringWriterUtf8 : StringWriter
    {
        public override Encoding Encoding
        {
            get { return Encoding.UTF8; }
        }

        public StringWriterUtf8() : base()
        {
        }

        public StringWriterUtf8(IFormatProvider formatProvider) : base(formatProvider)
        {
        }

        public StringWriterUtf8(StringBuilder sb) : base(sb)
        {
        }

        public StringWriterUtf8(StringBuilder sb, IFormatProvider formatProvider) : base(sb, formatProvider)
        {
        }
    }
}
