namespace NordeDor.ElviLio.Controls.PowerPoint.Properties {
    using System;

    /// <summary>
    /// Strongly-typed access to Resources.resx.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class Resources {

        private static global::System.Resources.ResourceManager resourceMan;

        private static global::System.Globalization.CultureInfo resourceCulture;

        internal Resources() {
        }

        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    resourceMan = new global::System.Resources.ResourceManager("NordeDor.ElviLio.Controls.PowerPoint.Properties.Resources", typeof(Resources).Assembly);
                }
                return resourceMan;
            }
        }

        internal static global::System.Globalization.CultureInfo Culture {
            get { return resourceCulture; }
            set { resourceCulture = value; }
        }

        internal static string DontKnow {
            get { return ResourceManager.GetString("DontKnow", resourceCulture); }
        }

        internal static string False {
            get { return ResourceManager.GetString("False", resourceCulture); }
        }

        internal static string No {
            get { return ResourceManager.GetString("No", resourceCulture); }
        }

        internal static string NoAnimations {
            get { return ResourceManager.GetString("NoAnimations", resourceCulture); }
        }

        internal static string SelectQuestionType {
            get { return ResourceManager.GetString("SelectQuestionType", resourceCulture); }
        }

        internal static string True {
            get { return ResourceManager.GetString("True", resourceCulture); }
        }

        internal static string Yes {
            get { return ResourceManager.GetString("Yes", resourceCulture); }
        }
    }
}
