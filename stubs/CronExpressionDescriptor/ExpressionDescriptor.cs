// Stand-in for the CronExpressionDescriptor library, which is not served here. It puts a cron
// expression into English words: the Quartz form the task scheduler runs (seconds, minutes, hours,
// day of month, month, day of week, optional year; days of the week 1-7 from Sunday) and the
// five-field crontab form (days of the week 0-7 from Sunday). A malformed expression throws a
// FormatException.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;

namespace CronExpressionDescriptor
{
    public class Options
    {
        public bool Use24HourTimeFormat { get; set; }
    }

    public static class ExpressionDescriptor
    {
        private static readonly string[] MonthNames = { "JAN", "FEB", "MAR", "APR", "MAY", "JUN", "JUL", "AUG", "SEP", "OCT", "NOV", "DEC" };
        private static readonly string[] DayNames = { "SUN", "MON", "TUE", "WED", "THU", "FRI", "SAT" };
        private static readonly string[] Ordinals = { "first", "second", "third", "fourth", "fifth" };

        public static string GetDescription(string expression)
        {
            return GetDescription(expression, new Options());
        }

        public static string GetDescription(string expression, Options options)
        {
            if (string.IsNullOrWhiteSpace(expression)) throw new FormatException("The cron expression is empty.");
            options = options ?? new Options();
            var parts = expression.Trim().ToUpperInvariant().Split(new[] { ' ', '\t' }, StringSplitOptions.RemoveEmptyEntries).ToList();
            bool quartz = parts.Count == 6 || parts.Count == 7;
            if (parts.Count == 5) parts.Insert(0, "0");
            else if (!quartz) throw new FormatException("A cron expression has 5, 6 or 7 fields.");

            string seconds = parts[0], minutes = parts[1], hours = parts[2];
            string text;
            if (IsNumber(seconds, 0, 59) && IsNumber(minutes, 0, 59) && IsNumber(hours, 0, 23))
            {
                text = "At " + FormatTime(int.Parse(hours), int.Parse(minutes), int.Parse(seconds), options);
            }
            else
            {
                var pieces = new List<string>();
                if (seconds != "0") pieces.Add(DescribeField(seconds, "second", 0, 59, null));
                if (IsNumber(minutes, 0, 59) && hours == "*") pieces.Add("at " + minutes + " minutes past the hour");
                else pieces.Add(DescribeField(minutes, "minute", 0, 59, null));
                if (hours != "*") pieces.Add(DescribeField(hours, "hour", 0, 23, null));
                text = string.Join(", ", pieces.Where(p => p.Length > 0));
                text = char.ToUpperInvariant(text[0]) + text.Substring(1);
            }

            text += DescribeDayOfMonth(parts[3]);
            if (parts[4] != "*") text += ", only in " + DescribeField(parts[4], "", 1, 12, n => CultureInfo.InvariantCulture.DateTimeFormat.GetMonthName(n), MonthNames, 1);
            text += DescribeDayOfWeek(parts[5], quartz);
            if (parts.Count == 7 && parts[6] != "*") text += ", only in " + DescribeField(parts[6], "", 1970, 2199, null);
            return text;
        }

        private static string FormatTime(int hour, int minute, int second, Options options)
        {
            var time = new DateTime(2000, 1, 1, hour, minute, second);
            string format = options.Use24HourTimeFormat ? "HH:mm" : "hh:mm";
            if (second != 0) format += ":ss";
            if (!options.Use24HourTimeFormat) format += " tt";
            return time.ToString(format, CultureInfo.InvariantCulture);
        }

        private static string DescribeDayOfMonth(string field)
        {
            if (field == "*" || field == "?") return "";
            if (field == "L") return ", on the last day of the month";
            if (field == "LW") return ", on the last weekday of the month";
            if (field.EndsWith("W", StringComparison.Ordinal))
                return ", on the weekday nearest day " + Number(field.Substring(0, field.Length - 1), 1, 31) + " of the month";
            return ", on " + DescribeField(field, "day", 1, 31, null) + " of the month";
        }

        private static string DescribeDayOfWeek(string field, bool quartz)
        {
            if (field == "*" || field == "?") return "";
            int offset = quartz ? 1 : 0;
            int max = 7;
            Func<int, string> dayName = n => CultureInfo.InvariantCulture.DateTimeFormat.GetDayName((DayOfWeek)((n - offset + 7) % 7));
            int hash = field.IndexOf('#');
            if (hash > 0)
            {
                int nth = Number(field.Substring(hash + 1), 1, 5);
                return ", on the " + Ordinals[nth - 1] + " " + dayName(DayNumber(field.Substring(0, hash), offset, max)) + " of the month";
            }
            if (field.Length > 1 && field.EndsWith("L", StringComparison.Ordinal))
                return ", on the last " + dayName(DayNumber(field.Substring(0, field.Length - 1), offset, max)) + " of the month";
            return ", only on " + DescribeField(field, "", offset, max, dayName, DayNames, offset);
        }

        private static int DayNumber(string token, int offset, int max)
        {
            int index = Array.IndexOf(DayNames, token);
            return index >= 0 ? index + offset : Number(token, offset == 1 ? 1 : 0, max);
        }

        // Describes one field: "*", a value, a list, a range (a-b) or a step (*/n, a/n, a-b/n).
        // With a name function the values are named (months, days), else they are numbered
        // "unit n".
        private static string DescribeField(string field, string unit, int min, int max, Func<int, string> name, string[] names = null, int namesBase = 0)
        {
            Func<string, int> value = token =>
            {
                if (names != null)
                {
                    int index = Array.IndexOf(names, token);
                    if (index >= 0) return index + namesBase;
                }
                return Number(token, min, max);
            };
            Func<int, string> show = n => name != null ? name(n) : (unit.Length > 0 ? unit + " " : "") + n.ToString(CultureInfo.InvariantCulture);

            if (field == "*") return unit.Length > 0 ? "every " + unit : "";
            var items = new List<string>();
            foreach (string part in field.Split(','))
            {
                if (part.Length == 0) throw new FormatException("An empty list item in '" + field + "'.");
                int slash = part.IndexOf('/');
                if (slash >= 0)
                {
                    int step = Number(part.Substring(slash + 1), 1, max);
                    string start = part.Substring(0, slash);
                    string every = "every " + step.ToString(CultureInfo.InvariantCulture) + " " + (unit.Length > 0 ? unit + "s" : "");
                    if (start == "*" || start == min.ToString(CultureInfo.InvariantCulture)) items.Add(every.TrimEnd());
                    else if (start.Contains("-")) items.Add(every.TrimEnd() + ", " + Range(start, value, show));
                    else items.Add(every.TrimEnd() + ", starting at " + show(value(start)));
                }
                else if (part.Contains("-")) items.Add(Range(part, value, show));
                else items.Add(show(value(part)));
            }
            if (items.Count == 1) return items[0];
            return string.Join(", ", items.Take(items.Count - 1)) + " and " + items[items.Count - 1];
        }

        private static string Range(string token, Func<string, int> value, Func<int, string> show)
        {
            var ends = token.Split('-');
            if (ends.Length != 2) throw new FormatException("A bad range '" + token + "'.");
            return show(value(ends[0])) + " through " + show(value(ends[1]));
        }

        private static bool IsNumber(string token, int min, int max)
        {
            int n;
            return int.TryParse(token, NumberStyles.None, CultureInfo.InvariantCulture, out n) && n >= min && n <= max;
        }

        private static int Number(string token, int min, int max)
        {
            int n;
            if (!int.TryParse(token, NumberStyles.None, CultureInfo.InvariantCulture, out n) || n < min || n > max)
                throw new FormatException("'" + token + "' is not a number from " + min + " to " + max + ".");
            return n;
        }
    }
}
