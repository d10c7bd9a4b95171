namespace NordeDor.Common
{
    using System;
    using System.Diagnostics;

    public class Validate
    {
        public Validate()
        {
        }

        /// <summary>
        /// Validates a string to ensure contains only digits 0-9.
        /// </summary>
        /// <param name="sValue">The string to check.</param>
        /// <returns>True/False if digits only.</returns>
        public static Boolean isNumeric(String sValue)
        {
            int length = sValue.Length;
            int i = 0;

            Boolean ret = true;

            // Stops at the first non-digit, since ret becomes false and ends the loop.
            while (ret && i < length)
            {
                if (Char.IsDigit(sValue, i))
                {
                    i++;
                }
                else
                {
                    ret = false;
                }
            }

            return ret;
        }

        /// <summary>
        /// Checks the passed in string for spaces within the string.
        /// </summary>
        /// <param name="sValue">The string to check.</param>
        /// <returns>True/False contains space.</returns>
        public static Boolean containsSpace(String sValue)
        {
            int length = sValue.Length;
            int i = 0;

            Boolean ret = false;

            while (!ret && i < length)
            {
                if (Char.IsWhiteSpace(sValue, i))
                {
                    ret = true;
                }
                else
                {
                    i++;
                }
            }
            return ret;
        }

        /// <summary>
        /// Checks to see if the passed in string can be validated as a true Guid type.
        /// </summary>
        /// <param name="sValue">The string to check.</param>
        /// <returns>True if the string parses as a Guid.</returns>
        public static Boolean isGuid(String sValue)
        {
            Boolean ret = true;
            try
            {
                // Accepts every format the Guid string constructor parses, with or without braces
                // and hyphens. Null, empty or badly formed input lands in the catch and gives
                // false.
                Guid gid = new Guid(sValue);
            }
            catch
            {
                ret = false;
            }

            return ret;
        }

        /// <summary>
        /// Sets the working set for the current NordeDor process.  This allows us to control the amount
        /// of physical memory loaded at any given time and counter the effects of making requests to the 
        /// HardDrive constantly.
        /// </summary>
        public static void SetWorkingSet(int lnMax, int lnMin)
        {
            Process p = Process.GetCurrentProcess();
            // The minimum is applied before the maximum, so the pair must also be valid against
            // the current limits at each step.
            p.MinWorkingSet = (IntPtr)lnMin;
            p.MaxWorkingSet = (IntPtr)lnMax;
        }

    }
}
