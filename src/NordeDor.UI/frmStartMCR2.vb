' A dialog for choosing a lab, a class, or both to monitor, with both lists filled from server
' calls when it loads. Each combo starts with a "do not monitor" placeholder at index 0, followed
' by the server rows. A lab id returned by the server, or a class given to the constructor, is
' then preselected. Every selection change decides whether Start is enabled and whether the
' workstation-name checkbox is offered. Start copies the choices into the public fields and closes
' the dialog with OK, and the caller reads those fields afterwards.
Imports System.ComponentModel

Partial Public Class frmStartMCR2
    Inherits System.Windows.Forms.Form
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Start is wired here, not with Handles, so each constructor must attach it or the button
        ' does nothing.
        AddHandler cmdStart.Click, AddressOf cmdStart_Click
    End Sub

    Public Sub New(ByVal pDClassID As Guid)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Set before Load runs, so Load can preselect this class or warn that class-based
        ' monitoring is unavailable.
        Me.dClassID = pDClassID
        AddHandler cmdStart.Click, AddressOf cmdStart_Click
    End Sub


    ''' <summary>
    ''' Guid.Empty means no class. Load reads it, and Start overwrites it with the chosen class or
    ''' with Empty.
    ''' </summary>
    Public dClassID As Guid = Guid.Empty
    Public dClassName As String = String.Empty
    Public dLabID As Integer = 0
    Public dLabName As String = String.Empty


    ''' <summary>
    ''' Pairs a combo entry's shown text with its key. ToString returns the text, so the combo
    ''' displays the description. Class entries hold a Guid key and lab entries hold a lab id.
    ''' </summary>
    Public Class ListItem
        Public o_val As Object
        Public Text As String

        Public Sub New(ByVal description As String, ByVal val As Object)
            Me.o_val = val
            Me.Text = description
        End Sub

        Public Overrides Function ToString() As String
            Return Text
        End Function

        Public ReadOnly Property o_Value() As Object
            Get
                Return (o_val)
            End Get
        End Property

        Public ReadOnly Property Display() As String
            Get
                Return (Text)
            End Get
        End Property
    End Class

    Private Sub frmStartMCR_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dtClasses As New DataSet
        Dim dtLabs As New DataSet
        Dim found As Integer = 0
        Dim bFound As Boolean = True
        Dim result As Integer = 0

        ' The rest of the form treats index 0 as "nothing chosen", so these placeholders must stay
        ' first.
        cboClass.Items.Add(New ListItem(String.Format("<--{0}-->", My.Resources.DoNotMonitorUserWorkstations), Guid.Empty))
        cboLab.Items.Add(New ListItem(String.Format("<--{0}-->", My.Resources.DoNotMonitorLabWks), 0))
        cboClass.SelectedIndex = 0
        cboLab.SelectedIndex = 0

        ' A zero result means success. found receives a lab id to preselect, and 0 means none.
        result = Srv.MCRGetNordeDorLabs(User.gNodeID, dtLabs, found)
        If (result = 0) Then
            If (dtLabs.Tables.Count <> 0) Then
                For Each r As DataRow In dtLabs.Tables(0).Rows
                    cboLab.Items.Add(New ListItem(r.Item("DESCRIPTION").ToString, r.Item("LABID")))
                Next
            Else
                cboLab.Enabled = False
            End If
            If (found <> 0) Then
                For i As Integer = 0 To (cboLab.Items.Count - 1)
                    ' For example, if found is 12, the row whose LABID converts to 12 is selected.
                    ' The placeholder holds 0 and cannot match, because found is nonzero here.
                    If (Convert.ToInt32(CType(cboLab.Items(i), ListItem).o_Value) = found) Then
                        cboLab.SelectedIndex = i
                        Exit For
                    End If
                Next
            End If
        Else
            cboLab.Enabled = False
        End If


        ' bFound False means class-based monitoring is unavailable, so the class combo is disabled
        ' instead of filled.
        result = Srv.MCRGetDClasses(User.gNodeID, dtClasses, bFound)
        If (result = 0) Then
            If (bFound = True) Then
                If (dtClasses.Tables.Count <> 0) Then
                    For Each r As DataRow In dtClasses.Tables(0).Rows
                        cboClass.Items.Add(New ListItem(r.Item("NAME").ToString, r.Item("DCLASSID")))
                    Next
                Else
                    cboClass.Enabled = False
                End If
                If (Not (Me.dClassID.Equals(Guid.Empty))) Then
                    For i As Integer = 0 To (cboClass.Items.Count - 1)
                        ' The keys are compared as strings because the stored value is whatever
                        ' the data row held.
                        If (CType(cboClass.Items(i), ListItem).o_Value.ToString = Me.dClassID.ToString) Then
                            cboClass.SelectedIndex = i
                            Exit For
                        End If
                    Next
                End If
            Else
                cboClass.Enabled = False
                If (Not (Me.dClassID.Equals(Guid.Empty))) Then
                    MessageBox.Show(Me, String.Format(My.Resources.UnableToMonitorBasedOnClassEnrollment, Environment.NewLine), My.Resources.MonitorUserWorkstations, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End If
        End If

        ' An enabled combo off its placeholder yields 1. For example, lab index 2 and class index
        ' 0 give 1 Or 0 = 1, which converts to True.
        Me.cmdStart.Enabled = (If((cboLab.Enabled = True AndAlso cboLab.SelectedIndex <> 0), 1, 0) Or If((cboClass.Enabled = True AndAlso cboClass.SelectedIndex <> 0), 1, 0))
    End Sub


    ''' <summary>
    ''' Hands the chosen lab and class to the caller (the placeholders give lab 0 and an empty
    ''' class) and keeps the workstation-name choice as the preference when it was offered.
    ''' </summary>
    Private Sub cmdStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lab As ListItem = CType(cboLab.SelectedItem, ListItem)
        Dim cls As ListItem = CType(cboClass.SelectedItem, ListItem)
        If cboLab.Enabled AndAlso cboLab.SelectedIndex > 0 AndAlso lab IsNot Nothing Then
            dLabID = System.Convert.ToInt32(lab.o_Value)
            dLabName = lab.Text
        End If
        If cboClass.Enabled AndAlso cboClass.SelectedIndex > 0 AndAlso cls IsNot Nothing Then
            ' The Guid is rebuilt from the stored value's string form.
            dClassID = New Guid(cls.o_Value.ToString())
            dClassName = cls.Text
        Else
            ' This clears any class preset by the constructor, so no class is returned unless one
            ' was chosen.
            dClassID = Guid.Empty
        End If
        ' The preference is saved only when the checkbox was offered, that is, for lab-only
        ' monitoring.
        If cbShowWorkstationName.Enabled Then Preferences.ShowWorkstationName = cbShowWorkstationName.Checked
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Setting SelectedIndex in Load also raises these events, so the button and checkbox states
    ''' follow the preselection.
    ''' </summary>
    Private Sub selectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    cboClass.SelectedValueChanged, _
    cboLab.SelectedIndexChanged
        Me.cmdStart.Enabled = (If((cboLab.Enabled = True AndAlso cboLab.SelectedIndex <> 0), 1, 0) Or If((cboClass.Enabled = True AndAlso cboClass.SelectedIndex <> 0), 1, 0))
        ' The checkbox is offered only when a lab is chosen and no class is.
        Me.cbShowWorkstationName.Enabled = Not (cboClass.Enabled = True AndAlso cboClass.SelectedIndex <> 0) AndAlso (cboLab.Enabled = True AndAlso cboLab.SelectedIndex <> 0)
    End Sub

    Private Sub cbShowWorkstationName_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbShowWorkstationName.EnabledChanged
        If (cbShowWorkstationName.Enabled) Then
            ' Enabling the checkbox restores the saved preference, and disabling it unchecks the
            ' box.
            cbShowWorkstationName.Checked = Preferences.ShowWorkstationName
        Else
            cbShowWorkstationName.Checked = False
        End If
    End Sub
End Class
