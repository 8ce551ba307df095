/*
 * Extension helpers for the service clients: a null-or-empty test, an eager ForEach, a
 * reflection-based conversion of a sequence into a DataTable, and percent-encoding of non-ASCII
 * text. ZipData uses ForEach to walk the requested points and ToDataTable to build the tables of
 * its DataSet.
 */
namespace JALRAREN.Common.Extensions
{
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Linq;
    using System.Text;

    public static class Extensions
    {
        public static bool IsNullOrEmpty(this string value)
        {
            return string.IsNullOrEmpty(value);
        }

        /// <summary>
        /// Runs the action on each item right away, in sequence order; an exception from the action
        /// stops the loop, leaving earlier items already handled.
        /// </summary>
        public static void ForEach<T>(this IEnumerable<T> items, Action<T> action)
        {
            foreach (var item in items)
            {
                action(item);
            }
        }

        /// <summary>
        /// One column for each public property of T and one row for each item.
        /// </summary>
        public static DataTable ToDataTable<T>(this IEnumerable<T> items)
        {
            var table = new DataTable(typeof(T).Name);
            var properties = typeof(T).GetProperties().Where(p => p.CanRead && p.GetIndexParameters().Length == 0).ToList();
            foreach (var property in properties)
            {
                // A DataTable column cannot have a Nullable type, so an int? property becomes an
                // int column, and its nulls are stored as DBNull below.
                var type = Nullable.GetUnderlyingType(property.PropertyType) ?? property.PropertyType;
                table.Columns.Add(property.Name, type);
            }

            foreach (var item in items)
            {
                var row = table.NewRow();
                foreach (var property in properties)
                {
                    row[property.Name] = property.GetValue(item, null) ?? DBNull.Value;
                }
                table.Rows.Add(row);
            }

            return table;
        }

        /// <summary>
        /// Percent-encodes the UTF-8 bytes of every character outside ASCII; ASCII characters,
        /// the separators ';', ',' and '|' among them, stay as they are.
        /// </summary>
        public static string NonAsciiEncode(this string value)
        {
            if (value == null)
            {
                return null;
            }

            var builder = new StringBuilder();
            for (var i = 0; i < value.Length; i++)
            {
                if (value[i] < 128)
                {
                    builder.Append(value[i]);
                    continue;
                }

                // A surrogate pair is encoded as one code point, so an emoji gives four %XX
                // groups; a high surrogate at the end of the string is encoded alone. For example,
                // é (U+00E9) becomes %C3%A9.
                var length = char.IsHighSurrogate(value[i]) && i + 1 < value.Length ? 2 : 1;
                foreach (var b in Encoding.UTF8.GetBytes(value.Substring(i, length)))
                {
                    builder.AppendFormat("%{0:X2}", b);
                }
                i += length - 1;
            }

            return builder.ToString();
        }
    }
}
