namespace NordeDor.ElviLio
{
    /// <summary>
    ///  handles action to be taken when NordeDorSerializable object is to be loaded
    /// </summary>
    public class NordeDorSerializeArgs : NordeDorArgs
    {
        /// <summary>
        /// Holds the serialized text that is injected back into the object on load.
        /// </summary>
        string p_Data;

        /// <summary>
        /// return type string with data contained to be injected back into object
        /// </summary>
        public string Data
        {
            get { return p_Data; }
            set { p_Data = value; }
        }

        public NordeDorSerializeArgs()
        {
        }

        /// <summary>
        /// Full Constructor
        /// </summary>
        public NordeDorSerializeArgs(string str, NordeDorArgType t_type)
        {
            // Type is set through the inherited NordeDorArgs property.
            this.Type = t_type;
            this.p_Data = str;
        }

        /// <summary>
        /// Partial constructor
        /// </summary>
        public NordeDorSerializeArgs(NordeDorArgType t_type)
        {
            // Data stays null until it is assigned.
            this.Type = t_type;
        }
    }
}
