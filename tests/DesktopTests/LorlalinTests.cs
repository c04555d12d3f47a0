/*
 * Exercises a general helper library through its public calls: lenient conversions, date parts and
 * calendar rules, console output, ordered progress ranges, collection and DataTable helpers, text,
 * XML and SQL parameter helpers, and the crypto and hash wrappers. Each test feeds fixed inputs
 * and compares the results with literal expected values. The assertions therefore pin down edge
 * cases such as out-of-range numbers, null input and custom decimal separators. The console test
 * swaps the process's standard streams and restores them before returning.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Data.Linq.Mapping;
using System.Data.SqlClient;
using System.Linq;
using System.Text;
using System.Xml.Linq;
using LORLALIN;
using LORLALIN.Collections.Generic;
using LORLALIN.Extension;
using LORLALIN.IO;
using LORLALIN.Security.Cryptography;
using Xunit;

namespace DesktopTests
{
    public class LorlalinTests
    {
        /// <summary>
        /// ToDataTable turns the nullable Count into an int column that holds DBNull when the
        /// property has no value.
        /// </summary>
        public class Row
        {
            public int Id { get; set; }
            public string Name { get; set; }
            public int? Count { get; set; }
        }

        /// <summary>
        /// Carries LINQ to SQL mapping attributes, which ToDataTable reads for the table name and
        /// for the column name Label in place of the property name.
        /// </summary>
        [Table(Name = "Cars")]
        public class Car
        {
            [Column(IsPrimaryKey = true, IsDbGenerated = true)] public int Id { get; set; }
            [Column(Name = "Label", CanBeNull = true)] public string Name { get; set; }
        }

        [Fact]
        public void SafeConvertFallsBackToDefaultsAndReadsSeparators()
        {
            Assert.True(SafeConvert.ToBoolean("yes"));
            Assert.True(SafeConvert.ToBoolean(" yes", true));
            // "0" reads as false even with a default of true, so the default applies only where
            // the text cannot be read.
            Assert.False(SafeConvert.ToBoolean("0", true));
            Assert.True(SafeConvert.ToNullableBoolean("1"));
            Assert.False(SafeConvert.ToNullableBoolean("0"));
            // 300 does not fit in a byte, so the fallback 7 comes back instead of an overflow.
            Assert.Equal(7, SafeConvert.ToByte(300, 7));
            Assert.Equal(-1, SafeConvert.ToInt32("3.5", -1));
            Assert.Equal(-1, SafeConvert.ToInt32(null, -1));
            Assert.Equal(42, "42".SafeToInt32());
            Assert.Equal(12, "12".ToInt32());
            // The third argument is the decimal separator and is used both ways: "2#5" reads as
            // 2.5, and 2.5 prints as "2#5".
            Assert.Equal(2.5m, SafeConvert.ToDecimal("2#5", 0m, "#"));
            Assert.Equal("2#5", SafeConvert.ToString(2.5m, "", "#"));
            Assert.Equal("x", SafeConvert.ToString(null, "x"));
            Assert.Equal("aGVsbG8=", "hello".ToBase64());
            Assert.Equal("hello", "aGVsbG8=".FromBase64());
            Assert.Equal("bad", SafeConvert.FromBase64("%%%", "bad"));
            // The digits run from the last byte to the first, so {1, 2} gives 0201. The 0x prefix
            // is added unless the second argument is false.
            Assert.Equal("0x0201", SafeConvert.ToHexadecimal(new byte[] { 1, 2 }));
            Assert.Equal("0201", SafeConvert.ToHexadecimal(new byte[] { 1, 2 }, false));
        }

        [Fact]
        public void DatePartsPeriodsAndCalendarRules()
        {
            // Eight digits read as year, month and day; ToShortString(true) keeps only the year
            // and month.
            var day = new DatePart("20240315");
            Assert.Equal(new DateTime(2024, 3, 15), day.ToDateTime());
            Assert.Equal("202403", day.ToShortString(true));
            // Six digits give a month with no day, printed as month/year without a leading zero.
            var month = DatePart.FromInt32(202403);
            Assert.Null(month.Day);
            Assert.Equal("3/2024", month.ToString());
            // A four-digit year alone gives an invalid part that prints as empty, while the six
            // characters on the next line, which are not all digits, throw instead.
            Assert.False(new DatePart("2024").IsValid);
            Assert.Equal("", new DatePart("2024").ToString());
            Assert.Throws<FormatException>(() => new DatePart("abcd03"));
            // An open end prints as a trailing dash.
            Assert.Equal("3/2024-", new Period(month, null).ToString());
            Assert.Equal("3/2024-4/2024", new Period(202403, 202404).ToString());

            // August 20 lies in the third quarter and the second half-year. Starts fall at
            // midnight on July 1, and ends fall on the last whole second of the period's last day.
            var date = new DateTime(2024, 8, 20);
            Assert.Equal(new DateTime(2024, 7, 1), date.GetStartOfQuarter());
            Assert.Equal(new DateTime(2024, 9, 30, 23, 59, 59), date.GetEndOfQuarter());
            Assert.Equal("3/2024", date.GetCurrentQuarter());
            Assert.Equal(new DateTime(2024, 7, 1), date.GetStartOfHalfYear());
            Assert.Equal(new DateTime(2024, 8, 31, 23, 59, 59), date.GetEndOfMonth());
            Assert.Equal("2024-08", date.ToYearMonthString());
            Assert.Equal("", ((DateTime?)null).ToShortDateString());
            Assert.True(new DateTime(2024, 4, 1).IsBankHoliday());   // Easter Monday
            Assert.True(new DateTime(2024, 10, 3).IsBankHoliday());
            Assert.False(new DateTime(2024, 4, 2).IsBankHoliday());
            // An ordinary working day in the same year returns false.
            Assert.False(new DateTime(2040, 1, 2).IsBankHoliday());
            Assert.True(new DateTime(2040, 3, 30).IsBankHoliday());  // Good Friday, beyond the table
        }

        /// <summary>
        /// Derives from ConsoleProgram so it can call that class's static output and prompt
        /// helpers.
        /// </summary>
        private class Prompter : ConsoleProgram
        {
            public static string Run(string input, out string answer)
            {
                // Console output and input are redirected to in-memory text, so the helpers'
                // output can be read back and the prompt answered without a terminal.
                var output = new System.IO.StringWriter();
                Console.SetOut(output);
                Console.SetIn(new System.IO.StringReader(input));
                try
                {
                    // One 100-character line of fifty a followed by fifty b; the test expects it
                    // cut to 79 characters with "..." between its start and its end.
                    SaySingle("{0}", new string('a', 50) + new string('b', 50));
                    // The braces in these texts are expected back unchanged, so none of them may
                    // be taken as a format placeholder.
                    Fail(new InvalidOperationException("broken {cart}"));
                    SaySingle("{0}", "cart {42}");
                    FailSingle(new InvalidOperationException("{x}"));
                    // Writes the prompt "Name > " and returns the line read from the redirected
                    // input.
                    answer = AskLine("Name");
                }
                finally
                {
                    // New writers on the real standard streams replace the redirection even when a
                    // helper throws, so later output reaches the console again.
                    Console.SetOut(new System.IO.StreamWriter(Console.OpenStandardOutput()) { AutoFlush = true });
                    Console.SetIn(new System.IO.StreamReader(Console.OpenStandardInput()));
                }
                return output.ToString();
            }
        }

        [Fact]
        public void ConsoleProgramShortensLinesAndReadsAnswers()
        {
            // Splitting on the platform newline gives one array entry per printed line.
            var lines = Prompter.Run("Jane\n", out var answer).Split(new[] { Environment.NewLine }, StringSplitOptions.None);
            Assert.Equal(79, lines[0].Length);
            Assert.StartsWith("aaaa", lines[0]);
            Assert.EndsWith("bbbb", lines[0]);
            Assert.Contains("...", lines[0]);
            Assert.Equal(new[] { "broken {cart}", "cart {42}", "{x}", "Name > " }, lines.Skip(1).Take(4));
            Assert.Equal("Jane", answer);
        }

        [Fact]
        public void ProgressDescKeepsItsRangeOrdered()
        {
            // Minimum 10, maximum 60 and current 35 give a percentage of (35 − 10) / (60 − 10) =
            // 0.5.
            var progress = new ProgressDesc(10, 60, 35);
            Assert.Equal(0.5, progress.Percentage);
            // A minimum above the maximum pushes the maximum and the current value up to it, so
            // all three read 70.
            progress.SafeSetMinimum(70);
            Assert.Equal(new[] { 70, 70, 70 }, new[] { progress.Minimum, progress.Maximum, progress.Current });
            // A current value past the maximum raises the maximum to 150.
            progress.SafeSetCurrent(150);
            Assert.Equal(150, progress.Maximum);
            // A maximum under the minimum pulls the minimum and the current value down to 20; with
            // an empty range the percentage reads 1.
            progress.SafeSetMaximum(20);
            Assert.Equal(new[] { 20, 20, 20 }, new[] { progress.Minimum, progress.Maximum, progress.Current });
            Assert.Equal(1d, progress.Percentage);
        }

        [Fact]
        public void CollectionsAndSequences()
        {
            var dictionary = new ReadOnlyDictionary<string, int>(new Dictionary<string, int> { { "a", 1 } });
            Assert.Equal(1, dictionary["a"]);
            // Once wrapped, the dictionary refuses both Add and assignment through the indexer.
            Assert.Throws<NotSupportedException>(() => dictionary.Add("b", 2));
            Assert.Throws<NotSupportedException>(() => dictionary["a"] = 3);

            // The two "Id" arguments make Id an auto-increment column and the table's primary key,
            // which lets Rows.Find look up the row with Id 2.
            var table = new[] { new Row { Id = 1, Name = "x" }, new Row { Id = 2, Name = "y", Count = 3 } }
                .ToDataTable(new[] { "Id" }, "Id");
            Assert.Equal(2, table.Rows.Count);
            Assert.True(table.Columns["Id"].AutoIncrement);
            Assert.Equal(typeof(int), table.Columns["Count"].DataType);
            Assert.Equal(DBNull.Value, table.Rows[0]["Count"]);
            Assert.Equal("y", table.Rows.Find(2)["Name"]);

            var cars = new[] { new Car { Id = 4, Name = "Golf" } }.ToDataTable();
            Assert.Equal("Cars", cars.TableName);
            Assert.Equal("Golf", cars.Rows[0]["Label"]);
            // An empty sequence yields null rather than an empty table.
            Assert.Null(new Car[0].ToDataTable());
            // A single row left at its default values is refused with ArgumentException.
            Assert.Throws<ArgumentException>(() => new[] { new Row() }.ToDataTable());
            // realFieldNames maps a property to another column name; the column keeps the int type
            // of Count and holds DBNull for the null value.
            var renamed = new[] { new Row { Id = 5 } }.ToDataTable(realFieldNames: new Dictionary<string, string> { { "Count", "Amount" } });
            Assert.Equal(typeof(int), renamed.Columns["Amount"].DataType);
            Assert.Equal(DBNull.Value, renamed.Rows[0]["Amount"]);

            Assert.Equal("1,2", new[] { 1, 2 }.ToCommaSeparatedString());
            Assert.True(IEnumerableExtender.IsNullOrEmpty(null));
            Assert.True(((IList<int>)new List<int>()).IsNullOrEmpty());
            Assert.True(ArrayExtender.IsNullOrEmpty(new int[0]));
            var bag = new ConcurrentBag<int>();
            bag.AddRange(new[] { 1, 2, 3 });
            Assert.Equal(6, bag.Sum());
        }

        [Fact]
        public void TextAndXmlHelpers()
        {
            Assert.True("0042".IsNumeric());
            Assert.False("4a".IsNumeric());
            // Each word is lowercased after its first letter, and the double space collapses to
            // one.
            Assert.Equal("Hello Big World", "hELLO  big world".Capitalize());
            Assert.Equal("ab", "a:/?b*".CleanForUseAsName());
            // The result is six characters long including the dots: three characters of the text
            // and three dots.
            Assert.Equal("abc...", StringExtender.TrimToMaxLength("abcdefghij", 6));
            Assert.Equal(string.Empty, StringExtender.TrimToMaxLength(null, 6));

            // XDocument.ToString leaves out the declaration, so this helper's output is checked to
            // begin with it.
            var xml = new XDocument(new XElement("root")).ToStringIncludingDeclaration();
            Assert.StartsWith("<?xml version=\"1.0\" encoding=\"utf-8\"?>", xml);
            Assert.Throws<ArgumentNullException>(() => ((XDocument)null).ToStringIncludingDeclaration());
            // A plain StringWriter reports UTF-16; this writer reports UTF-8.
            Assert.Equal(Encoding.UTF8, new StringWriterUtf8().Encoding);

            var parameters = new SqlCommand().Parameters;
            // A null value is stored as DBNull.Value, which ADO.NET needs in order to send SQL
            // NULL.
            Assert.Equal(DBNull.Value, parameters.AddWithValue<int>("@a", null).Value);
            Assert.Equal(5, parameters.AddWithValue<int>("@b", 5).Value);
        }

        [Fact]
        public void SymmetricRoundTripsForEveryAlgorithm()
        {
            // Every enum value is used for the key, the IV, encryption and decryption. The text
            // includes a non-ASCII letter to check that the string encoding round-trips.
            foreach (Symmetric.Algorithm algorithm in Enum.GetValues(typeof(Symmetric.Algorithm)))
            {
                var key = Symmetric.MakeKey("secret", algorithm);
                var iv = Symmetric.MakeIV("terces", algorithm);
                var cipher = Symmetric.EncryptToBase64("Workshop ä", key, iv, algorithm);
                Assert.Equal("Workshop ä", Symmetric.DecryptStringFromBase64(cipher, key, iv, algorithm));
            }
            // Without an algorithm argument the key is 32 bytes long.
            Assert.Equal(32, Symmetric.MakeKey("k").Length);
            // Short input is repeated until the length is reached, and long input is cut. Empty
            // input cannot be repeated, so it throws.
            Assert.Equal(new byte[] { 1, 2, 1, 2, 1 }, Symmetric.MakeKeyOrIV(new byte[] { 1, 2 }, 5));
            Assert.Equal(new byte[] { 1, 2 }, Symmetric.MakeKeyOrIV(new byte[] { 1, 2, 3 }, 2));
            Assert.Throws<ArgumentException>(() => Symmetric.MakeKeyOrIV(new byte[0], 2));
        }

        [Fact]
        public void AsymmetricRoundTrip()
        {
            Asymmetric.CreateKeyPair(out var publicKey, out var privateKey);
            var cipher = Asymmetric.EncryptStringToBase64("cart 42", publicKey);
            Assert.Equal("cart 42", Asymmetric.DecryptStringFromBase64(cipher, privateKey));
        }

        [Fact]
        public void HashesMatchKnownValues()
        {
            Assert.Equal("kAFQmDzST7DWlj99KOF/cg==", Hash.GetBase64MD5Hash("abc"));
            Assert.Equal("ungWv48Bz+pBQUDeXa4iI7ADYaOWF3qctBD/YfIAFa0=", Hash.GetBase64SHA256Hash("abc"));
            // Hashing the bytes decoded from Base64 gives the same value as hashing the plain
            // text.
            Assert.Equal(Hash.GetBase64SHA256Hash("abc"), Hash.GetBase64SHA256HashFromBase64(Convert.ToBase64String(Encoding.UTF8.GetBytes("abc"))));
        }
    }
}
