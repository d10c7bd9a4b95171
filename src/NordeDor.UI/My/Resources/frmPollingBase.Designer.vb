Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Class frmPollingBase
        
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
        Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("NordeDor.UI.frmPollingBase", GetType(frmPollingBase).Assembly)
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
        Public Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property
        
        Public Shared ReadOnly Property Answer_Text() As String
            Get
                Return ResourceManager.GetString("Answer.Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Answer_Width() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("Answer.Width", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnBack_AutoSize() As Boolean
            Get
                Dim obj As Object = ResourceManager.GetObject("btnBack.AutoSize", resourceCulture)
                Return CType(obj,Boolean)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnBack_Font() As System.Drawing.Font
            Get
                Dim obj As Object = ResourceManager.GetObject("btnBack.Font", resourceCulture)
                Return CType(obj,System.Drawing.Font)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnBack_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("btnBack.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnBack_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("btnBack.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnBack_TabIndex() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("btnBack.TabIndex", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnBack_Text() As String
            Get
                Return ResourceManager.GetString("btnBack.Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnBarGraph_BackgroundImageLayout() As System.Windows.Forms.ImageLayout
            Get
                Dim obj As Object = ResourceManager.GetObject("btnBarGraph.BackgroundImageLayout", resourceCulture)
                Return CType(obj,System.Windows.Forms.ImageLayout)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnBarGraph_Font() As System.Drawing.Font
            Get
                Dim obj As Object = ResourceManager.GetObject("btnBarGraph.Font", resourceCulture)
                Return CType(obj,System.Drawing.Font)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnBarGraph_Image() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnBarGraph.Image", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnBarGraph_ImageAlign() As System.Drawing.ContentAlignment
            Get
                Dim obj As Object = ResourceManager.GetObject("btnBarGraph.ImageAlign", resourceCulture)
                Return CType(obj,System.Drawing.ContentAlignment)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnBarGraph_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("btnBarGraph.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnBarGraph_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("btnBarGraph.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnBarGraph_TabIndex() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("btnBarGraph.TabIndex", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnBarGraph_Text() As String
            Get
                Return ResourceManager.GetString("btnBarGraph.Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnBarGraph_TextAlign() As System.Drawing.ContentAlignment
            Get
                Dim obj As Object = ResourceManager.GetObject("btnBarGraph.TextAlign", resourceCulture)
                Return CType(obj,System.Drawing.ContentAlignment)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnCapture_AutoSize() As Boolean
            Get
                Dim obj As Object = ResourceManager.GetObject("btnCapture.AutoSize", resourceCulture)
                Return CType(obj,Boolean)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnCapture_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("btnCapture.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnCapture_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("btnCapture.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnCapture_TabIndex() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("btnCapture.TabIndex", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnCapture_Text() As String
            Get
                Return ResourceManager.GetString("btnCapture.Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnClose_AutoSize() As Boolean
            Get
                Dim obj As Object = ResourceManager.GetObject("btnClose.AutoSize", resourceCulture)
                Return CType(obj,Boolean)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnClose_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("btnClose.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnClose_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("btnClose.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnClose_TabIndex() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("btnClose.TabIndex", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnClose_Text() As String
            Get
                Return ResourceManager.GetString("btnClose.Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnIndividual_BackgroundImageLayout() As System.Windows.Forms.ImageLayout
            Get
                Dim obj As Object = ResourceManager.GetObject("btnIndividual.BackgroundImageLayout", resourceCulture)
                Return CType(obj,System.Windows.Forms.ImageLayout)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnIndividual_Image() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnIndividual.Image", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnIndividual_ImageAlign() As System.Drawing.ContentAlignment
            Get
                Dim obj As Object = ResourceManager.GetObject("btnIndividual.ImageAlign", resourceCulture)
                Return CType(obj,System.Drawing.ContentAlignment)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnIndividual_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("btnIndividual.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnIndividual_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("btnIndividual.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnIndividual_TabIndex() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("btnIndividual.TabIndex", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnIndividual_Text() As String
            Get
                Return ResourceManager.GetString("btnIndividual.Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnIndividual_TextAlign() As System.Drawing.ContentAlignment
            Get
                Dim obj As Object = ResourceManager.GetObject("btnIndividual.TextAlign", resourceCulture)
                Return CType(obj,System.Drawing.ContentAlignment)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnNext_AutoSize() As Boolean
            Get
                Dim obj As Object = ResourceManager.GetObject("btnNext.AutoSize", resourceCulture)
                Return CType(obj,Boolean)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnNext_Enabled() As Boolean
            Get
                Dim obj As Object = ResourceManager.GetObject("btnNext.Enabled", resourceCulture)
                Return CType(obj,Boolean)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnNext_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("btnNext.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnNext_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("btnNext.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnNext_TabIndex() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("btnNext.TabIndex", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnNext_Text() As String
            Get
                Return ResourceManager.GetString("btnNext.Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnPieGraph_BackgroundImageLayout() As System.Windows.Forms.ImageLayout
            Get
                Dim obj As Object = ResourceManager.GetObject("btnPieGraph.BackgroundImageLayout", resourceCulture)
                Return CType(obj,System.Windows.Forms.ImageLayout)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnPieGraph_Image() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnPieGraph.Image", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnPieGraph_ImageAlign() As System.Drawing.ContentAlignment
            Get
                Dim obj As Object = ResourceManager.GetObject("btnPieGraph.ImageAlign", resourceCulture)
                Return CType(obj,System.Drawing.ContentAlignment)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnPieGraph_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("btnPieGraph.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnPieGraph_Margin() As System.Windows.Forms.Padding
            Get
                Dim obj As Object = ResourceManager.GetObject("btnPieGraph.Margin", resourceCulture)
                Return CType(obj,System.Windows.Forms.Padding)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnPieGraph_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("btnPieGraph.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnPieGraph_TabIndex() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("btnPieGraph.TabIndex", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnPieGraph_Text() As String
            Get
                Return ResourceManager.GetString("btnPieGraph.Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnPieGraph_TextAlign() As System.Drawing.ContentAlignment
            Get
                Dim obj As Object = ResourceManager.GetObject("btnPieGraph.TextAlign", resourceCulture)
                Return CType(obj,System.Drawing.ContentAlignment)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnRefresh_AutoSize() As Boolean
            Get
                Dim obj As Object = ResourceManager.GetObject("btnRefresh.AutoSize", resourceCulture)
                Return CType(obj,Boolean)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnRefresh_Font() As System.Drawing.Font
            Get
                Dim obj As Object = ResourceManager.GetObject("btnRefresh.Font", resourceCulture)
                Return CType(obj,System.Drawing.Font)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnRefresh_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("btnRefresh.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnRefresh_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("btnRefresh.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnRefresh_TabIndex() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("btnRefresh.TabIndex", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnRefresh_Text() As String
            Get
                Return ResourceManager.GetString("btnRefresh.Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnStartOver_AutoSize() As Boolean
            Get
                Dim obj As Object = ResourceManager.GetObject("btnStartOver.AutoSize", resourceCulture)
                Return CType(obj,Boolean)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnStartOver_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("btnStartOver.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnStartOver_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("btnStartOver.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnStartOver_TabIndex() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("btnStartOver.TabIndex", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnStartOver_Text() As String
            Get
                Return ResourceManager.GetString("btnStartOver.Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnTable_BackgroundImageLayout() As System.Windows.Forms.ImageLayout
            Get
                Dim obj As Object = ResourceManager.GetObject("btnTable.BackgroundImageLayout", resourceCulture)
                Return CType(obj,System.Windows.Forms.ImageLayout)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnTable_Image() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnTable.Image", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnTable_ImageAlign() As System.Drawing.ContentAlignment
            Get
                Dim obj As Object = ResourceManager.GetObject("btnTable.ImageAlign", resourceCulture)
                Return CType(obj,System.Drawing.ContentAlignment)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnTable_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("btnTable.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnTable_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("btnTable.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnTable_TabIndex() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("btnTable.TabIndex", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnTable_Text() As String
            Get
                Return ResourceManager.GetString("btnTable.Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property btnTable_TextAlign() As System.Drawing.ContentAlignment
            Get
                Dim obj As Object = ResourceManager.GetObject("btnTable.TextAlign", resourceCulture)
                Return CType(obj,System.Drawing.ContentAlignment)
            End Get
        End Property
        
        Public Shared ReadOnly Property cbxAnonymous_AutoSize() As Boolean
            Get
                Dim obj As Object = ResourceManager.GetObject("cbxAnonymous.AutoSize", resourceCulture)
                Return CType(obj,Boolean)
            End Get
        End Property
        
        Public Shared ReadOnly Property cbxAnonymous_Font() As System.Drawing.Font
            Get
                Dim obj As Object = ResourceManager.GetObject("cbxAnonymous.Font", resourceCulture)
                Return CType(obj,System.Drawing.Font)
            End Get
        End Property
        
        Public Shared ReadOnly Property cbxAnonymous_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("cbxAnonymous.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property
        
        Public Shared ReadOnly Property cbxAnonymous_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("cbxAnonymous.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property
        
        Public Shared ReadOnly Property cbxAnonymous_TabIndex() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("cbxAnonymous.TabIndex", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property cbxAnonymous_Text() As String
            Get
                Return ResourceManager.GetString("cbxAnonymous.Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property cbxDontKnow_AutoSize() As Boolean
            Get
                Dim obj As Object = ResourceManager.GetObject("cbxDontKnow.AutoSize", resourceCulture)
                Return CType(obj,Boolean)
            End Get
        End Property
        
        Public Shared ReadOnly Property cbxDontKnow_Font() As System.Drawing.Font
            Get
                Dim obj As Object = ResourceManager.GetObject("cbxDontKnow.Font", resourceCulture)
                Return CType(obj,System.Drawing.Font)
            End Get
        End Property
        
        Public Shared ReadOnly Property cbxDontKnow_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("cbxDontKnow.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property
        
        Public Shared ReadOnly Property cbxDontKnow_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("cbxDontKnow.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property
        
        Public Shared ReadOnly Property cbxDontKnow_TabIndex() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("cbxDontKnow.TabIndex", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property cbxDontKnow_Text() As String
            Get
                Return ResourceManager.GetString("cbxDontKnow.Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property cbxMultChoice_AutoSize() As Boolean
            Get
                Dim obj As Object = ResourceManager.GetObject("cbxMultChoice.AutoSize", resourceCulture)
                Return CType(obj,Boolean)
            End Get
        End Property
        
        Public Shared ReadOnly Property cbxMultChoice_Font() As System.Drawing.Font
            Get
                Dim obj As Object = ResourceManager.GetObject("cbxMultChoice.Font", resourceCulture)
                Return CType(obj,System.Drawing.Font)
            End Get
        End Property
        
        Public Shared ReadOnly Property cbxMultChoice_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("cbxMultChoice.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property
        
        Public Shared ReadOnly Property cbxMultChoice_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("cbxMultChoice.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property
        
        Public Shared ReadOnly Property cbxMultChoice_TabIndex() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("cbxMultChoice.TabIndex", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property cbxMultChoice_Text() As String
            Get
                Return ResourceManager.GetString("cbxMultChoice.Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property cbxTrueFalse_AutoSize() As Boolean
            Get
                Dim obj As Object = ResourceManager.GetObject("cbxTrueFalse.AutoSize", resourceCulture)
                Return CType(obj,Boolean)
            End Get
        End Property
        
        Public Shared ReadOnly Property cbxTrueFalse_Font() As System.Drawing.Font
            Get
                Dim obj As Object = ResourceManager.GetObject("cbxTrueFalse.Font", resourceCulture)
                Return CType(obj,System.Drawing.Font)
            End Get
        End Property
        
        Public Shared ReadOnly Property cbxTrueFalse_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("cbxTrueFalse.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property
        
        Public Shared ReadOnly Property cbxTrueFalse_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("cbxTrueFalse.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property
        
        Public Shared ReadOnly Property cbxTrueFalse_TabIndex() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("cbxTrueFalse.TabIndex", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property cbxTrueFalse_Text() As String
            Get
                Return ResourceManager.GetString("cbxTrueFalse.Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property cbxYesNo_AutoSize() As Boolean
            Get
                Dim obj As Object = ResourceManager.GetObject("cbxYesNo.AutoSize", resourceCulture)
                Return CType(obj,Boolean)
            End Get
        End Property
        
        Public Shared ReadOnly Property cbxYesNo_Font() As System.Drawing.Font
            Get
                Dim obj As Object = ResourceManager.GetObject("cbxYesNo.Font", resourceCulture)
                Return CType(obj,System.Drawing.Font)
            End Get
        End Property
        
        Public Shared ReadOnly Property cbxYesNo_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("cbxYesNo.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property
        
        Public Shared ReadOnly Property cbxYesNo_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("cbxYesNo.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property
        
        Public Shared ReadOnly Property cbxYesNo_TabIndex() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("cbxYesNo.TabIndex", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property cbxYesNo_Text() As String
            Get
                Return ResourceManager.GetString("cbxYesNo.Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property cmbMultAnswers_Font() As System.Drawing.Font
            Get
                Dim obj As Object = ResourceManager.GetObject("cmbMultAnswers.Font", resourceCulture)
                Return CType(obj,System.Drawing.Font)
            End Get
        End Property
        
        Public Shared ReadOnly Property cmbMultAnswers_Items() As String
            Get
                Return ResourceManager.GetString("cmbMultAnswers.Items", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property cmbMultAnswers_Items1() As String
            Get
                Return ResourceManager.GetString("cmbMultAnswers.Items1", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property cmbMultAnswers_Items2() As String
            Get
                Return ResourceManager.GetString("cmbMultAnswers.Items2", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property cmbMultAnswers_Items3() As String
            Get
                Return ResourceManager.GetString("cmbMultAnswers.Items3", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property cmbMultAnswers_Items4() As String
            Get
                Return ResourceManager.GetString("cmbMultAnswers.Items4", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property cmbMultAnswers_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("cmbMultAnswers.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property
        
        Public Shared ReadOnly Property cmbMultAnswers_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("cmbMultAnswers.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property
        
        Public Shared ReadOnly Property cmbMultAnswers_TabIndex() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("cmbMultAnswers.TabIndex", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property ColumnHeader1_Text() As String
            Get
                Return ResourceManager.GetString("ColumnHeader1.Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ColumnHeader1_Width() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("ColumnHeader1.Width", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property ColumnHeader2_Text() As String
            Get
                Return ResourceManager.GetString("ColumnHeader2.Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ColumnHeader2_Width() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("ColumnHeader2.Width", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property ColumnHeader3_Text() As String
            Get
                Return ResourceManager.GetString("ColumnHeader3.Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ColumnHeader3_Width() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("ColumnHeader3.Width", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property Count_Text() As String
            Get
                Return ResourceManager.GetString("Count.Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Count_Width() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("Count.Width", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property gbActionButtons_Anchor() As System.Windows.Forms.AnchorStyles
            Get
                Dim obj As Object = ResourceManager.GetObject("gbActionButtons.Anchor", resourceCulture)
                Return CType(obj,System.Windows.Forms.AnchorStyles)
            End Get
        End Property
        
        Public Shared ReadOnly Property gbActionButtons_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("gbActionButtons.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property
        
        Public Shared ReadOnly Property gbActionButtons_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("gbActionButtons.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property
        
        Public Shared ReadOnly Property gbActionButtons_TabIndex() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("gbActionButtons.TabIndex", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property gbPollType_Anchor() As System.Windows.Forms.AnchorStyles
            Get
                Dim obj As Object = ResourceManager.GetObject("gbPollType.Anchor", resourceCulture)
                Return CType(obj,System.Windows.Forms.AnchorStyles)
            End Get
        End Property
        
        Public Shared ReadOnly Property gbPollType_Font() As System.Drawing.Font
            Get
                Dim obj As Object = ResourceManager.GetObject("gbPollType.Font", resourceCulture)
                Return CType(obj,System.Drawing.Font)
            End Get
        End Property
        
        Public Shared ReadOnly Property gbPollType_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("gbPollType.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property
        
        Public Shared ReadOnly Property gbPollType_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("gbPollType.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property
        
        Public Shared ReadOnly Property gbPollType_TabIndex() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("gbPollType.TabIndex", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property gbResults_Anchor() As System.Windows.Forms.AnchorStyles
            Get
                Dim obj As Object = ResourceManager.GetObject("gbResults.Anchor", resourceCulture)
                Return CType(obj,System.Windows.Forms.AnchorStyles)
            End Get
        End Property
        
        Public Shared ReadOnly Property gbResults_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("gbResults.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property
        
        Public Shared ReadOnly Property gbResults_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("gbResults.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property
        
        Public Shared ReadOnly Property gbResults_TabIndex() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("gbResults.TabIndex", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property gbWaiting_Anchor() As System.Windows.Forms.AnchorStyles
            Get
                Dim obj As Object = ResourceManager.GetObject("gbWaiting.Anchor", resourceCulture)
                Return CType(obj,System.Windows.Forms.AnchorStyles)
            End Get
        End Property
        
        Public Shared ReadOnly Property gbWaiting_Font() As System.Drawing.Font
            Get
                Dim obj As Object = ResourceManager.GetObject("gbWaiting.Font", resourceCulture)
                Return CType(obj,System.Drawing.Font)
            End Get
        End Property
        
        Public Shared ReadOnly Property gbWaiting_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("gbWaiting.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property
        
        Public Shared ReadOnly Property gbWaiting_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("gbWaiting.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property
        
        Public Shared ReadOnly Property gbWaiting_TabIndex() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("gbWaiting.TabIndex", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property lblAnswerType_AutoSize() As Boolean
            Get
                Dim obj As Object = ResourceManager.GetObject("lblAnswerType.AutoSize", resourceCulture)
                Return CType(obj,Boolean)
            End Get
        End Property
        
        Public Shared ReadOnly Property lblAnswerType_Font() As System.Drawing.Font
            Get
                Dim obj As Object = ResourceManager.GetObject("lblAnswerType.Font", resourceCulture)
                Return CType(obj,System.Drawing.Font)
            End Get
        End Property
        
        Public Shared ReadOnly Property lblAnswerType_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("lblAnswerType.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property
        
        Public Shared ReadOnly Property lblAnswerType_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("lblAnswerType.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property
        
        Public Shared ReadOnly Property lblAnswerType_TabIndex() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("lblAnswerType.TabIndex", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property lblAnswerType_Text() As String
            Get
                Return ResourceManager.GetString("lblAnswerType.Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property lblReceivedAnswers_Font() As System.Drawing.Font
            Get
                Dim obj As Object = ResourceManager.GetObject("lblReceivedAnswers.Font", resourceCulture)
                Return CType(obj,System.Drawing.Font)
            End Get
        End Property
        
        Public Shared ReadOnly Property lblReceivedAnswers_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("lblReceivedAnswers.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property
        
        Public Shared ReadOnly Property lblReceivedAnswers_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("lblReceivedAnswers.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property
        
        Public Shared ReadOnly Property lblReceivedAnswers_TabIndex() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("lblReceivedAnswers.TabIndex", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property lblReceivedAnswers_Text() As String
            Get
                Return ResourceManager.GetString("lblReceivedAnswers.Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property lblReceivedAnswers_TextAlign() As System.Drawing.ContentAlignment
            Get
                Dim obj As Object = ResourceManager.GetObject("lblReceivedAnswers.TextAlign", resourceCulture)
                Return CType(obj,System.Drawing.ContentAlignment)
            End Get
        End Property
        
        Public Shared ReadOnly Property lblRefreshing_AutoSize() As Boolean
            Get
                Dim obj As Object = ResourceManager.GetObject("lblRefreshing.AutoSize", resourceCulture)
                Return CType(obj,Boolean)
            End Get
        End Property
        
        Public Shared ReadOnly Property lblRefreshing_Font() As System.Drawing.Font
            Get
                Dim obj As Object = ResourceManager.GetObject("lblRefreshing.Font", resourceCulture)
                Return CType(obj,System.Drawing.Font)
            End Get
        End Property
        
        Public Shared ReadOnly Property lblRefreshing_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("lblRefreshing.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property
        
        Public Shared ReadOnly Property lblRefreshing_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("lblRefreshing.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property
        
        Public Shared ReadOnly Property lblRefreshing_TabIndex() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("lblRefreshing.TabIndex", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property lblRefreshing_Text() As String
            Get
                Return ResourceManager.GetString("lblRefreshing.Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property lblRefreshing_Visible() As Boolean
            Get
                Dim obj As Object = ResourceManager.GetObject("lblRefreshing.Visible", resourceCulture)
                Return CType(obj,Boolean)
            End Get
        End Property
        
        Public Shared ReadOnly Property lblSaveLocation_AutoSize() As Boolean
            Get
                Dim obj As Object = ResourceManager.GetObject("lblSaveLocation.AutoSize", resourceCulture)
                Return CType(obj,Boolean)
            End Get
        End Property
        
        Public Shared ReadOnly Property lblSaveLocation_Font() As System.Drawing.Font
            Get
                Dim obj As Object = ResourceManager.GetObject("lblSaveLocation.Font", resourceCulture)
                Return CType(obj,System.Drawing.Font)
            End Get
        End Property
        
        Public Shared ReadOnly Property lblSaveLocation_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("lblSaveLocation.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property
        
        Public Shared ReadOnly Property lblSaveLocation_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("lblSaveLocation.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property
        
        Public Shared ReadOnly Property lblSaveLocation_TabIndex() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("lblSaveLocation.TabIndex", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property lblSaveResults_AutoSize() As Boolean
            Get
                Dim obj As Object = ResourceManager.GetObject("lblSaveResults.AutoSize", resourceCulture)
                Return CType(obj,Boolean)
            End Get
        End Property
        
        Public Shared ReadOnly Property lblSaveResults_Font() As System.Drawing.Font
            Get
                Dim obj As Object = ResourceManager.GetObject("lblSaveResults.Font", resourceCulture)
                Return CType(obj,System.Drawing.Font)
            End Get
        End Property
        
        Public Shared ReadOnly Property lblSaveResults_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("lblSaveResults.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property
        
        Public Shared ReadOnly Property lblSaveResults_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("lblSaveResults.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property
        
        Public Shared ReadOnly Property lblSaveResults_TabIndex() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("lblSaveResults.TabIndex", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property lblSaveResults_Text() As String
            Get
                Return ResourceManager.GetString("lblSaveResults.Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property lblSaveResults_Visible() As Boolean
            Get
                Dim obj As Object = ResourceManager.GetObject("lblSaveResults.Visible", resourceCulture)
                Return CType(obj,Boolean)
            End Get
        End Property
        
        Public Shared ReadOnly Property lblValidA_Font() As System.Drawing.Font
            Get
                Dim obj As Object = ResourceManager.GetObject("lblValidA.Font", resourceCulture)
                Return CType(obj,System.Drawing.Font)
            End Get
        End Property
        
        Public Shared ReadOnly Property lblValidA_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("lblValidA.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property
        
        Public Shared ReadOnly Property lblValidA_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("lblValidA.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property
        
        Public Shared ReadOnly Property lblValidA_TabIndex() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("lblValidA.TabIndex", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property lblValidA_Text() As String
            Get
                Return ResourceManager.GetString("lblValidA.Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property lblValidA_TextAlign() As System.Drawing.ContentAlignment
            Get
                Dim obj As Object = ResourceManager.GetObject("lblValidA.TextAlign", resourceCulture)
                Return CType(obj,System.Drawing.ContentAlignment)
            End Get
        End Property
        
        Public Shared ReadOnly Property lnkPollSave_AutoSize() As Boolean
            Get
                Dim obj As Object = ResourceManager.GetObject("lnkPollSave.AutoSize", resourceCulture)
                Return CType(obj,Boolean)
            End Get
        End Property
        
        Public Shared ReadOnly Property lnkPollSave_Font() As System.Drawing.Font
            Get
                Dim obj As Object = ResourceManager.GetObject("lnkPollSave.Font", resourceCulture)
                Return CType(obj,System.Drawing.Font)
            End Get
        End Property
        
        Public Shared ReadOnly Property lnkPollSave_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("lnkPollSave.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property
        
        Public Shared ReadOnly Property lnkPollSave_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("lnkPollSave.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property
        
        Public Shared ReadOnly Property lnkPollSave_TabIndex() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("lnkPollSave.TabIndex", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property lvAnswers_Alignment() As System.Windows.Forms.ListViewAlignment
            Get
                Dim obj As Object = ResourceManager.GetObject("lvAnswers.Alignment", resourceCulture)
                Return CType(obj,System.Windows.Forms.ListViewAlignment)
            End Get
        End Property
        
        Public Shared ReadOnly Property lvAnswers_Dock() As System.Windows.Forms.DockStyle
            Get
                Dim obj As Object = ResourceManager.GetObject("lvAnswers.Dock", resourceCulture)
                Return CType(obj,System.Windows.Forms.DockStyle)
            End Get
        End Property
        
        Public Shared ReadOnly Property lvAnswers_Font() As System.Drawing.Font
            Get
                Dim obj As Object = ResourceManager.GetObject("lvAnswers.Font", resourceCulture)
                Return CType(obj,System.Drawing.Font)
            End Get
        End Property
        
        Public Shared ReadOnly Property lvAnswers_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("lvAnswers.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property
        
        Public Shared ReadOnly Property lvAnswers_RightToLeftLayout() As Boolean
            Get
                Dim obj As Object = ResourceManager.GetObject("lvAnswers.RightToLeftLayout", resourceCulture)
                Return CType(obj,Boolean)
            End Get
        End Property
        
        Public Shared ReadOnly Property lvAnswers_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("lvAnswers.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property
        
        Public Shared ReadOnly Property lvAnswers_TabIndex() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("lvAnswers.TabIndex", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property lvIndividual_Alignment() As System.Windows.Forms.ListViewAlignment
            Get
                Dim obj As Object = ResourceManager.GetObject("lvIndividual.Alignment", resourceCulture)
                Return CType(obj,System.Windows.Forms.ListViewAlignment)
            End Get
        End Property
        
        Public Shared ReadOnly Property lvIndividual_Dock() As System.Windows.Forms.DockStyle
            Get
                Dim obj As Object = ResourceManager.GetObject("lvIndividual.Dock", resourceCulture)
                Return CType(obj,System.Windows.Forms.DockStyle)
            End Get
        End Property
        
        Public Shared ReadOnly Property lvIndividual_Font() As System.Drawing.Font
            Get
                Dim obj As Object = ResourceManager.GetObject("lvIndividual.Font", resourceCulture)
                Return CType(obj,System.Drawing.Font)
            End Get
        End Property
        
        Public Shared ReadOnly Property lvIndividual_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("lvIndividual.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property
        
        Public Shared ReadOnly Property lvIndividual_RightToLeftLayout() As Boolean
            Get
                Dim obj As Object = ResourceManager.GetObject("lvIndividual.RightToLeftLayout", resourceCulture)
                Return CType(obj,Boolean)
            End Get
        End Property
        
        Public Shared ReadOnly Property lvIndividual_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("lvIndividual.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property
        
        Public Shared ReadOnly Property lvIndividual_TabIndex() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("lvIndividual.TabIndex", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property Percentage_Text() As String
            Get
                Return ResourceManager.GetString("Percentage.Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Percentage_Width() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("Percentage.Width", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property picGraphPic_Dock() As System.Windows.Forms.DockStyle
            Get
                Dim obj As Object = ResourceManager.GetObject("picGraphPic.Dock", resourceCulture)
                Return CType(obj,System.Windows.Forms.DockStyle)
            End Get
        End Property
        
        Public Shared ReadOnly Property picGraphPic_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("picGraphPic.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property
        
        Public Shared ReadOnly Property picGraphPic_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("picGraphPic.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property
        
        Public Shared ReadOnly Property picGraphPic_TabIndex() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("picGraphPic.TabIndex", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property pnlExStepInfo_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("pnlExStepInfo.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property
        
        Public Shared ReadOnly Property pnlExStepInfo_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("pnlExStepInfo.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property
        
        Public Shared ReadOnly Property pnlExStepInfo_TabIndex() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("pnlExStepInfo.TabIndex", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property pnlExStepInfo_Text() As String
            Get
                Return ResourceManager.GetString("pnlExStepInfo.Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property pnlResults_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("pnlResults.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property
        
        Public Shared ReadOnly Property pnlResults_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("pnlResults.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property
        
        Public Shared ReadOnly Property pnlResults_TabIndex() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("pnlResults.TabIndex", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property PollCreator1_AutoSize() As Boolean
            Get
                Dim obj As Object = ResourceManager.GetObject("PollCreator1.AutoSize", resourceCulture)
                Return CType(obj,Boolean)
            End Get
        End Property
        
        Public Shared ReadOnly Property PollCreator1_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("PollCreator1.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property
        
        Public Shared ReadOnly Property PollCreator1_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("PollCreator1.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property
        
        Public Shared ReadOnly Property PollCreator1_TabIndex() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("PollCreator1.TabIndex", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property roTxtCustomAnswers_Font() As System.Drawing.Font
            Get
                Dim obj As Object = ResourceManager.GetObject("roTxtCustomAnswers.Font", resourceCulture)
                Return CType(obj,System.Drawing.Font)
            End Get
        End Property
        
        Public Shared ReadOnly Property roTxtCustomAnswers_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("roTxtCustomAnswers.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property
        
        Public Shared ReadOnly Property roTxtCustomAnswers_Multiline() As Boolean
            Get
                Dim obj As Object = ResourceManager.GetObject("roTxtCustomAnswers.Multiline", resourceCulture)
                Return CType(obj,Boolean)
            End Get
        End Property
        
        Public Shared ReadOnly Property roTxtCustomAnswers_ScrollBars() As System.Windows.Forms.ScrollBars
            Get
                Dim obj As Object = ResourceManager.GetObject("roTxtCustomAnswers.ScrollBars", resourceCulture)
                Return CType(obj,System.Windows.Forms.ScrollBars)
            End Get
        End Property
        
        Public Shared ReadOnly Property roTxtCustomAnswers_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("roTxtCustomAnswers.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property
        
        Public Shared ReadOnly Property roTxtCustomAnswers_TabIndex() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("roTxtCustomAnswers.TabIndex", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property roTxtCustomAnswers_Visible() As Boolean
            Get
                Dim obj As Object = ResourceManager.GetObject("roTxtCustomAnswers.Visible", resourceCulture)
                Return CType(obj,Boolean)
            End Get
        End Property
        
        Public Shared ReadOnly Property tblAnswers_CellBorderStyle() As System.Windows.Forms.TableLayoutPanelCellBorderStyle
            Get
                Dim obj As Object = ResourceManager.GetObject("tblAnswers.CellBorderStyle", resourceCulture)
                Return CType(obj,System.Windows.Forms.TableLayoutPanelCellBorderStyle)
            End Get
        End Property
        
        Public Shared ReadOnly Property tblAnswers_ColumnCount() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("tblAnswers.ColumnCount", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property tblAnswers_LayoutSettings() As System.Windows.Forms.TableLayoutSettings
            Get
                Dim obj As Object = ResourceManager.GetObject("tblAnswers.LayoutSettings", resourceCulture)
                Return CType(obj,System.Windows.Forms.TableLayoutSettings)
            End Get
        End Property
        
        Public Shared ReadOnly Property tblAnswers_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("tblAnswers.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property
        
        Public Shared ReadOnly Property tblAnswers_RowCount() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("tblAnswers.RowCount", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property tblAnswers_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("tblAnswers.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property
        
        Public Shared ReadOnly Property tblAnswers_TabIndex() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("tblAnswers.TabIndex", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property tblDisplayButtons_CellBorderStyle() As System.Windows.Forms.TableLayoutPanelCellBorderStyle
            Get
                Dim obj As Object = ResourceManager.GetObject("tblDisplayButtons.CellBorderStyle", resourceCulture)
                Return CType(obj,System.Windows.Forms.TableLayoutPanelCellBorderStyle)
            End Get
        End Property
        
        Public Shared ReadOnly Property tblDisplayButtons_ColumnCount() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("tblDisplayButtons.ColumnCount", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property tblDisplayButtons_LayoutSettings() As System.Windows.Forms.TableLayoutSettings
            Get
                Dim obj As Object = ResourceManager.GetObject("tblDisplayButtons.LayoutSettings", resourceCulture)
                Return CType(obj,System.Windows.Forms.TableLayoutSettings)
            End Get
        End Property
        
        Public Shared ReadOnly Property tblDisplayButtons_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("tblDisplayButtons.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property
        
        Public Shared ReadOnly Property tblDisplayButtons_RowCount() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("tblDisplayButtons.RowCount", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property tblDisplayButtons_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("tblDisplayButtons.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property
        
        Public Shared ReadOnly Property tblDisplayButtons_TabIndex() As Integer
            Get
                Dim obj As Object = ResourceManager.GetObject("tblDisplayButtons.TabIndex", resourceCulture)
                Return CType(obj,Integer)
            End Get
        End Property
        
        Public Shared ReadOnly Property timRefresh_TrayLocation() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("timRefresh.TrayLocation", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property
    End Class
End Namespace
