<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPlanDetailDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents gbPlanType As System.Windows.Forms.GroupBox
    Friend WithEvents rdoBlock As System.Windows.Forms.RadioButton
    Friend WithEvents rdoAllow As System.Windows.Forms.RadioButton
    Friend WithEvents label1 As System.Windows.Forms.Label
    Friend WithEvents txtPolicyName As System.Windows.Forms.TextBox
    Friend WithEvents gbExceptions As System.Windows.Forms.GroupBox
    Friend WithEvents label2 As System.Windows.Forms.Label
    Friend WithEvents label3 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnRemoveException As System.Windows.Forms.Button
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents lbException As System.Windows.Forms.ListBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPlanDetailDialog))
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.gbPlanType = New System.Windows.Forms.GroupBox()
        Me.rdoBlock = New System.Windows.Forms.RadioButton()
        Me.rdoAllow = New System.Windows.Forms.RadioButton()
        Me.label1 = New System.Windows.Forms.Label()
        Me.txtPolicyName = New System.Windows.Forms.TextBox()
        Me.gbExceptions = New System.Windows.Forms.GroupBox()
        Me.lblSearch = New System.Windows.Forms.Label()
        Me.CloudAppBrowser1 = New NordeDor.UI.CloudAppBrowser()
        Me.btnCloudSearch = New System.Windows.Forms.Button()
        Me.txtCloudSearch = New System.Windows.Forms.TextBox()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.StartMenuBrowser1 = New NordeDor.UI.StartMenuBrowser()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.lbException = New System.Windows.Forms.ListBox()
        Me.btnRemoveException = New System.Windows.Forms.Button()
        Me.label2 = New System.Windows.Forms.Label()
        Me.label3 = New System.Windows.Forms.Label()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.imgStatic = New System.Windows.Forms.ImageList(Me.components)
        Me.gbPlanType.SuspendLayout()
        Me.gbExceptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Name = "btnCancel"
        '
        'btnSave
        '
        resources.ApplyResources(Me.btnSave, "btnSave")
        Me.btnSave.Name = "btnSave"
        '
        'gbPlanType
        '
        resources.ApplyResources(Me.gbPlanType, "gbPlanType")
        Me.gbPlanType.Controls.Add(Me.rdoBlock)
        Me.gbPlanType.Controls.Add(Me.rdoAllow)
        Me.gbPlanType.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbPlanType.Name = "gbPlanType"
        Me.gbPlanType.TabStop = False
        '
        'rdoBlock
        '
        Me.rdoBlock.Checked = True
        resources.ApplyResources(Me.rdoBlock, "rdoBlock")
        Me.rdoBlock.Name = "rdoBlock"
        Me.rdoBlock.TabStop = True
        '
        'rdoAllow
        '
        resources.ApplyResources(Me.rdoAllow, "rdoAllow")
        Me.rdoAllow.Name = "rdoAllow"
        '
        'label1
        '
        resources.ApplyResources(Me.label1, "label1")
        Me.label1.Name = "label1"
        '
        'txtPolicyName
        '
        resources.ApplyResources(Me.txtPolicyName, "txtPolicyName")
        Me.txtPolicyName.Name = "txtPolicyName"
        '
        'gbExceptions
        '
        Me.gbExceptions.Controls.Add(Me.lblSearch)
        Me.gbExceptions.Controls.Add(Me.CloudAppBrowser1)
        Me.gbExceptions.Controls.Add(Me.btnCloudSearch)
        Me.gbExceptions.Controls.Add(Me.txtCloudSearch)
        Me.gbExceptions.Controls.Add(Me.btnRefresh)
        Me.gbExceptions.Controls.Add(Me.StartMenuBrowser1)
        Me.gbExceptions.Controls.Add(Me.btnAdd)
        Me.gbExceptions.Controls.Add(Me.lbException)
        Me.gbExceptions.Controls.Add(Me.btnRemoveException)
        Me.gbExceptions.Controls.Add(Me.label2)
        Me.gbExceptions.Controls.Add(Me.label3)
        Me.gbExceptions.Controls.Add(Me.btnBrowse)
        Me.gbExceptions.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.gbExceptions, "gbExceptions")
        Me.gbExceptions.Name = "gbExceptions"
        Me.gbExceptions.TabStop = False
        '
        'lblSearch
        '
        resources.ApplyResources(Me.lblSearch, "lblSearch")
        Me.lblSearch.Name = "lblSearch"
        '
        'CloudAppBrowser1
        '
        resources.ApplyResources(Me.CloudAppBrowser1, "CloudAppBrowser1")
        Me.CloudAppBrowser1.Name = "CloudAppBrowser1"
        '
        'btnCloudSearch
        '
        resources.ApplyResources(Me.btnCloudSearch, "btnCloudSearch")
        Me.btnCloudSearch.Name = "btnCloudSearch"
        Me.btnCloudSearch.UseVisualStyleBackColor = True
        '
        'txtCloudSearch
        '
        resources.ApplyResources(Me.txtCloudSearch, "txtCloudSearch")
        Me.txtCloudSearch.Name = "txtCloudSearch"
        '
        'btnRefresh
        '
        resources.ApplyResources(Me.btnRefresh, "btnRefresh")
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'StartMenuBrowser1
        '
        resources.ApplyResources(Me.StartMenuBrowser1, "StartMenuBrowser1")
        Me.StartMenuBrowser1.Name = "StartMenuBrowser1"
        Me.StartMenuBrowser1.ShowOnlyExecutablePrograms = False
        '
        'btnAdd
        '
        resources.ApplyResources(Me.btnAdd, "btnAdd")
        Me.btnAdd.Name = "btnAdd"
        '
        'lbException
        '
        Me.lbException.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        resources.ApplyResources(Me.lbException, "lbException")
        Me.lbException.Name = "lbException"
        Me.lbException.Sorted = True
        '
        'btnRemoveException
        '
        resources.ApplyResources(Me.btnRemoveException, "btnRemoveException")
        Me.btnRemoveException.Name = "btnRemoveException"
        '
        'label2
        '
        resources.ApplyResources(Me.label2, "label2")
        Me.label2.Name = "label2"
        '
        'label3
        '
        resources.ApplyResources(Me.label3, "label3")
        Me.label3.Name = "label3"
        '
        'btnBrowse
        '
        resources.ApplyResources(Me.btnBrowse, "btnBrowse")
        Me.btnBrowse.Name = "btnBrowse"
        '
        'ToolTip1
        '
        '
        'imgStatic
        '
        Me.imgStatic.ImageStream = CType(resources.GetObject("imgStatic.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgStatic.TransparentColor = System.Drawing.Color.Transparent
        Me.imgStatic.Images.SetKeyName(0, "App.ico")
        '
        'frmPlanDetailDialog
        '
        Me.AcceptButton = Me.btnCloudSearch
        resources.ApplyResources(Me, "$this")
        Me.CancelButton = Me.btnCancel
        Me.ControlBox = False
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.gbPlanType)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.txtPolicyName)
        Me.Controls.Add(Me.gbExceptions)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScaleDimensions = New System.Drawing.SizeF(5.0!, 13.0!)
        Me.Name = "frmPlanDetailDialog"
        Me.ShowInTaskbar = False
        Me.gbPlanType.ResumeLayout(False)
        Me.gbExceptions.ResumeLayout(False)
        Me.gbExceptions.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCloudSearch As System.Windows.Forms.Button
    Friend WithEvents txtCloudSearch As System.Windows.Forms.TextBox
    Friend WithEvents CloudAppBrowser1 As NordeDor.UI.CloudAppBrowser
    Friend WithEvents imgStatic As System.Windows.Forms.ImageList
    Friend WithEvents lblSearch As System.Windows.Forms.Label
    Friend WithEvents StartMenuBrowser1 As NordeDor.UI.StartMenuBrowser

End Class
