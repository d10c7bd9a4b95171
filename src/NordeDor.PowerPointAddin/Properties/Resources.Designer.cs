namespace NordeDor.ElviLio.Controls.PowerPointAddin.Properties {
    /// <summary>Strongly-typed access to the add-in's strings and pictures (Resources.resx).</summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
    internal class Resources {
        private static global::System.Resources.ResourceManager resourceMan;
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (resourceMan == null)
                    resourceMan = new global::System.Resources.ResourceManager("NordeDor.ElviLio.Controls.PowerPointAddin.Properties.Resources", typeof(Resources).Assembly);
                return resourceMan;
            }
        }
        internal static global::System.Globalization.CultureInfo Culture { get; set; }
        internal static string Aqua { get { return ResourceManager.GetString("Aqua", Culture); } }
        internal static string Black { get { return ResourceManager.GetString("Black", Culture); } }
        internal static string Blue { get { return ResourceManager.GetString("Blue", Culture); } }
        internal static string Brown { get { return ResourceManager.GetString("Brown", Culture); } }
        internal static string Confirm { get { return ResourceManager.GetString("Confirm", Culture); } }
        internal static string ConfirmClear { get { return ResourceManager.GetString("ConfirmClear", Culture); } }
        internal static string ConversionCancel { get { return ResourceManager.GetString("ConversionCancel", Culture); } }
        internal static string ConversionCancelled { get { return ResourceManager.GetString("ConversionCancelled", Culture); } }
        internal static string ConversionDone { get { return ResourceManager.GetString("ConversionDone", Culture); } }
        internal static string EditPoll { get { return ResourceManager.GetString("EditPoll", Culture); } }
        internal static string Fuchsia { get { return ResourceManager.GetString("Fuchsia", Culture); } }
        internal static string Gold { get { return ResourceManager.GetString("Gold", Culture); } }
        internal static string Gray { get { return ResourceManager.GetString("Gray", Culture); } }
        internal static string Green { get { return ResourceManager.GetString("Green", Culture); } }
        internal static string InsertPoll { get { return ResourceManager.GetString("InsertPoll", Culture); } }
        internal static string Lime { get { return ResourceManager.GetString("Lime", Culture); } }
        internal static string Maroon { get { return ResourceManager.GetString("Maroon", Culture); } }
        internal static string Navy { get { return ResourceManager.GetString("Navy", Culture); } }
        internal static string Next { get { return ResourceManager.GetString("Next", Culture); } }
        internal static string NordeDor { get { return ResourceManager.GetString("NordeDor", Culture); } }
        internal static string Olive { get { return ResourceManager.GetString("Olive", Culture); } }
        internal static string OpenError { get { return ResourceManager.GetString("OpenError", Culture); } }
        internal static string Orange { get { return ResourceManager.GetString("Orange", Culture); } }
        internal static string PossibleAnswers { get { return ResourceManager.GetString("PossibleAnswers", Culture); } }
        internal static string Purple { get { return ResourceManager.GetString("Purple", Culture); } }
        internal static string PurpleWarn { get { return ResourceManager.GetString("PurpleWarn", Culture); } }
        internal static string Red { get { return ResourceManager.GetString("Red", Culture); } }
        internal static string SavePoll { get { return ResourceManager.GetString("SavePoll", Culture); } }
        internal static string SeaGreen { get { return ResourceManager.GetString("SeaGreen", Culture); } }
        internal static string Silver { get { return ResourceManager.GetString("Silver", Culture); } }
        internal static string Teal { get { return ResourceManager.GetString("Teal", Culture); } }
        internal static string Warning { get { return ResourceManager.GetString("Warning", Culture); } }
        internal static string White { get { return ResourceManager.GetString("White", Culture); } }
        internal static string Yellow { get { return ResourceManager.GetString("Yellow", Culture); } }
        internal static global::System.Drawing.Bitmap aqua32 { get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("aqua32", Culture); } }
        internal static global::System.Drawing.Bitmap black32 { get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("black32", Culture); } }
        internal static global::System.Drawing.Bitmap blue32 { get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("blue32", Culture); } }
        internal static global::System.Drawing.Bitmap brown32 { get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("brown32", Culture); } }
        internal static global::System.Drawing.Bitmap fuchsia32 { get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("fuchsia32", Culture); } }
        internal static global::System.Drawing.Bitmap gold32 { get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("gold32", Culture); } }
        internal static global::System.Drawing.Bitmap gray32 { get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("gray32", Culture); } }
        internal static global::System.Drawing.Bitmap green32 { get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("green32", Culture); } }
        internal static global::System.Drawing.Bitmap lime32 { get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("lime32", Culture); } }
        internal static global::System.Drawing.Bitmap maroon32 { get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("maroon32", Culture); } }
        internal static global::System.Drawing.Bitmap multiplechoice32 { get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("multiplechoice32", Culture); } }
        internal static global::System.Drawing.Bitmap navy32 { get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("navy32", Culture); } }
        internal static global::System.Drawing.Bitmap olive32 { get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("olive32", Culture); } }
        internal static global::System.Drawing.Bitmap open32 { get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("open32", Culture); } }
        internal static global::System.Drawing.Bitmap orange32 { get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("orange32", Culture); } }
        internal static global::System.Drawing.Bitmap red32 { get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("red32", Culture); } }
        internal static global::System.Drawing.Bitmap seagreen32 { get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("seagreen32", Culture); } }
        internal static global::System.Drawing.Bitmap silver32 { get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("silver32", Culture); } }
        internal static global::System.Drawing.Bitmap startsessionusingactive32 { get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("startsessionusingactive32", Culture); } }
        internal static global::System.Drawing.Bitmap teal32 { get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("teal32", Culture); } }
        internal static global::System.Drawing.Bitmap white32 { get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("white32", Culture); } }
        internal static global::System.Drawing.Bitmap yellow32 { get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("yellow32", Culture); } }
    }
}
