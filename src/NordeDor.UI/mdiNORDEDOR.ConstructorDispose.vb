' Builds the main ribbon form's designer controls and subscribes it to inbox owner changes; on
' disposal it releases the designer's component container before the base form cleans up.
Option Strict On


Imports Microsoft.Win32
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.SuperGrid
Imports DevComponents.Editors
Imports DevComponents.Editors.DateTimeAdv

Imports NordeDor.ZalvaTro

Imports NordeDor.ElviLio
Imports NordeDor.ElviLio.Controls
Imports NordeDor.ElviLio.Commands
Imports NordeDor.ElviLio.Presentation
Imports NordeDor.ElviLio.NordeDorUser
Imports System.ComponentModel
Imports System.Threading
Imports NordeDor.ZalvaTro.SSS
Imports NordeDor.PowerPointImport
Imports System.Drawing.Drawing2D


Partial Public Class mdiNORDEDOR
    Inherits DevComponents.DotNetBar.Office2007RibbonForm


#Region " Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Subscribed only after InitializeComponent, so the form's controls already exist before
        ' any owner-change notification can arrive.
        AddHandler ElviLio.Controls.WPFInbox.ActiveInboxOwnerChanged, AddressOf ActiveInboxOwnerChanged
    End Sub
    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only on an explicit Dispose; during finalization disposing is
        ' False and this block is skipped.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Runs in both modes so the base form always releases its own resources.
        MyBase.Dispose(disposing)
    End Sub

#End Region

End Class
