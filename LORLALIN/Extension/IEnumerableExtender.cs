/*
 * Builds DataTables from object sequences by reflection, plus small helpers for integer sequences.
 * One ToDataTable maps writable System-typed properties to columns, with optional renaming,
 * primary key and auto-increment column. The other reads LINQ to SQL Table and Column attributes
 * from the first element's runtime type. A call with no arguments binds to the attribute-based
 * overload, because C# prefers the candidate that needs no defaulted optional parameters.
 */
namespace LORLALIN.Extension
{
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Data.Linq.Mapping;
    using System.Linq;
    using System.Reflection;

    public static class IEnumerableExtender
    {
        /// <summary>
        /// Returns DataTable for the T list type, build by reflection
        /// </summary>
        public static DataTable ToDataTable<T>(this IEnumerable<T> records, string[] primaryKeyFields = null, string autoIncrementField = null, Dictionary<string, string> realFieldNames = null)
        {
            Type itemType = typeof(T);
            DataTable result = new DataTable(itemType.Name);
            PropertyInfo[] properties = itemType.GetProperties();

            foreach (PropertyInfo prop in properties)
            {
                // Only writable properties qualify: their type's full name must start with
                // "System.", the type name must not contain EntitySet, and the type must not be an
                // interface. The row loop repeats this exact test, so the two must stay in step.
                if (prop.PropertyType.FullName.StartsWith("System.") &&
                    !prop.PropertyType.Name.Contains("EntitySet") &&
                    !prop.PropertyType.IsInterface &&
                    prop.CanWrite
                    )
                {
                    // A property listed in realFieldNames gets the mapped column name; mapping it
                    // to null drops the property from the table entirely.
                    if (realFieldNames != null && realFieldNames.ContainsKey(prop.Name))
                    {
                        if (realFieldNames[prop.Name] != null)
                        {
                            result.Columns.Add(realFieldNames[prop.Name], Nullable.GetUnderlyingType(prop.PropertyType) ?? prop.PropertyType);
                        }
                    }
                    else
                    {
                        Type colType = prop.PropertyType;
                        // Nullable`1 types are unwrapped, so an int? property yields an Int32
                        // column.
                        if (prop.PropertyType.Name.Contains("Nullable"))
                        {
                            colType = Nullable.GetUnderlyingType(prop.PropertyType);
                        }
                        result.Columns.Add(prop.Name, colType);
                    }
                }
            }

            // set primary keys..
            if (primaryKeyFields != null && primaryKeyFields.Length > 0)
            {
                var primaryKeys = new List<DataColumn>();
                foreach (var primaryKeyField in primaryKeyFields)
                {
                    // Key names are matched against the final column names, which are the mapped
                    // names for renamed properties.
                    primaryKeys.Add(result.Columns[primaryKeyField]);
                }
                result.PrimaryKey = primaryKeys.ToArray();
            }

            // set autonumber..
            if (!string.IsNullOrEmpty(autoIncrementField))
            {
                // The name must match a column built above.
                result.Columns[autoIncrementField].AutoIncrement = true;
            }

            // insert rows..
            foreach (T item in records)
            {
                DataRow newRow = result.NewRow();
                newRow.BeginEdit();
                foreach (PropertyInfo prop in properties)
                {
                    if (prop.PropertyType.FullName.StartsWith("System.") &&
                        !prop.PropertyType.Name.Contains("EntitySet") &&
                        !prop.PropertyType.IsInterface &&
                        prop.CanWrite
                        )
                    {
                        // Mapped columns store DBNull for any null value; unmapped ones substitute
                        // DBNull only when the property type is Nullable<>.
                        if (realFieldNames != null && realFieldNames.ContainsKey(prop.Name))
                        {
                            if (realFieldNames[prop.Name] != null)
                            {
                                newRow[realFieldNames[prop.Name]] = prop.GetValue(item, null) ?? DBNull.Value;
                            }
                        }
                        else
                        {
                            var val = prop.GetValue(item, null);
                            if (prop.PropertyType.Name.Contains("Nullable") && val == null)
                            {
                                val = DBNull.Value;
                            }
                            newRow[prop.Name] = val;
                        }
                    }
                }
                newRow.EndEdit();
                // The primary key is set before rows are added, so a duplicate key value makes
                // Rows.Add throw.
                result.Rows.Add(newRow);
            }
            return result;
        }

        /// <summary>
        /// Returns null rather than an empty table for an empty sequence. The sequence is
        /// enumerated again by First and by the row loop, so it must yield the same items each
        /// time.
        /// </summary>
        public static DataTable ToDataTable<T>(this IEnumerable<T> enumerable)
        {
            //if enumeration has no records, return null
            if (enumerable.Count() == 0)
            {
                return null;
            }

            // The schema comes from the first element's runtime type, not from T, and that type
            // must carry a TableAttribute.
            var recordType = enumerable.First().GetType();
            var tableAttribute = recordType.GetCustomAttributes(false).Where(r => r is TableAttribute).Select(r => (TableAttribute)r).FirstOrDefault();
            if (tableAttribute == null)
            {
                throw new ArgumentException("Enumerable type is not a LINQ table.");
            }
            var table = new DataTable(tableAttribute.Name);

            var attributeMap = new Dictionary<string, string>();
            var keys = new List<DataColumn>();
            foreach (var property in recordType.GetProperties())
            {
                var columnAttribute = property.GetCustomAttributes(false).Where(r => r is ColumnAttribute).Select(r => (ColumnAttribute)r).FirstOrDefault();
                if (columnAttribute != null)
                {
                    // A column takes the property name when its Column attribute gives no name;
                    // two properties resolving to the same name make attributeMap.Add throw.
                    var columnName = string.IsNullOrEmpty(columnAttribute.Name) ? property.Name : columnAttribute.Name;
                    attributeMap.Add(columnName, property.Name);

                    var column = new DataColumn();
                    // Nullability, auto-increment, caption and expression are copied from the
                    // attribute; IsPrimaryKey columns are collected into the key, which may end up
                    // empty.
                    column.AllowDBNull = columnAttribute.CanBeNull;
                    column.AutoIncrement = columnAttribute.IsDbGenerated;
                    column.Caption = column.ColumnName = columnName;
                    column.DataType = Nullable.GetUnderlyingType(property.PropertyType) ?? property.PropertyType;
                    column.Expression = columnAttribute.Expression;
                    table.Columns.Add(column);

                    if (columnAttribute.IsPrimaryKey)
                    {
                        keys.Add(column);
                    }
                }
            }
            table.PrimaryKey = keys.ToArray();

            foreach (var record in enumerable)
            {
                var row = table.NewRow();
                foreach (var attribute in attributeMap)
                {
                    // Each value is read by property name on the first element's type, and null
                    // becomes DBNull.
                    row[attribute.Key] = recordType.GetProperty(attribute.Value).GetValue(record, null) ?? DBNull.Value;
                }
                table.Rows.Add(row);
            }
            return table;
        }

        /// <summary>
        /// Joins the numbers with commas and no spaces: {1, 2, 3} gives "1,2,3", and an empty
        /// sequence gives an empty string.
        /// </summary>
        public static string ToCommaSeparatedString(this IEnumerable<int> enumerable)
        {
            return String.Join(",", enumerable.Select(x => x.ToString()).ToArray());
        }

        /// <summary>
        /// A static helper, not an extension; Any reads at most the first element.
        /// </summary>
        public static bool IsNullOrEmpty(IEnumerable<int> enumerable)
        {
            return enumerable == null || !enumerable.Any();
        }
    }
}
