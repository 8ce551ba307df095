/*
 * Enum helpers: a lenient parse, a typed list of an enum's values, and a lookup of the Name
 * attribute, which ServiceBase uses to turn its ContentType into a MIME string.
 */
namespace ZenvaNix.DataService
{
    using System;
    using System.Collections.Generic;
    using System.Linq;

    public static class EnumExtensions
    {
        /// <summary>
        /// The enum instance being extended is never read; only T decides which type is parsed.
        /// </summary>
        public static bool TryParse<T>(this Enum theEnum, string strType, out T result)
            where T : struct, IConvertible
        {
            if (!typeof(T).IsEnum)
                throw new ArgumentException("T must be an enumerated type");

            // Spaces become underscores, so "Two Words" can match a member named Two_Words; a null
            // strType throws here.
            var strTypeFixed = strType.Replace(' ', '_');
            if (Enum.IsDefined(typeof(T), strTypeFixed))
            {
                result = (T) Enum.Parse(typeof(T), strTypeFixed, true);
                return true;
            }

            // Enum.IsDefined is case-sensitive, so this loop catches names that differ only in
            // case.
            foreach (string value in Enum.GetNames(typeof(T)))
            {
                if (value.Equals(strTypeFixed, StringComparison.OrdinalIgnoreCase))
                {
                    result = (T) Enum.Parse(typeof(T), value);
                    return true;
                }
            }

            result = default(T);
            return false;
        }

        public static IEnumerable<T> GetValues<T>()
        {
            return Enum.GetValues(typeof(T)).Cast<T>();
        }

        public static string GetName(this Enum value)
        {
            Type type = value.GetType();
            var field = type.GetField(value.ToString());
            var attrs = (NameAttribute[]) field.GetCustomAttributes(typeof(NameAttribute), false);
            return attrs.Length > 0 ? attrs[0].Name : null;    //If no attributes, then return null.
        }
    }
}
