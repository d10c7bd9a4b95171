namespace NordeDor.ElviLio.Commands
{
    /// <summary>
    /// Base of the commands teacher and students exchange in a session.
    /// </summary>
    public abstract class CommandsObject : NordeDorObject
    {
        /// <summary>
        /// Shallow copy; commands with their own state return their own type.
        /// </summary>
        public virtual CommandsObject Copy()
        {
            return (CommandsObject)MemberwiseClone();
        }
    }
}
