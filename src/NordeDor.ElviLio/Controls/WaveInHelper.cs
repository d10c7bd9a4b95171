/*
 * Treats zero as success and logs any other status code as an exception, without throwing.
 */
using System;

namespace NordeDor.ElviLio.Controls
{
    class WaveInHelper
    {
        public static void Try(int err)
        {
            if (err != 0)
            {
                NordeDor.Common.Log.WriteException(new Exception("Error with VUMeter: " + err.ToString()));
            }
        }
    }
}
