/*
 * Builds a fixed-width text export from a ProcessContent: one line per article position, one per
 * work position with a positive quantity (or every work position when TransferZeroValues is set),
 * and one per text position, in that order. Each line is assembled field by field through
 * AppendString, which left-aligns and pads with spaces, and AppendNumeric, which right-aligns and
 * pads with zeros. Both cut over-long values to the field width, so every field keeps its column.
 * Article numbers pass through SanitizeArticleNumber or GetShortArticleNumber first.
 */
using NewCatalogue.Desktop.Interfaces.DataStructures;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Options.InterfaceSettings.Models;
using System.Linq;
using System.Text;

namespace NewCatalogue.Desktop.CatalogueModule.VCAT500
{

    public class VCAT500Formatter
    {
        public string GetVCAT500String(ProcessContent ncProcessContent, InterfaceSettingsModel interfaceSettingsModel)
        {
            StringBuilder vcat500StringBuilder = new StringBuilder();

            foreach (var article in ncProcessContent.ArticlePositions)
            {
                vcat500StringBuilder.AppendLine(GetVCAT500Article(article));
            }

            foreach (var work in ncProcessContent.WorkPositions)
            {
                // A work position with a zero or negative quantity is skipped unless the VKAT500
                // TransferZeroValues setting is on.
                if (work.Quantity.Amount > 0 || interfaceSettingsModel.VKAT500Settings.TransferZeroValues)
                {
                    vcat500StringBuilder.AppendLine(GetVCAT500Work(work));
                }
            }

            foreach (var text in ncProcessContent.TextPositions)
            {
                vcat500StringBuilder.AppendLine(GetVCAT500Text(text.Text));
            }

            return vcat500StringBuilder.ToString();
        }

        /// <summary>
        /// Builds one 289-character article line; blank fields are still emitted so that later
        /// fields stay in their columns.
        /// </summary>
        private string GetVCAT500Article(ArticlePosition ncArticle)
        {
            StringBuilder builder = new StringBuilder();

            AppendNumeric(builder, "", 6);
            AppendString(builder, "", 4);
            // The cleaned short article number goes into the 10-character field here, and again
            // into the 22-character field after the space-stripped full number.
            AppendString(builder, GetShortArticleNumber(ncArticle.ArticleNumber), 10);
            AppendString(builder, ncArticle.Designation, 40);
            AppendString(builder, SanitizeArticleNumber(ncArticle.ArticleNumber), 22);
            AppendString(builder, GetShortArticleNumber(ncArticle.ArticleNumber), 22);
            AppendString(builder, ncArticle.ManufacturerName, 5);
            // Prices are written in hundredths and truncated toward zero by the int cast: 12.349
            // becomes 1234, written as 000001234.
            AppendNumeric(builder, ((int)(ncArticle.SalesPrice.Amount * 100)).ToString(), 9);
            AppendString(builder, "", 138);
            AppendNumeric(builder, ncArticle.Quantity.Amount.ToString(), 3);
            AppendString(builder, "", 1);
            AppendString(builder, "", 13);
            AppendNumeric(builder, ((int)(ncArticle.PurchasePrice.Amount * 100)).ToString(), 9);
            AppendString(builder, ncArticle.Quantity.Unit, 3);
            AppendNumeric(builder, ncArticle.SupplierId, 4);

            return builder.ToString();
        }

        /// <summary>
        /// Builds one 273-character work line: the quantity in tenths, then the description split
        /// across a 32-character field and a 138-character field.
        /// </summary>
        private string GetVCAT500Work(WorkPosition ncWork)
        {
            StringBuilder builder = new StringBuilder();

            AppendNumeric(builder, "", 6);
            AppendString(builder, "", 14);
            // The quantity is multiplied by ten and truncated: 1.5 becomes 15, written as 015.
            AppendNumeric(builder, ((int)(ncWork.Quantity.Amount * 10)).ToString(), 3);
            AppendString(builder, " AW: ", 5);

            string descriptionLine1 = "";
            string descriptionLine2 = "";
            string descriptionLine3 = "";

            // With no Designation, both description fields stay blank, even for an Overlapped
            // work.
            if (ncWork.Designation != null)
            {
                descriptionLine1 = ncWork.Designation;

                if (ncWork.State == "Overlapped")
                {
                    // An Overlapped work shows the names of its inclusive works instead, each
                    // preceded by four spaces: names A and B give "    A    B".
                    descriptionLine1 = "    " + string.Join("    ", ncWork.InclusiveWorks.Select(x => x.Name));
                }

                // Text of up to 32 characters fits the first field; longer text is cut at 32 and
                // the rest goes to the 138-character field. For example, 50 characters split into
                // 32 + 18, and anything past 170 is dropped by AppendString.
                if (descriptionLine1.Length <= 32)
                {
                    descriptionLine2 = descriptionLine1;
                }
                else
                {
                    descriptionLine2 = descriptionLine1.Substring(0, 32);
                    descriptionLine3 = descriptionLine1.Substring(32, descriptionLine1.Length - 32);
                }
            }

            AppendString(builder, descriptionLine2, 32);
            AppendString(builder, "", 58);
            AppendString(builder, descriptionLine3, 138);
            AppendString(builder, "", 4);
            AppendString(builder, "", 13);

            return builder.ToString();
        }

        private string GetVCAT500InclusiveWork(string inclusiveWorkText)
        {
            StringBuilder builder = new StringBuilder();

            AppendString(builder, "", 23);
            AppendString(builder, " TX: ", 5);
            AppendString(builder, "", 32);
            AppendString(builder, "", 58);
            AppendString(builder, inclusiveWorkText, 138);
            AppendString(builder, "", 4);
            AppendString(builder, "", 13);

            return builder.ToString();
        }

        /// <summary>
        /// Builds one 260-character text line; the text sits in the 138-character field at the same
        /// column as a work line's overflow description, and longer text is cut to 138 characters.
        /// </summary>
        private string GetVCAT500Text(string text)
        {
            StringBuilder builder = new StringBuilder();

            AppendNumeric(builder, "", 6);
            AppendString(builder, "", 14);
            AppendNumeric(builder, "", 3);
            AppendString(builder, " TX: ", 5);
            AppendString(builder, "", 32);
            AppendString(builder, "", 58);
            AppendString(builder, text, 138);
            AppendString(builder, "", 4);

            return builder.ToString();
        }

        /// <summary>
        /// Left-aligns a value in a fixed-width field: null becomes empty, NewLine sequences are
        /// removed, and the value is cut to the width and padded with spaces, so exactly
        /// desiredFieldLength characters are appended.
        /// </summary>
        private void AppendString(StringBuilder builder, string fieldValue, int desiredFieldLength)
        {
            var initialPosition = builder.Length;
            if (fieldValue == null)
            {
                fieldValue = "";
            }

            fieldValue = fieldValue.Replace(System.Environment.NewLine, "");

            if (fieldValue.Length > desiredFieldLength)
            {
                fieldValue = fieldValue.Substring(0, desiredFieldLength);
            }

            builder.Append(fieldValue);

            while (builder.Length < initialPosition + desiredFieldLength)
            {
                builder.Append(" ");
            }
        }


        /// <summary>
        /// Right-aligns a value in a fixed-width field with leading zeros: "7" at width 3 gives
        /// 007, and an over-long value keeps its leftmost characters, so "12345" gives 123.
        /// </summary>
        private void AppendNumeric(StringBuilder builder, string fieldValue, int desiredFieldLength)
        {
            var initialPosition = builder.Length;

            if (fieldValue == null)
            {
                fieldValue = "";
            }

            fieldValue = fieldValue.Replace(System.Environment.NewLine, "");

            if (fieldValue.Length > desiredFieldLength)
            {
                fieldValue = fieldValue.Substring(0, desiredFieldLength);
            }

            var fieldValueLength = fieldValue.Length;

            while (builder.Length < initialPosition + (desiredFieldLength - fieldValueLength))
            {
                builder.Append(("0"));
            }

            builder.Append(fieldValue);
        }

        private void AppendField(StringBuilder builder, string fieldValue, int fieldLength, string paddingString)
        {
            var initialPosition = builder.Length;

            if (fieldValue == null)
            {
                fieldValue = "";
            }

            fieldValue = fieldValue.Replace(System.Environment.NewLine, "");

            if (fieldValue.Length > fieldLength)
            {
                fieldValue = fieldValue.Substring(0, fieldLength);
            }

            builder.Append(fieldValue);

            while (builder.Length < initialPosition + fieldLength)
            {
                builder.Append(paddingString);
            }
        }

        /// <summary>
        /// Removes only spaces and tabs; case and punctuation are kept, and a null or empty input
        /// gives an empty string.
        /// </summary>
        private string SanitizeArticleNumber(string input)
        {
            if (string.IsNullOrEmpty(input))
                return "";

            return input.Replace(" ", "").Replace("\t","");
        }

        /// <summary>
        /// Normalises an article number to uppercase letters and digits: the listed German and
        /// Polish letters map to a plain uppercase letter, other characters above code 127 are
        /// uppercased, and remaining non-alphanumerics, spaces included, are removed. For example,
        /// ab-12 ö becomes AB12O.
        /// </summary>
        private string GetShortArticleNumber(string input)
        {
            var inputAsStringBuilder = new StringBuilder(input);

            // The loop runs from the end so that Remove only shifts characters already visited.
            for (var i = inputAsStringBuilder.Length - 1; i >= 0; i--)
            {
                switch (inputAsStringBuilder[i])
                {
                    case 'ä':
                    case 'Ä':
                    case 'ą':
                    case 'Ą':
                        inputAsStringBuilder[i] = 'A';
                        break;
                    case 'ü':
                    case 'Ü':
                        inputAsStringBuilder[i] = 'U';
                        break;
                    case 'ę':
                    case 'Ę':
                        inputAsStringBuilder[i] = 'E';
                        break;
                    case 'ć':
                    case 'Ć':
                        inputAsStringBuilder[i] = 'C';
                        break;
                    case 'ł':
                    case 'Ł':
                        inputAsStringBuilder[i] = 'L';
                        break;
                    case 'ń':
                    case 'Ń':
                        inputAsStringBuilder[i] = 'N';
                        break;
                    case 'ö':
                    case 'Ö':
                    case 'ó':
                    case 'Ó':
                        inputAsStringBuilder[i] = 'O';
                        break;
                    case 'ś':
                    case 'Ś':
                    case 'ß':
                        inputAsStringBuilder[i] = 'S';
                        break;
                    case 'ź':
                    case 'Ź':
                    case 'ż':
                    case 'Ż':
                        inputAsStringBuilder[i] = 'Z';
                        break;
                    case ' ':
                        inputAsStringBuilder.Remove(i, 1);
                        break;
                    default:
                        // Characters above 127 are kept and uppercased even if they are not
                        // letters or digits; ASCII punctuation such as - / . is dropped.
                        if (inputAsStringBuilder[i] > 127 || char.IsLetterOrDigit(inputAsStringBuilder[i]))
                        {
                            inputAsStringBuilder[i] = char.ToUpper(inputAsStringBuilder[i]);
                        }
                        else
                        {
                            inputAsStringBuilder.Remove(i, 1);
                        }
                        break;
                }
            }

            return inputAsStringBuilder.ToString();
        }
    }
}
