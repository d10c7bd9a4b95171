/*
 * Maps user-role values between three enumerations with static methods that test a fixed set of
 * inputs in turn. The CUserType overload throws on any value it does not list, while the other two
 * methods fall back to Moderator.
 */
using System;

namespace NordeDor.ElviLio.Enums
{
    public class Convert
    {
        /// <summary>
        /// Converts a CUserType to an ObjectUserType.  Does NOT include ObjectUserType.Background
        /// </summary>
        public static ObjectUserType toObjectUserType(CUserType x)
        {
            if (x == CUserType.Moderator)
                return ObjectUserType.Moderator;
            if (x == CUserType.Participant)
                return ObjectUserType.Participant;
            throw new Exception("Failure to Convert Unrecognized CUserType to ObjectUserType");
        }

        /// <summary>
        /// Numeric codes map 1 to Moderator, 0 to Participant and 2 to Background; any other value,
        /// such as 7 or -1, reaches the final return and becomes Moderator.
        /// </summary>
        public static ObjectUserType toObjectUserType(int x)
        {
            if (x == 1)
                return ObjectUserType.Moderator;
            if (x == 0)
                return ObjectUserType.Participant;
            if (x == 2)
                return ObjectUserType.Background;

            return ObjectUserType.Moderator;
        }
        public static CUserType toCUserType(DUserType x)
        {
            if (x == DUserType.Participant)
                return CUserType.Participant;
            return CUserType.Moderator;
        }   
    }
}
