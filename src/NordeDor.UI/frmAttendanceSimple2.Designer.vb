Imports System.ComponentModel
Imports NordeDor.ElviLio.Controls

Partial Class frmAttendanceSimple2
    Inherits System.Windows.Forms.Form

    Private components As IContainer
    Friend WithEvents presentCol As ColumnHeader
    Friend WithEvents tardyCol As ColumnHeader
    Friend WithEvents fNameCol As ColumnHeader
    Friend WithEvents lNameCol As ColumnHeader
    Friend WithEvents userIdCol As ColumnHeader
    Friend WithEvents lvStudents As SessionListView
    Friend WithEvents lblStudents As Label
    Friend WithEvents btnRefresh As Button
    Friend WithEvents btnPrint As Button
    Friend WithEvents btnClose As Button
    Friend WithEvents txtNotes As TextBox
    Friend WithEvents lblStatus As Label
    Friend WithEvents pnlDeterminator As Panel
    Friend WithEvents lblDet As Label
    Friend WithEvents radNone As RadioButton
    Friend WithEvents radVisOrMon As RadioButton
    Friend WithEvents radVisAndMon As RadioButton
    Friend WithEvents radMonOnly As RadioButton
    Friend WithEvents radVisOnly As RadioButton
    Private WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnSaveDet As System.Windows.Forms.Button
    Friend WithEvents pnlAttendance As System.Windows.Forms.Panel
    Friend WithEvents lblDeterminer As System.Windows.Forms.Label
    Friend WithEvents btnDeterminer As System.Windows.Forms.Button
    Friend WithEvents btnSelect As System.Windows.Forms.Button
    Friend WithEvents btnCancelClass As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboClasses As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents grpNotes As System.Windows.Forms.GroupBox
    Friend WithEvents grpCriteria As System.Windows.Forms.GroupBox
    Friend WithEvents grpClass As System.Windows.Forms.GroupBox
    Friend WithEvents pnlChooseClass As System.Windows.Forms.Panel
    Friend WithEvents btnAllPresent As System.Windows.Forms.Button

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As ComponentResourceManager = New ComponentResourceManager(GetType(frmAttendanceSimple2))
        Me.pnlChooseClass = New System.Windows.Forms.Panel()
        Me.btnSelect = New System.Windows.Forms.Button()
        Me.btnCancelClass = New System.Windows.Forms.Button()
        Me.grpClass = New System.Windows.Forms.GroupBox()
        Me.cboClasses = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.presentCol = New System.Windows.Forms.ColumnHeader()
        Me.tardyCol = New System.Windows.Forms.ColumnHeader()
        Me.fNameCol = New System.Windows.Forms.ColumnHeader()
        Me.lNameCol = New System.Windows.Forms.ColumnHeader()
        Me.userIdCol = New System.Windows.Forms.ColumnHeader()
        Me.lblStudents = New System.Windows.Forms.Label()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.txtNotes = New System.Windows.Forms.TextBox()
        Me.grpNotes = New System.Windows.Forms.GroupBox()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.pnlDeterminator = New System.Windows.Forms.Panel()
        Me.btnSaveDet = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.grpCriteria = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.radNone = New System.Windows.Forms.RadioButton()
        Me.radVisOrMon = New System.Windows.Forms.RadioButton()
        Me.radVisAndMon = New System.Windows.Forms.RadioButton()
        Me.radMonOnly = New System.Windows.Forms.RadioButton()
        Me.radVisOnly = New System.Windows.Forms.RadioButton()
        Me.lblDet = New System.Windows.Forms.Label()
        Me.lblDeterminer = New System.Windows.Forms.Label()
        Me.pnlAttendance = New System.Windows.Forms.Panel()
        Me.btnDeterminer = New System.Windows.Forms.Button()
        Me.btnAllPresent = New System.Windows.Forms.Button()
        Me.pnlChooseClass.SuspendLayout()
        Me.grpClass.SuspendLayout()
        Me.grpNotes.SuspendLayout()
        Me.pnlDeterminator.SuspendLayout()
        Me.grpCriteria.SuspendLayout()
        Me.pnlAttendance.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlChooseClass
        '
        resources.ApplyResources(Me.pnlChooseClass, "pnlChooseClass")
        Me.pnlChooseClass.Controls.Add(Me.btnSelect)
        Me.pnlChooseClass.Controls.Add(Me.btnCancelClass)
        Me.pnlChooseClass.Controls.Add(Me.grpClass)
        Me.pnlChooseClass.Name = "pnlChooseClass"
        '
        'btnSelect
        '
        resources.ApplyResources(Me.btnSelect, "btnSelect")
        Me.btnSelect.Name = "btnSelect"
        '
        'btnCancelClass
        '
        resources.ApplyResources(Me.btnCancelClass, "btnCancelClass")
        Me.btnCancelClass.Name = "btnCancelClass"
        '
        'grpClass
        '
        resources.ApplyResources(Me.grpClass, "grpClass")
        Me.grpClass.Controls.Add(Me.cboClasses)
        Me.grpClass.Controls.Add(Me.Label1)
        Me.grpClass.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpClass.Name = "grpClass"
        Me.grpClass.TabStop = False
        '
        'cboClasses
        '
        resources.ApplyResources(Me.cboClasses, "cboClasses")
        Me.cboClasses.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboClasses.Name = "cboClasses"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'presentCol
        '
        resources.ApplyResources(Me.presentCol, "presentCol")
        '
        'tardyCol
        '
        resources.ApplyResources(Me.tardyCol, "tardyCol")
        '
        'fNameCol
        '
        resources.ApplyResources(Me.fNameCol, "fNameCol")
        '
        'lNameCol
        '
        resources.ApplyResources(Me.lNameCol, "lNameCol")
        '
        'userIdCol
        '
        resources.ApplyResources(Me.userIdCol, "userIdCol")
        '
        'lblStudents
        '
        resources.ApplyResources(Me.lblStudents, "lblStudents")
        Me.lblStudents.Name = "lblStudents"
        '
        'btnRefresh
        '
        resources.ApplyResources(Me.btnRefresh, "btnRefresh")
        Me.btnRefresh.Name = "btnRefresh"
        '
        'btnSave
        '
        resources.ApplyResources(Me.btnSave, "btnSave")
        Me.btnSave.Name = "btnSave"
        '
        'txtNotes
        '
        resources.ApplyResources(Me.txtNotes, "txtNotes")
        Me.txtNotes.Name = "txtNotes"
        '
        'grpNotes
        '
        resources.ApplyResources(Me.grpNotes, "grpNotes")
        Me.grpNotes.Controls.Add(Me.txtNotes)
        Me.grpNotes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpNotes.Name = "grpNotes"
        Me.grpNotes.TabStop = False
        '
        'btnPrint
        '
        resources.ApplyResources(Me.btnPrint, "btnPrint")
        Me.btnPrint.Name = "btnPrint"
        '
        'btnClose
        '
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.Name = "btnClose"
        '
        'lblStatus
        '
        resources.ApplyResources(Me.lblStatus, "lblStatus")
        Me.lblStatus.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblStatus.Name = "lblStatus"
        '
        'pnlDeterminator
        '
        resources.ApplyResources(Me.pnlDeterminator, "pnlDeterminator")
        Me.pnlDeterminator.Controls.Add(Me.btnSaveDet)
        Me.pnlDeterminator.Controls.Add(Me.btnCancel)
        Me.pnlDeterminator.Controls.Add(Me.grpCriteria)
        Me.pnlDeterminator.Name = "pnlDeterminator"
        '
        'btnSaveDet
        '
        resources.ApplyResources(Me.btnSaveDet, "btnSaveDet")
        Me.btnSaveDet.Name = "btnSaveDet"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.Name = "btnCancel"
        '
        'grpCriteria
        '
        resources.ApplyResources(Me.grpCriteria, "grpCriteria")
        Me.grpCriteria.Controls.Add(Me.Label5)
        Me.grpCriteria.Controls.Add(Me.Label4)
        Me.grpCriteria.Controls.Add(Me.Label3)
        Me.grpCriteria.Controls.Add(Me.Label2)
        Me.grpCriteria.Controls.Add(Me.radNone)
        Me.grpCriteria.Controls.Add(Me.radVisOrMon)
        Me.grpCriteria.Controls.Add(Me.radVisAndMon)
        Me.grpCriteria.Controls.Add(Me.radMonOnly)
        Me.grpCriteria.Controls.Add(Me.radVisOnly)
        Me.grpCriteria.Controls.Add(Me.lblDet)
        Me.grpCriteria.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpCriteria.Name = "grpCriteria"
        Me.grpCriteria.TabStop = False
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'radNone
        '
        resources.ApplyResources(Me.radNone, "radNone")
        Me.radNone.Checked = True
        Me.radNone.Name = "radNone"
        Me.radNone.TabStop = True
        '
        'radVisOrMon
        '
        resources.ApplyResources(Me.radVisOrMon, "radVisOrMon")
        Me.radVisOrMon.Name = "radVisOrMon"
        '
        'radVisAndMon
        '
        resources.ApplyResources(Me.radVisAndMon, "radVisAndMon")
        Me.radVisAndMon.Name = "radVisAndMon"
        '
        'radMonOnly
        '
        resources.ApplyResources(Me.radMonOnly, "radMonOnly")
        Me.radMonOnly.Name = "radMonOnly"
        '
        'radVisOnly
        '
        resources.ApplyResources(Me.radVisOnly, "radVisOnly")
        Me.radVisOnly.Name = "radVisOnly"
        '
        'lblDet
        '
        resources.ApplyResources(Me.lblDet, "lblDet")
        Me.lblDet.Name = "lblDet"
        '
        'lblDeterminer
        '
        resources.ApplyResources(Me.lblDeterminer, "lblDeterminer")
        Me.lblDeterminer.Name = "lblDeterminer"
        '
        'pnlAttendance
        '
        resources.ApplyResources(Me.pnlAttendance, "pnlAttendance")
        Me.pnlAttendance.Controls.Add(Me.lblDeterminer)
        Me.pnlAttendance.Name = "pnlAttendance"
        '
        'btnDeterminer
        '
        resources.ApplyResources(Me.btnDeterminer, "btnDeterminer")
        Me.btnDeterminer.Name = "btnDeterminer"
        '
        'btnAllPresent
        '
        resources.ApplyResources(Me.btnAllPresent, "btnAllPresent")
        Me.btnAllPresent.Name = "btnAllPresent"
        '
        'frmAttendanceSimple2
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleDimensions = New System.Drawing.SizeF(5.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.btnDeterminer)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.grpNotes)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.lblStudents)
        Me.Controls.Add(Me.btnAllPresent)
        Me.Controls.Add(Me.pnlAttendance)
        Me.Controls.Add(Me.pnlDeterminator)
        Me.Controls.Add(Me.pnlChooseClass)
        Me.Name = "frmAttendanceSimple2"
        Me.ShowInTaskbar = False
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.pnlChooseClass.ResumeLayout(False)
        Me.grpClass.ResumeLayout(False)
        Me.grpNotes.ResumeLayout(False)
        Me.grpNotes.PerformLayout()
        Me.pnlDeterminator.ResumeLayout(False)
        Me.grpCriteria.ResumeLayout(False)
        Me.pnlAttendance.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
