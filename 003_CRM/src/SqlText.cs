/*
 * Builds SQL literal text. Quote doubles single quotes (it's becomes it''s) and passes null
 * through; Number re-renders a trimmed long, or returns the text "null" for null or non-numeric
 * input.
 */
namespace CRM
{
    internal static class SqlText
    {
        //字串常數中的單引號加倍
        public static string Quote(string value)
        {
            return value == null ? null : value.Replace("'", "''");
        }

        //非數字時傳回 null
        public static string Number(string value)
        {
            long number;
            if (value != null && long.TryParse(value.Trim(), out number))
            {
                return number.ToString();
            }
            return "null";
        }
    }
}
