Option Strict On
Option Explicit On


Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Class jalsavan
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("NordeDor.UI.jalsavan", GetType(jalsavan).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to All.
        '''</summary>
        Friend Shared ReadOnly Property All() As String
            Get
                Return ResourceManager.GetString("All", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Copies.
        '''</summary>
        Friend Shared ReadOnly Property Copies() As String
            Get
                Return ResourceManager.GetString("Copies", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to NordeDorChat.
        '''</summary>
        Friend Shared ReadOnly Property NordeDorChat() As String
            Get
                Return ResourceManager.GetString("NordeDorChat", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Error printing document..
        '''</summary>
        Friend Shared ReadOnly Property ErrorPrintingDocument() As String
            Get
                Return ResourceManager.GetString("ErrorPrintingDocument", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Format.
        '''</summary>
        Friend Shared ReadOnly Property Format() As String
            Get
                Return ResourceManager.GetString("Format", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Four Panels to a Page.
        '''</summary>
        Friend Shared ReadOnly Property FourPanelsToAPage() As String
            Get
                Return ResourceManager.GetString("FourPanelsToAPage", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to From.
        '''</summary>
        Friend Shared ReadOnly Property From() As String
            Get
                Return ResourceManager.GetString("From", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to From.
        '''</summary>
        Friend Shared ReadOnly Property FromTo() As String
            Get
                Return ResourceManager.GetString("FromTo", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to ID.
        '''</summary>
        Friend Shared ReadOnly Property ID() As String
            Get
                Return ResourceManager.GetString("ID", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to /ID that will appear in header..
        '''</summary>
        Friend Shared ReadOnly Property IDThatWillAppear() As String
            Get
                Return ResourceManager.GetString("IDThatWillAppear", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to If problem persists, contact administrator..
        '''</summary>
        Friend Shared ReadOnly Property IfProblemPersistsContactAdministrator() As String
            Get
                Return ResourceManager.GetString("IfProblemPersistsContactAdministrator", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Items Included.
        '''</summary>
        Friend Shared ReadOnly Property ItemsIncluded() As String
            Get
                Return ResourceManager.GetString("ItemsIncluded", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Make sure printer is installed correctly..
        '''</summary>
        Friend Shared ReadOnly Property makeSurePrinterIsInstalledCorrectly() As String
            Get
                Return ResourceManager.GetString("makeSurePrinterIsInstalledCorrectly", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Make suer printer is on with paper..
        '''</summary>
        Friend Shared ReadOnly Property MakeSurePrinterIsOnWithPaper() As String
            Get
                Return ResourceManager.GetString("MakeSurePrinterIsOnWithPaper", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Name.
        '''</summary>
        Friend Shared ReadOnly Property Name() As String
            Get
                Return ResourceManager.GetString("Name", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No pages containing data to print..
        '''</summary>
        Friend Shared ReadOnly Property NoPagesContainingDataToPrint() As String
            Get
                Return ResourceManager.GetString("NoPagesContainingDataToPrint", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No printers found..
        '''</summary>
        Friend Shared ReadOnly Property NoPrintersFound() As String
            Get
                Return ResourceManager.GetString("NoPrintersFound", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Number from must be less than or equal to Number to..
        '''</summary>
        Friend Shared ReadOnly Property NumberFromLessEqualToNumberTo() As String
            Get
                Return ResourceManager.GetString("NumberFromLessEqualToNumberTo", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Number of Copies:.
        '''</summary>
        Friend Shared ReadOnly Property NumberOfCopies() As String
            Get
                Return ResourceManager.GetString("NumberOfCopies", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to One Panel to a Page.
        '''</summary>
        Friend Shared ReadOnly Property OnePanelToAPage() As String
            Get
                Return ResourceManager.GetString("OnePanelToAPage", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Operation Cancelled by User..
        '''</summary>
        Friend Shared ReadOnly Property OperationCancelledByUser() As String
            Get
                Return ResourceManager.GetString("OperationCancelledByUser", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Page Identification.
        '''</summary>
        Friend Shared ReadOnly Property PageIdentification() As String
            Get
                Return ResourceManager.GetString("PageIdentification", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Panels.
        '''</summary>
        Friend Shared ReadOnly Property Panels() As String
            Get
                Return ResourceManager.GetString("Panels", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Preview.
        '''</summary>
        Friend Shared ReadOnly Property Preview() As String
            Get
                Return ResourceManager.GetString("Preview", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Print.
        '''</summary>
        Friend Shared ReadOnly Property Print() As String
            Get
                Return ResourceManager.GetString("Print", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Printers.
        '''</summary>
        Friend Shared ReadOnly Property Printers() As String
            Get
                Return ResourceManager.GetString("Printers", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &apos;Notes&apos; Data from private and public keyboards.
        '''</summary>
        Friend Shared ReadOnly Property PrivateKeyboardNotes() As String
            Get
                Return ResourceManager.GetString("PrivateKeyboardNotes", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Private Data from a laptop screen (for compact forms only)..
        '''</summary>
        Friend Shared ReadOnly Property PrivateNotes() As String
            Get
                Return ResourceManager.GetString("PrivateNotes", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Range.
        '''</summary>
        Friend Shared ReadOnly Property Range() As String
            Get
                Return ResourceManager.GetString("Range", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Range of Panels is invalid..
        '''</summary>
        Friend Shared ReadOnly Property RangeOfPanelsIsInvalid() As String
            Get
                Return ResourceManager.GetString("RangeOfPanelsIsInvalid", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Status.
        '''</summary>
        Friend Shared ReadOnly Property Status() As String
            Get
                Return ResourceManager.GetString("Status", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to To.
        '''</summary>
        Friend Shared ReadOnly Property ToMsg() As String
            Get
                Return ResourceManager.GetString("ToMsg", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Two Panels to a Page.
        '''</summary>
        Friend Shared ReadOnly Property TwoPanelsToAPage() As String
            Get
                Return ResourceManager.GetString("TwoPanelsToAPage", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Type.
        '''</summary>
        Friend Shared ReadOnly Property Type() As String
            Get
                Return ResourceManager.GetString("Type", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Where.
        '''</summary>
        Friend Shared ReadOnly Property Where() As String
            Get
                Return ResourceManager.GetString("Where", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
