' Declares the designer half of an options form: menu-style items for two chat preference combo
' boxes, a connection check label, a shared instance slot, plain state fields and the disposal
' override. The combo entries are separate ComboItem fields, and the form's own state lives
' alongside them in the Variables region.
#Region " Imports "
Imports NordeDor.Common
Imports NordeDor.ElviLio.Common
Imports NordeDor.ElviLio.Controls
Imports NordeDor.ElviLio.FileIO
Imports NordeDor.ElviLio.Network
Imports devX = DevComponents.DotNetBar
Imports devXE = DevComponents.Editors
#End Region

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmNordeDorOptions
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents icAutoSyncSelect As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents lblChatPref As DevComponents.DotNetBar.LabelItem
    Friend WithEvents icChat As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents lblVisChat As DevComponents.DotNetBar.LabelItem
    Friend WithEvents cbVisChat As DevComponents.DotNetBar.ComboBoxItem
    Friend WithEvents cbitemPartToAll As DevComponents.Editors.ComboItem
    Friend WithEvents cbitemPartToMod As DevComponents.Editors.ComboItem
    Friend WithEvents cbitemPartDisabled As DevComponents.Editors.ComboItem
    ''' <summary>
    ''' This group's combo box gets four entries, one more than the three under cbVisChat.
    ''' </summary>
    Friend WithEvents icMChat As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents lblMonChat As DevComponents.DotNetBar.LabelItem
    Friend WithEvents cbMonChat As DevComponents.DotNetBar.ComboBoxItem
    Friend WithEvents cbitemMonPartToAll As DevComponents.Editors.ComboItem
    Friend WithEvents cbitemMonPartToMod As DevComponents.Editors.ComboItem
    Friend WithEvents cbitemMonPartDisabled As DevComponents.Editors.ComboItem
    Friend WithEvents cbitemMonPartOff As DevComponents.Editors.ComboItem
    Friend WithEvents ccBtnTest As DevComponents.DotNetBar.ControlContainerItem
    Friend WithEvents lblComCheck As DevComponents.DotNetBar.LabelItem

#Region " Variables "

    ''' <summary>
    ''' Being Shared, this one slot is common to every frmNordeDorOptions object and stays Nothing
    ''' until assigned.
    ''' </summary>
    Public Shared m_Instance As frmNordeDorOptions

    Private panelToShow As ShowPanel
    Private preparedResult As DialogResult

    Private _openedNotebook As NordeDor.ElviLio.Controls.NoteBook
    Private Modified As Boolean

    ''' <summary>
    ''' Shared, so one timestamp serves all instances; it holds DateTime.MinValue until first set.
    ''' </summary>
    Private Shared lastSendRequest As DateTime

    Private dykCommSettings As NordeDor.Common.NordeDorCommunicationsParser

    ''' <summary>
    ''' These six fields start as Nothing or False, and nothing shown ties them to the controls.
    ''' </summary>
    Private oldtxtHostName As String
    Private oldtxtInstituteName As String
    Private oldcbSSL As Boolean
    Private oldtxtPort As String
    Private oldcbUseProxy As Boolean
    Private oldtxtProxy As String

#End Region

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if disposing the component list
        ' throws.
        Try
            ' Components are released only on an explicit Dispose call, and components stays
            ' Nothing when the form holds no designer components.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
