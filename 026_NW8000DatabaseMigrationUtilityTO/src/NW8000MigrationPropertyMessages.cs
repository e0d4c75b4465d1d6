/*
 * Keeps a fixed list of issue texts, filled once by the static constructor, and returns one by
 * using a Messages.Issues value as its position in that list. Entry n is returned for the enum
 * value whose number is n, so the order of the Add calls must follow the enum's numbering.
 */
using System;
using System.Collections.Generic;
using Messages = NW8000DatabaseMigrationUtility.TORRIDOR_Conversion.Messages;

namespace NW8000DatabaseMigrationUtility.TORRIDOR_Conversion
{
    public class NW8000MigrationPropertyMessages
    {
        /// <summary>
        /// Static and shared by every caller; after the static constructor runs it holds 20 entries
        /// at positions 0 to 19.
        /// </summary>
        private static List<String> errors;

        static NW8000MigrationPropertyMessages()
        {
            errors = new List<string>();
            errors.Add("Issue: Block type is not supported and was not migrated.");
            errors.Add("Issue: To use Start and Stop time, you must create a Schedule");
            errors.Add("Issue: The block is missing a trigger link");
            errors.Add("Issue: Clearing trend capture data is not supported.");
            errors.Add("Issue: Schedule item migrated as");

            errors.Add("Issue: The block has no defined links.");
            errors.Add("Issue: Link was not found or invalid.");
            errors.Add("Issue: Units type was not migrated.");
            errors.Add("Issue: Defined value outside default range!");
            errors.Add("Issue: Trend block not converted it has no defined log points");
            errors.Add("Issue: Link Not Found!");

            errors.Add("Issue: Unable to map to Holilday or Calendar block.");
            errors.Add("Issue: The block is missing a trend trigger.");
            errors.Add("Issue: Link is external to this unit.");
            errors.Add("Schedules have been combined, reference removed.");
            errors.Add("Issue: Schedule output is not used.");

            errors.Add("Issue: StruxureWare will not trend strings.");
            errors.Add("Issue: Duplicate Address Found, reset to 0.");
            errors.Add("Issue: Schedule Occurs in the past, Create Empty Schedule.");
            errors.Add("Issue: Address assigned is out of range.");
        }
        public static String ErrorLine(Messages.Issues index)
        {
            // The cast turns the enum into a list position; a value outside 0 to 19 makes the List
            // indexer throw ArgumentOutOfRangeException.
            return errors[(Int32)index];
        }
    }
}
