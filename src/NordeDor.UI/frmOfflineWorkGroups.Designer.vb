<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOfflineWorkGroups
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOfflineWorkGroups))
        Me.gbOfflineWorkGroups = New System.Windows.Forms.GroupBox()
        Me.lblNumRandWorkGroups = New System.Windows.Forms.Label()
        Me.btnRand = New System.Windows.Forms.Button()
        Me.lblNumRandGroups = New System.Windows.Forms.Label()
        Me.numRandGroups = New System.Windows.Forms.NumericUpDown()
        Me.lblClass = New System.Windows.Forms.Label()
        Me.cbClass = New System.Windows.Forms.ComboBox()
        Me.GroupCreator1 = New NordeDor.UI.GroupCreator()
        Me.lblNumUsers = New System.Windows.Forms.Label()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.gbOfflineWorkGroups.SuspendLayout()
        CType(Me.numRandGroups, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gbOfflineWorkGroups
        '
        resources.ApplyResources(Me.gbOfflineWorkGroups, "gbOfflineWorkGroups")
        Me.gbOfflineWorkGroups.Controls.Add(Me.lblNumRandWorkGroups)
        Me.gbOfflineWorkGroups.Controls.Add(Me.btnRand)
        Me.gbOfflineWorkGroups.Controls.Add(Me.lblNumRandGroups)
        Me.gbOfflineWorkGroups.Controls.Add(Me.numRandGroups)
        Me.gbOfflineWorkGroups.Controls.Add(Me.lblClass)
        Me.gbOfflineWorkGroups.Controls.Add(Me.cbClass)
        Me.gbOfflineWorkGroups.Controls.Add(Me.GroupCreator1)
        Me.gbOfflineWorkGroups.Name = "gbOfflineWorkGroups"
        Me.gbOfflineWorkGroups.TabStop = False
        '
        'lblNumRandWorkGroups
        '
        resources.ApplyResources(Me.lblNumRandWorkGroups, "lblNumRandWorkGroups")
        Me.lblNumRandWorkGroups.Name = "lblNumRandWorkGroups"
        '
        'btnRand
        '
        resources.ApplyResources(Me.btnRand, "btnRand")
        Me.btnRand.Name = "btnRand"
        Me.btnRand.UseVisualStyleBackColor = True
        '
        'lblNumRandGroups
        '
        resources.ApplyResources(Me.lblNumRandGroups, "lblNumRandGroups")
        Me.lblNumRandGroups.Name = "lblNumRandGroups"
        '
        'numRandGroups
        '
        resources.ApplyResources(Me.numRandGroups, "numRandGroups")
        Me.numRandGroups.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numRandGroups.Name = "numRandGroups"
        Me.numRandGroups.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'lblClass
        '
        resources.ApplyResources(Me.lblClass, "lblClass")
        Me.lblClass.Name = "lblClass"
        '
        'cbClass
        '
        resources.ApplyResources(Me.cbClass, "cbClass")
        Me.cbClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbClass.FormattingEnabled = True
        Me.cbClass.Name = "cbClass"
        '
        'GroupCreator1
        '
        resources.ApplyResources(Me.GroupCreator1, "GroupCreator1")
        Me.GroupCreator1.Name = "GroupCreator1"
        Me.GroupCreator1.UseNames = False
        Me.GroupCreator1.UserDictionary = CType(resources.GetObject("GroupCreator1.UserDictionary"), System.Collections.Generic.Dictionary(Of String, String))
        '
        'lblNumUsers
        '
        resources.ApplyResources(Me.lblNumUsers, "lblNumUsers")
        Me.lblNumUsers.Name = "lblNumUsers"
        '
        'btnSave
        '
        resources.ApplyResources(Me.btnSave, "btnSave")
        Me.btnSave.Name = "btnSave"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmOfflineWorkGroups
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleDimensions = New System.Drawing.SizeF(5.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lblNumUsers)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.gbOfflineWorkGroups)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOfflineWorkGroups"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.gbOfflineWorkGroups.ResumeLayout(False)
        Me.gbOfflineWorkGroups.PerformLayout()
        CType(Me.numRandGroups, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gbOfflineWorkGroups As System.Windows.Forms.GroupBox
    Friend WithEvents GroupCreator1 As NordeDor.UI.GroupCreator
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblClass As System.Windows.Forms.Label
    Friend WithEvents cbClass As System.Windows.Forms.ComboBox
    Friend WithEvents lblNumUsers As System.Windows.Forms.Label
    Friend WithEvents btnRand As System.Windows.Forms.Button
    Friend WithEvents numRandGroups As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblNumRandGroups As System.Windows.Forms.Label
    Friend WithEvents lblNumRandWorkGroups As System.Windows.Forms.Label
End Class
