namespace NordeDor.Common
{
    /// <summary>
    /// User type numbers of the session and the account. Student is the account type
    /// (UserInfo.nDUserTypeID) of a student; TEACHER and User are the class roles a session
    /// reports (DClassUserTypeID: 1 the teacher, 2 a class member), TEACHER also addresses items
    /// to the teacher (nToUserType); Participant is the flag GetSessionUsers takes for the
    /// participants.
    /// </summary>
    public static class UserType
    {
        public const int Student = 0;
        public const int TEACHER = 1;
        public const int User = 2;
        public const int Participant = 16;
    }
}
