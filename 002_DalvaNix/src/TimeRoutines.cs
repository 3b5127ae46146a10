/*
 * Validates compact time strings and builds two fixed-layout timestamp strings, each from a
 * separate date value and time value. STATime and HighpowerOneTime build the time part the same
 * way. The hour is read from a 12-hour invariant-culture string and turned back into a two-digit
 * 24-hour value, then minutes and seconds are zero-padded. The two methods differ in prefix, date
 * order and whether a weekday digit is appended. None of the methods keeps state or calls another.
 */
using System;
using System.Globalization;
using Microsoft.VisualBasic.CompilerServices;

namespace DalvaNix
{
    static class TimeRoutines
    {

        /// <summary>
        /// Accepts "HHMM" or "HHMMSS" digit strings; any other length, including empty, returns
        /// true without checks. Non-numeric parts reach Conversions.ToInteger, which throws rather
        /// than returning false, and a null Time throws on Length.
        /// </summary>
        public static bool CheckTimeValidity(string Time)
        {
            if (Time.Length == 4)
            {
                var hour = Conversions.ToInteger(Time.Substring(0, 2));
                var min = Conversions.ToInteger(Time.Substring(2, 2));

                if (hour > 23) { return false; }
                if (min > 59) { return false;  }
            }

            if (Time.Length == 6)
            {
                var hour = Conversions.ToInteger(Time.Substring(0, 2));
                var min = Conversions.ToInteger(Time.Substring(2, 2));
                var sec = Conversions.ToInteger(Time.Substring(4, 2));

                if (hour > 23) { return false; }
                if (min > 59) { return false; }
                if (sec > 59) { return false; }
            }

            return true;
        }


        public static string STATime(DateTime SuppliedDate, DateTime SuppliedTime)

        //Return the time in STA format

        {

            string TimeString = "+";

            // Takes the third and fourth characters of the year, so 2024 gives "24".
            TimeString += SuppliedDate.Year.ToString().Substring(2, 2);

            if (SuppliedDate.Month < 10)
            {
                TimeString += "0" + SuppliedDate.Month.ToString();
            }
            else
            {
                TimeString += SuppliedDate.Month.ToString();
            }

            if (SuppliedDate.Day < 10)
            {
                TimeString += "0" + SuppliedDate.Day.ToString();
            }
            else
            {
                TimeString += SuppliedDate.Day.ToString();
            }

            // Worked cases for the two checks below: "3:04 PM" gives 3, which has no "AM" and is
            // not 12, so it becomes 15; "12:30 AM" gives 12 with no "PM", so it becomes 0; "12:30
            // PM" stays 12.
            string Shorttime = SuppliedTime.ToString("h:mm tt", CultureInfo.InvariantCulture);

            var pos1 = Shorttime.IndexOf(":", StringComparison.Ordinal);

            int formattedhour = Conversions.ToInteger(Shorttime.Substring(0, pos1));

            if ((Shorttime.IndexOf("AM", StringComparison.Ordinal) == -1) & (!(formattedhour == 12)))
            {
                formattedhour = formattedhour + 12;
            }

            if ((Shorttime.IndexOf("PM", StringComparison.Ordinal) == -1) & (formattedhour == 12))
            {
                formattedhour = 00;
            }

            var hour = formattedhour.ToString();

            // The 24-hour value can be a single digit (0 to 9), so it is padded to keep the field
            // two characters wide.
            if (hour.Length == 1)
            {
                hour = "0" + hour;
            }

            TimeString += hour;

            if (SuppliedTime.Minute < 10)
            {
                TimeString += "0" + SuppliedTime.Minute.ToString();
            }
            else
            {
                TimeString += SuppliedTime.Minute.ToString();
            }

            if (SuppliedTime.Second < 10)
            {
                TimeString += "0" + SuppliedTime.Second.ToString();
            }
            else
            {
                TimeString += SuppliedTime.Second.ToString();
            }

            // DayOfWeek counts Sunday as 0, so it is remapped to make Monday 1 and Sunday 7.
            // Example: Thursday 7 March 2024 at 15:04:09 gives "+2403071504094".
            var dayofweek = (int)SuppliedDate.DayOfWeek;

            if (dayofweek == 0) { dayofweek = 7; }

            TimeString += dayofweek.ToString();

            return TimeString;
        }


        public static string HighpowerOneTime(DateTime SuppliedDate, DateTime SuppliedTime)

        //Return the time in format for Highpower One 

        {

            // Layout is this prefix, then ddMMyyyy, then HHmmss with no weekday, e.g.
            // "F87507032024150409" for the same date and time. The year is not padded, so years
            // below 1000 make the string shorter.
            string TimeString = "F875";

            TimeString += SuppliedDate.Day.ToString().PadLeft(2,'0');
            TimeString += SuppliedDate.Month.ToString().PadLeft(2, '0');
            TimeString += SuppliedDate.Year.ToString();

            string Shorttime = SuppliedTime.ToString("h:mm tt", CultureInfo.InvariantCulture);

            var pos1 = Shorttime.IndexOf(":", StringComparison.Ordinal);

            // Same 12-hour to 24-hour conversion as in STATime, with the same midnight and noon
            // handling.
            int formattedhour = Conversions.ToInteger(Shorttime.Substring(0, pos1));

            if ((Shorttime.IndexOf("AM", StringComparison.Ordinal) == -1) & (!(formattedhour == 12)))
            {
                formattedhour = formattedhour + 12;
            }

            if ((Shorttime.IndexOf("PM", StringComparison.Ordinal) == -1) & (formattedhour == 12))
            {
                formattedhour = 00;
            }

            var hour = formattedhour.ToString();

            if (hour.Length == 1)
            {
                hour = "0" + hour;
            }

            TimeString += hour;

            if (SuppliedTime.Minute < 10)
            {
                TimeString += "0" + SuppliedTime.Minute.ToString();
            }
            else
            {
                TimeString += SuppliedTime.Minute.ToString();
            }

            if (SuppliedTime.Second < 10)
            {
                TimeString += "0" + SuppliedTime.Second.ToString();
            }
            else
            {
                TimeString += SuppliedTime.Second.ToString();
            }

            return TimeString;
        }
 
    }
}
