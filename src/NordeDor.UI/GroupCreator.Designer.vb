<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GroupCreator
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GroupCreator))
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnUngroupAll = New System.Windows.Forms.Button()
        Me.btnDeleteGroup = New System.Windows.Forms.Button()
        Me.btnRemove = New System.Windows.Forms.Button()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnNewGroup = New System.Windows.Forms.Button()
        Me.gbUserList = New System.Windows.Forms.GroupBox()
        Me.clbParticipants = New System.Windows.Forms.ListView()
        Me.User = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.gbGroupTreeview = New System.Windows.Forms.GroupBox()
        Me.tvGroupings = New System.Windows.Forms.TreeView()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.gbUserList.SuspendLayout()
        Me.gbGroupTreeview.SuspendLayout()
        Me.SuspendLayout
        '
        'btnRefresh
        '
        resources.ApplyResources(Me.btnRefresh, "btnRefresh")
        Me.btnRefresh.Name = "btnRefresh"
        Me.ToolTip1.SetToolTip(Me.btnRefresh, resources.GetString("btnRefresh.ToolTip"))
        '
        'btnUngroupAll
        '
        resources.ApplyResources(Me.btnUngroupAll, "btnUngroupAll")
        Me.btnUngroupAll.Name = "btnUngroupAll"
        Me.ToolTip1.SetToolTip(Me.btnUngroupAll, resources.GetString("btnUngroupAll.ToolTip"))
        '
        'btnDeleteGroup
        '
        resources.ApplyResources(Me.btnDeleteGroup, "btnDeleteGroup")
        Me.btnDeleteGroup.Name = "btnDeleteGroup"
        Me.ToolTip1.SetToolTip(Me.btnDeleteGroup, resources.GetString("btnDeleteGroup.ToolTip"))
        '
        'btnRemove
        '
        resources.ApplyResources(Me.btnRemove, "btnRemove")
        Me.btnRemove.Name = "btnRemove"
        Me.ToolTip1.SetToolTip(Me.btnRemove, resources.GetString("btnRemove.ToolTip"))
        '
        'btnAdd
        '
        resources.ApplyResources(Me.btnAdd, "btnAdd")
        Me.btnAdd.Name = "btnAdd"
        Me.ToolTip1.SetToolTip(Me.btnAdd, resources.GetString("btnAdd.ToolTip"))
        '
        'btnNewGroup
        '
        resources.ApplyResources(Me.btnNewGroup, "btnNewGroup")
        Me.btnNewGroup.Name = "btnNewGroup"
        Me.ToolTip1.SetToolTip(Me.btnNewGroup, resources.GetString("btnNewGroup.ToolTip"))
        '
        'gbUserList
        '
        Me.gbUserList.Controls.Add(Me.clbParticipants)
        resources.ApplyResources(Me.gbUserList, "gbUserList")
        Me.gbUserList.Name = "gbUserList"
        Me.gbUserList.TabStop = false
        '
        'clbParticipants
        '
        Me.clbParticipants.AllowDrop = true
        resources.ApplyResources(Me.clbParticipants, "clbParticipants")
        Me.clbParticipants.CheckBoxes = true
        Me.clbParticipants.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.User})
        Me.clbParticipants.FullRowSelect = true
        Me.clbParticipants.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.clbParticipants.Name = "clbParticipants"
        Me.ToolTip1.SetToolTip(Me.clbParticipants, resources.GetString("clbParticipants.ToolTip"))
        Me.clbParticipants.UseCompatibleStateImageBehavior = false
        Me.clbParticipants.View = System.Windows.Forms.View.Details
        '
        'User
        '
        resources.ApplyResources(Me.User, "User")
        '
        'gbGroupTreeview
        '
        Me.gbGroupTreeview.Controls.Add(Me.tvGroupings)
        resources.ApplyResources(Me.gbGroupTreeview, "gbGroupTreeview")
        Me.gbGroupTreeview.Name = "gbGroupTreeview"
        Me.gbGroupTreeview.TabStop = false
        '
        'tvGroupings
        '
        Me.tvGroupings.AllowDrop = true
        resources.ApplyResources(Me.tvGroupings, "tvGroupings")
        Me.tvGroupings.Name = "tvGroupings"
        '
        'GroupCreator
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(5!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.btnUngroupAll)
        Me.Controls.Add(Me.btnDeleteGroup)
        Me.Controls.Add(Me.btnRemove)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.btnNewGroup)
        Me.Controls.Add(Me.gbUserList)
        Me.Controls.Add(Me.gbGroupTreeview)
        Me.Name = "GroupCreator"
        Me.gbUserList.ResumeLayout(false)
        Me.gbGroupTreeview.ResumeLayout(false)
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnUngroupAll As System.Windows.Forms.Button
    Friend WithEvents btnNewGroup As System.Windows.Forms.Button
    Friend WithEvents tvGroupings As System.Windows.Forms.TreeView
    Friend WithEvents clbParticipants As System.Windows.Forms.ListView
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents gbUserList As System.Windows.Forms.GroupBox
    Friend WithEvents gbGroupTreeview As System.Windows.Forms.GroupBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnDeleteGroup As System.Windows.Forms.Button
    Friend WithEvents User As System.Windows.Forms.ColumnHeader

End Class
