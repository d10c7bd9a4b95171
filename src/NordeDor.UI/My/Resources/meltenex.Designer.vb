Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Class meltenex

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
        End Sub

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("NordeDor.UI.meltenex", GetType(meltenex).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property AlphabetChartAML() As String
            Get
                Return ResourceManager.GetString("AlphabetChartAML", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AlphabetChartAMU() As String
            Get
                Return ResourceManager.GetString("AlphabetChartAMU", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AlphabetChartNZL() As String
            Get
                Return ResourceManager.GetString("AlphabetChartNZL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AlphabetChartNZU() As String
            Get
                Return ResourceManager.GetString("AlphabetChartNZU", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AlphabetUandL() As String
            Get
                Return ResourceManager.GetString("AlphabetUandL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AudioBroadcastErr() As String
            Get
                Return ResourceManager.GetString("AudioBroadcastErr", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BalanceSheet() As String
            Get
                Return ResourceManager.GetString("BalanceSheet", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Blank() As String
            Get
                Return ResourceManager.GetString("Blank", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CashFlowStatement() As String
            Get
                Return ResourceManager.GetString("CashFlowStatement", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ClockFace() As String
            Get
                Return ResourceManager.GetString("ClockFace", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CommunicationError() As String
            Get
                Return ResourceManager.GetString("CommunicationError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EngineeringPaper() As String
            Get
                Return ResourceManager.GetString("EngineeringPaper", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrOccuredCreatingPreparedNBNotBroughtIn() As String
            Get
                Return ResourceManager.GetString("ErrOccuredCreatingPreparedNBNotBroughtIn", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FileTypes() As String
            Get
                Return ResourceManager.GetString("FileTypes", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GeneraLedger() As String
            Get
                Return ResourceManager.GetString("GeneraLedger", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GeneralJournal() As String
            Get
                Return ResourceManager.GetString("GeneralJournal", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GraphPaperL() As String
            Get
                Return ResourceManager.GetString("GraphPaperL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GraphPaperM() As String
            Get
                Return ResourceManager.GetString("GraphPaperM", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property GraphPaperS() As String
            Get
                Return ResourceManager.GetString("GraphPaperS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Graphs() As String
            Get
                Return ResourceManager.GetString("Graphs", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property HandwritingPaperL() As String
            Get
                Return ResourceManager.GetString("HandwritingPaperL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property HandwritingPaperM() As String
            Get
                Return ResourceManager.GetString("HandwritingPaperM", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property HandwritingPaperS() As String
            Get
                Return ResourceManager.GetString("HandwritingPaperS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property HorizontalLines() As String
            Get
                Return ResourceManager.GetString("HorizontalLines", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property IncomeStatement() As String
            Get
                Return ResourceManager.GetString("IncomeStatement", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LinedPaper() As String
            Get
                Return ResourceManager.GetString("LinedPaper", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Maps() As String
            Get
                Return ResourceManager.GetString("Maps", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MultiplicationTable() As String
            Get
                Return ResourceManager.GetString("MultiplicationTable", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MultiplicationTableBlank() As String
            Get
                Return ResourceManager.GetString("MultiplicationTableBlank", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MusicPaper() As String
            Get
                Return ResourceManager.GetString("MusicPaper", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MusicPaperBlank() As String
            Get
                Return ResourceManager.GetString("MusicPaperBlank", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MustBeSessionModerator() As String
            Get
                Return ResourceManager.GetString("MustBeSessionModerator", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NoDUSERRecordZfieldBlank() As String
            Get
                Return ResourceManager.GetString("NoDUSERRecordZfieldBlank", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NumbersTable() As String
            Get
                Return ResourceManager.GetString("NumbersTable", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NumbersTableBlank() As String
            Get
                Return ResourceManager.GetString("NumbersTableBlank", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Paper() As String
            Get
                Return ResourceManager.GetString("Paper", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PasswordIncorrect() As String
            Get
                Return ResourceManager.GetString("PasswordIncorrect", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PasswordsCantContailWhiteSpace() As String
            Get
                Return ResourceManager.GetString("PasswordsCantContailWhiteSpace", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PasswordsEnteredNotMatch() As String
            Get
                Return ResourceManager.GetString("PasswordsEnteredNotMatch", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PasswordUpdateSuccess() As String
            Get
                Return ResourceManager.GetString("PasswordUpdateSuccess", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PeriodicTable() As String
            Get
                Return ResourceManager.GetString("PeriodicTable", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PleaseConfirmNewPass() As String
            Get
                Return ResourceManager.GetString("PleaseConfirmNewPass", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PleaseEnterNewPass() As String
            Get
                Return ResourceManager.GetString("PleaseEnterNewPass", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PleaseEnterOldPass() As String
            Get
                Return ResourceManager.GetString("PleaseEnterOldPass", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Tables() As String
            Get
                Return ResourceManager.GetString("Tables", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Templates() As String
            Get
                Return ResourceManager.GetString("Templates", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TrigCoordinatePlane1() As String
            Get
                Return ResourceManager.GetString("TrigCoordinatePlane1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TrigCoordinatePlane2() As String
            Get
                Return ResourceManager.GetString("TrigCoordinatePlane2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TrigUnitCircle() As String
            Get
                Return ResourceManager.GetString("TrigUnitCircle", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property USMap() As String
            Get
                Return ResourceManager.GetString("USMap", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VerticalLines() As String
            Get
                Return ResourceManager.GetString("VerticalLines", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WorldMap() As String
            Get
                Return ResourceManager.GetString("WorldMap", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property XYGridL() As String
            Get
                Return ResourceManager.GetString("XYGridL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property XYGridM() As String
            Get
                Return ResourceManager.GetString("XYGridM", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property XYGridPositive() As String
            Get
                Return ResourceManager.GetString("XYGridPositive", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property XYGridS() As String
            Get
                Return ResourceManager.GetString("XYGridS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property XYGrids4() As String
            Get
                Return ResourceManager.GetString("XYGrids4", resourceCulture)
            End Get
        End Property

    End Class
End Namespace
