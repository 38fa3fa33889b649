using System.Globalization;

namespace cyvoDex
{
    public static class Extensions
    {
        /// <summary>
        /// The number in the text, or 0 when the text is no whole number.
        /// </summary>
        public static int ToInt(this string value)
        {
            int result;
            int.TryParse(value, NumberStyles.Integer, CultureInfo.InvariantCulture, out result);
            return result;
        }

        /// <summary>
        /// The number in the text, or 0 when the text is no number (such as a date).
        /// </summary>
        public static double ToDouble(this string value)
        {
            double result;
            double.TryParse(value, NumberStyles.Float, CultureInfo.InvariantCulture, out result);
            return result;
        }

        public static string StringMerger(this string[] pieces)
        {
            return string.Concat(pieces);
        }
    }
}
