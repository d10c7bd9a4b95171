Imports NordeDor.ElviLio
Imports System.Reflection
Imports System.ComponentModel
Imports System.Text

Public Class frmAbout

    ''' <summary>
    ''' Set on Load and reset on Closing, so instance is Nothing whenever no dialog is open.
    ''' </summary>
    Shared m_Instance As frmAbout = Nothing


    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_Instance = Me

        Dim linkData As String

        linkData = "http://www.vendor.example/company/eula.pdf"
        ' The link covers linkData.Length characters from position 0, and its data is what
        ' LinkClicked hands to Process.Start.
        lblEULA.Links.Add(0, linkData.Length, linkData)

        'show version
        Dim MyAssembly As Assembly = Assembly.GetExecutingAssembly()
        ' Customize the dialog’s text by 
        ' obtaining attributes from the assembly:
        Dim aTitle =
                CType(MyAssembly.GetCustomAttributes(GetType(AssemblyTitleAttribute), False)(0),  _
            AssemblyTitleAttribute)
        ' Each attribute must exist on the assembly, because element (0) of the returned array is
        ' read directly.
        Dim aDescription =
                CType(MyAssembly.GetCustomAttributes(GetType(AssemblyDescriptionAttribute), False)(0),  _
            AssemblyDescriptionAttribute)
        Dim aCompany =
                CType(MyAssembly.GetCustomAttributes(GetType(AssemblyCompanyAttribute), False)(0),  _
            AssemblyCompanyAttribute)
        Dim aProduct =
                CType(MyAssembly.GetCustomAttributes(GetType(AssemblyProductAttribute), False)(0),  _
            AssemblyProductAttribute)
        Dim aCopyright =
                CType(MyAssembly.GetCustomAttributes(GetType(AssemblyCopyrightAttribute), False)(0),  _
            AssemblyCopyrightAttribute)
        Dim aTradeMark =
                CType(MyAssembly.GetCustomAttributes(GetType(AssemblyTrademarkAttribute), False)(0),  _
            AssemblyTrademarkAttribute)
        Dim assemName As String
        assemName = (MyAssembly.GetName().Version.ToString())

        Dim aboutText As StringBuilder = New StringBuilder()
        aboutText.AppendLine(aProduct.Product)
        aboutText.Append("Version: " & MyAssembly.GetName().Version.ToString)

        ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so this reports the process
        ' rather than the OS.
        If IntPtr.Size = 4 Then
            aboutText.AppendLine("   (32 bit)")
        Else
            aboutText.AppendLine("   (64 bit)")
        End If

        aboutText.AppendLine(aCompany.Company)


        lblAbout.Text = aboutText.ToString()

        aboutText = New StringBuilder()
        aboutText.AppendLine(aCopyright.Copyright)
        aboutText.AppendLine(aTradeMark.Trademark)

        lblAbout2.Text = aboutText.ToString()
        ' Closing removes this handler again, so the parent's event stops reaching a closed form.
        AddHandler mdiNORDEDOR.Instance.WindowsNeedClosing, AddressOf Me.CloseWindow
    End Sub
    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Me.Close()
    End Sub
    Public Sub CloseWindow()
        ' Clicking OK makes a close requested by the parent take the same path as a user click.
        btnOk.PerformClick()
    End Sub

    Private Sub frmAbout_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        RemoveHandler mdiNORDEDOR.Instance.WindowsNeedClosing, AddressOf Me.CloseWindow
        Me.Owner = Nothing
        m_Instance = Nothing
    End Sub

    Friend Shared ReadOnly Property instance() As frmAbout
        Get
            Return m_Instance
        End Get
    End Property

    Private Sub lblEULA_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) _
        Handles lblEULA.LinkClicked
        ' The stored address is opened by the shell's default handler for it.
        Process.Start(e.Link.LinkData)
    End Sub

    Private Sub lblWindowsMedia_Click(sender As Object, e As EventArgs) Handles lblWindowsMedia.Click

    End Sub
End Class
