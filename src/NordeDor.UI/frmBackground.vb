' A dialog lets the user pick a background image for the active document, grouped by category.
' Picking a category in cbCategory refills lbBackgrounds through one of the fill methods. Picking
' a list entry lets SetCurrentBack map its localized text to a fixed GUID, store it in Background
' and load a scaled preview from a PNG named by that GUID. OK hands the GUID to the active
' document's Inboxes and also stores either that GUID or Guid.Empty in BackgroundForAll, which the
' fill methods read back to preselect a choice. The last category is kept in a shared field across
' openings of the dialog.
Imports System.Drawing.Drawing2D
Imports NordeDor.ElviLio
Imports NordeDor.ElviLio.Controls
Imports NordeDor.Common


Public Class frmBackground
    ''' <summary>
    ''' GUID of the entry now highlighted in lbBackgrounds. SetCurrentBack writes it and btnOK sends
    ''' its string form to the document. It keeps its previous value when the list text matches none
    ''' of the known resource strings.
    ''' </summary>
    Public Background As Guid
    ''' <summary>
    ''' Shared, so it outlives each dialog instance: Closing stores the category text here and Load
    ''' reselects it on the next opening.
    ''' </summary>
    Public Shared LastBackground As String = String.Empty
    ''' <summary>
    ''' Each field below pairs one background choice with a fixed GUID. Its default string form is
    ''' also the PNG file name loaded for the preview, so changing a value means the matching file
    ''' under Backgrounds must carry the new name. The blank choice needs no file.
    ''' </summary>
    Dim gBlank As New Guid("{E3CEAABC-4464-4185-8374-152246D83A12}")
    Dim gP_HLP As New Guid("{E3CEAABC-4464-4185-8374-152246D83A13}")
    Dim gP_HL As New Guid("{E3CEAABC-4464-4185-8374-152246D83A14}")
    Dim gP_VL As New Guid("{E3CEAABC-4464-4185-8374-152246D83A15}")
    Dim gG_GPL As New Guid("{E3CEAABC-4464-4185-8374-152246D83A16}")
    Dim gG_GPM As New Guid("{E3CEAABC-4464-4185-8374-152246D83A17}")
    Dim gG_GPS As New Guid("{E3CEAABC-4464-4185-8374-152246D83A18}")
    Dim gG_XYL As New Guid("{E3CEAABC-4464-4185-8374-152246D83A19}")
    Dim gG_XYM As New Guid("{E3CEAABC-4464-4185-8374-152246D83A1A}")
    Dim gG_XYS As New Guid("{E3CEAABC-4464-4185-8374-152246D83A1B}")
    Dim gT_NT As New Guid("{E3CEAABC-4464-4185-8374-152246D83A1C}")
    Dim gT_NTB As New Guid("{E3CEAABC-4464-4185-8374-152246D83A1D}")
    Dim gG_4XY As New Guid("{E3CEAABC-4464-4185-8374-152246D83A1E}")
    Dim gTe_AUL As New Guid("{E3CEAABC-4464-4185-8374-152246D83A1F}")
    Dim gTe_AAML As New Guid("{E3CEAABC-4464-4185-8374-152246D83A11}")
    Dim gTe_AAMU As New Guid("{E3CEAABC-4464-4185-8374-152246D83A10}")
    Dim gTe_ANZL As New Guid("{E3CEAABC-4464-4185-8374-152246D83A20}")
    Dim gTE_ANZU As New Guid("{E3CEAABC-4464-4185-8374-152246D83A30}")
    Dim gTe_BS As New Guid("{E3CEAABC-4464-4185-8374-152246D83A40}")
    Dim gTe_CFS As New Guid("{E3CEAABC-4464-4185-8374-152246D83A41}")
    Dim gTe_CF As New Guid("{E3CEAABC-4464-4185-8374-152246D83A43}")
    Dim gTe_GJ As New Guid("{E3CEAABC-4464-4185-8374-152246D83A44}")
    Dim gTe_GL As New Guid("{E3CEAABC-4464-4185-8374-152246D83A45}")
    Dim gP_HPL As New Guid("{E3CEAABC-4464-4185-8374-152246D83A46}")
    Dim gP_HPM As New Guid("{E3CEAABC-4464-4185-8374-152246D83A47}")
    Dim gP_HPS As New Guid("{E3CEAABC-4464-4185-8374-152246D83A48}")
    Dim gTe_IS As New Guid("{E3CEAABC-4464-4185-8374-152246D83A49}")
    Dim gT_MT As New Guid("{E3CEAABC-4464-4185-8374-152246D83A50}")
    Dim gT_MTB As New Guid("{E3CEAABC-4464-4185-8374-152246D83A51}")
    Dim gP_MP As New Guid("{E3CEAABC-4464-4185-8374-152246D83A52}")
    Dim gP_MPB As New Guid("{E3CEAABC-4464-4185-8374-152246D83A53}")
    Dim gT_PT As New Guid("{E3CEAABC-4464-4185-8374-152246D83A54}")
    Dim gM_USM As New Guid("{E3CEAABC-4464-4185-8374-152246D83A55}")
    Dim gM_WM As New Guid("{E3CEAABC-4464-4185-8374-152246D83A56}")
    Dim gG_XYGP As New Guid("{E3CEAABC-4464-4185-8374-152246D83A57}")
    Dim gTr_CordPlane1 As New Guid("{E3CEAABC-4464-4185-8374-152246D83A58}")
    Dim gTr_CordPlane2 As New Guid("{E3CEAABC-4464-4185-8374-152246D83A59}")
    Dim gTR_UnitCircle As New Guid("{E3CEAABC-4464-4185-8374-152246D83A60}")
    Dim gEngineeringPaper As New Guid("{E3CEAABC-4464-4185-8374-152246D83A61}")

    ''' <summary>
    ''' Clearing Owner detaches the dialog from its owner window as it closes. The category text is
    ''' saved in the shared LastBackground so the next instance's Load can reopen the same category.
    ''' </summary>
    Private Sub frmBackground_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Me.Owner = Nothing
        LastBackground = Me.cbCategory.Text
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' When the active MDI child is not a document form, nothing happens and the dialog stays
        ' open.
        If TypeOf mdiNORDEDOR.Instance.ActiveMdiChild Is frmDocument Then
            Dim form As frmDocument = CType(mdiNORDEDOR.Instance.ActiveMdiChild, frmDocument)
            ' Never assigned, so it holds Guid.Empty. Writing it to BackgroundForAll is how a
            ' clear checkbox removes the apply-to-all choice, and the fill methods treat
            ' Guid.Empty as nothing to preselect.
            Dim newGuid As Guid
            ' Changes are accepted when no shared session is running or when this user is its
            ' moderator; otherwise an error box is shown and the dialog stays open. Or evaluates
            ' both sides, so both properties are read every time.
            If (Not form.Inboxes.dScroll.InSession) Or (form.Moderator) Then
                ' When Inboxes is not active the background is not applied, yet the dialog still
                ' closes below.
                If form.Inboxes.Active Then
                    ' The checkbox only decides what BackgroundForAll remembers; the chosen
                    ' background is inserted either way.
                    If Me.chkAll.Checked = True Then
                        form.Inboxes.dScroll.BackgroundForAll = Background
                    Else : form.Inboxes.dScroll.BackgroundForAll = newGuid
                    End If
                    ' The chosen GUID is passed as a string, e.g. the blank choice sends gBlank's
                    ' string form rather than an empty value.
                    form.Inboxes.insertBackground(Me.Background.ToString)
                End If
                Me.Close()
            Else
                MessageBox.Show(My.Resources.meltenex.MustBeSessionModerator, My.Resources.ErrorMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Every selection change recomputes Background and the preview, including the changes the fill
    ''' methods cause by setting SelectedIndex or SelectedItem.
    ''' </summary>
    Private Sub lbBackgrounds_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbBackgrounds.SelectedIndexChanged
        SetCurrentBack()
    End Sub

    ''' <summary>
    ''' Turns the highlighted list text into a background GUID and redraws the preview. Texts are
    ''' compared with case ignored against resource strings, so the mapping follows whatever the
    ''' current resources contain. A text matching no branch leaves Background at its previous value
    ''' and reloads that preview.
    ''' </summary>
    Private Sub SetCurrentBack()
        Dim oImage As Image
        Dim backFilename As String
        Dim temp As String = lbBackgrounds.SelectedItem.ToString

        'There is probably a better way of doing this
        If temp.Equals(My.Resources.mwoodsmall.Blank, StringComparison.OrdinalIgnoreCase) Then
            Background = gBlank
        ElseIf temp.Equals(My.Resources.meltenex.LinedPaper, StringComparison.OrdinalIgnoreCase) Then
            Background = gP_HLP
        ElseIf temp.Equals(My.Resources.meltenex.HorizontalLines, StringComparison.OrdinalIgnoreCase) Then
            Background = gP_HL
        ElseIf temp.Equals(My.Resources.meltenex.VerticalLines, StringComparison.OrdinalIgnoreCase) Then
            Background = gP_VL
        ElseIf temp.Equals(My.Resources.meltenex.GraphPaperL, StringComparison.OrdinalIgnoreCase) Then
            Background = gG_GPL
        ElseIf temp.Equals(My.Resources.meltenex.GraphPaperM, StringComparison.OrdinalIgnoreCase) Then
            Background = gG_GPM
        ElseIf temp.Equals(My.Resources.meltenex.GraphPaperS, StringComparison.OrdinalIgnoreCase) Then
            Background = gG_GPS
        ElseIf temp.Equals(My.Resources.meltenex.XYGridL, StringComparison.OrdinalIgnoreCase) Then
            Background = gG_XYL
        ElseIf temp.Equals(My.Resources.meltenex.XYGridM, StringComparison.OrdinalIgnoreCase) Then
            Background = gG_XYM
        ElseIf temp.Equals(My.Resources.meltenex.XYGridS, StringComparison.OrdinalIgnoreCase) Then
            Background = gG_XYS
        ElseIf temp.Equals(My.Resources.meltenex.NumbersTable, StringComparison.OrdinalIgnoreCase) Then
            Background = gT_NT
        ElseIf temp.Equals(My.Resources.meltenex.NumbersTableBlank, StringComparison.OrdinalIgnoreCase) Then
            Background = gT_NTB
        ElseIf temp.Equals(My.Resources.meltenex.XYGrids4, StringComparison.OrdinalIgnoreCase) Then
            Background = gG_4XY
        ElseIf temp.Equals(My.Resources.meltenex.AlphabetUandL, StringComparison.OrdinalIgnoreCase) Then
            Background = gTe_AUL
        ElseIf temp.Equals(My.Resources.meltenex.AlphabetChartAML, StringComparison.OrdinalIgnoreCase) Then
            Background = gTe_AAML
        ElseIf temp.Equals(My.Resources.meltenex.AlphabetChartAMU, StringComparison.OrdinalIgnoreCase) Then
            Background = gTe_AAMU
        ElseIf temp.Equals(My.Resources.meltenex.AlphabetChartNZL, StringComparison.OrdinalIgnoreCase) Then
            Background = gTe_ANZL
        ElseIf temp.Equals(My.Resources.meltenex.AlphabetChartNZU, StringComparison.OrdinalIgnoreCase) Then
            Background = gTE_ANZU
        ElseIf temp.Equals(My.Resources.meltenex.BalanceSheet, StringComparison.OrdinalIgnoreCase) Then
            Background = gTe_BS
        ElseIf temp.Equals(My.Resources.meltenex.CashFlowStatement, StringComparison.OrdinalIgnoreCase) Then
            Background = gTe_CFS
        ElseIf temp.Equals(My.Resources.meltenex.ClockFace, StringComparison.OrdinalIgnoreCase) Then
            Background = gTe_CF
        ElseIf temp.Equals(My.Resources.meltenex.GeneralJournal, StringComparison.OrdinalIgnoreCase) Then
            Background = gTe_GJ
        ElseIf temp.Equals(My.Resources.meltenex.GeneraLedger, StringComparison.OrdinalIgnoreCase) Then
            Background = gTe_GL
        ElseIf temp.Equals(My.Resources.meltenex.HandwritingPaperL, StringComparison.OrdinalIgnoreCase) Then
            Background = gP_HPL
        ElseIf temp.Equals(My.Resources.meltenex.HandwritingPaperM, StringComparison.OrdinalIgnoreCase) Then
            Background = gP_HPM
        ElseIf temp.Equals(My.Resources.meltenex.HandwritingPaperS, StringComparison.OrdinalIgnoreCase) Then
            Background = gP_HPS
        ElseIf temp.Equals(My.Resources.meltenex.IncomeStatement, StringComparison.OrdinalIgnoreCase) Then
            Background = gTe_IS
        ElseIf temp.Equals(My.Resources.meltenex.MultiplicationTable, StringComparison.OrdinalIgnoreCase) Then
            Background = gT_MT
        ElseIf temp.Equals(My.Resources.meltenex.MultiplicationTableBlank, StringComparison.OrdinalIgnoreCase) Then
            Background = gT_MTB
        ElseIf temp.Equals(My.Resources.meltenex.MusicPaper, StringComparison.OrdinalIgnoreCase) Then
            Background = gP_MP
        ElseIf temp.Equals(My.Resources.meltenex.MusicPaperBlank, StringComparison.OrdinalIgnoreCase) Then
            Background = gP_MPB
        ElseIf temp.Equals(My.Resources.meltenex.PeriodicTable, StringComparison.OrdinalIgnoreCase) Then
            Background = gT_PT
        ElseIf temp.Equals(My.Resources.meltenex.USMap, StringComparison.OrdinalIgnoreCase) Then
            Background = gM_USM
        ElseIf temp.Equals(My.Resources.meltenex.WorldMap, StringComparison.OrdinalIgnoreCase) Then
            Background = gM_WM
        ElseIf temp.Equals(My.Resources.meltenex.XYGridPositive, StringComparison.OrdinalIgnoreCase) Then
            Background = gG_XYGP
        ElseIf temp.Equals(My.Resources.meltenex.TrigCoordinatePlane1, StringComparison.OrdinalIgnoreCase) Then
            Background = gTr_CordPlane1
        ElseIf temp.Equals(My.Resources.meltenex.TrigCoordinatePlane2, StringComparison.OrdinalIgnoreCase) Then
            Background = gTr_CordPlane2
        ElseIf temp.Equals(My.Resources.meltenex.TrigUnitCircle, StringComparison.OrdinalIgnoreCase) Then
            Background = gTR_UnitCircle
        ElseIf temp.Equals(My.Resources.meltenex.EngineeringPaper, StringComparison.OrdinalIgnoreCase) Then
            Background = gEngineeringPaper
        End If

        ' The blank choice has no image file, so the preview is cleared instead of loading a PNG.
        If Background.Equals(gBlank) Then
            ' The old image is taken out first and disposed only after the PictureBox has let go
            ' of it, so the control never holds a disposed image while it may repaint.
            Dim oldImage As Image = pbPreview.Image
            pbPreview.Image = Nothing
            If oldImage IsNot Nothing Then oldImage.Dispose()
        Else
            Try
                ' Built as the startup folder, then Backgrounds, then the GUID's default string
                ' form with .png appended.
                backFilename = Application.StartupPath & ("\Backgrounds\" & (Background.ToString + ".png"))
                ' Passing the box's own height means SquishSignature keeps that height rather than
                ' deriving one. If loading fails it returns Nothing, so the preview ends up empty
                ' and the old image is still disposed.
                oImage = SquishSignature(CShort(pbPreview.Width), CShort(pbPreview.Height), backFilename)
                Dim oldImage As Image = pbPreview.Image
                pbPreview.Image = oImage
                If oldImage IsNot Nothing Then oldImage.Dispose()
            Catch ex As Exception
                ' Catches what SquishSignature does not handle itself, such as a box size that
                ' cannot convert to Short. The preview is then left as it was.
                Log.WriteException(ex)
            End Try
        End If

    End Sub


    ''' <summary>
    ''' Loads the image at Source and returns a new PicWidth by PicHeight bitmap with the image
    ''' drawn scaled to PicWidth wide, keeping its aspect ratio. A zero PicHeight is replaced by the
    ''' height that ratio gives. Any failure is logged and yields Nothing. The caller owns the
    ''' returned bitmap and must dispose it.
    ''' </summary>
    Private Function SquishSignature(ByVal PicWidth As Short, ByVal PicHeight As Short, ByVal Source As String) As System.Drawing.Image

        Dim flPic As System.Drawing.Bitmap = Nothing
        Dim flImg As System.Drawing.Bitmap
        Dim flGph As System.Drawing.Graphics = Nothing
        Try
            flPic = New System.Drawing.Bitmap(Source)
            ' From SetCurrentBack the height is the preview box height, so this branch runs only
            ' when that box is zero pixels tall.
            If PicHeight = 0 Then
                ' Example: PicWidth 200 and a 1000 by 750 source give 200 * 750 / 1000 = 150.
                ' Convert.ToInt32 rounds the Double quotient to the nearest integer.
                PicHeight = CShort(Convert.ToInt32((PicWidth * flPic.Height) / flPic.Width))
            End If
            flImg = New System.Drawing.Bitmap(PicWidth, PicHeight)
            flGph = System.Drawing.Graphics.FromImage(flImg)
            flGph.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBilinear
            ' The drawn height comes from the aspect ratio, not from PicHeight. With a 200 by 120
            ' target and a 1000 by 750 source, the 150-pixel drawing is cut off at row 120. A
            ' taller target leaves its lower part transparent.
            flGph.DrawImage(flPic, New Rectangle(0, 0, PicWidth, Convert.ToInt32((PicWidth * flPic.Height) / flPic.Width)))
            SquishSignature = flImg
        Catch ex As Exception
            Log.WriteException(ex)
            SquishSignature = Nothing
        Finally
            ' The Graphics and the source bitmap are released on both the success and failure
            ' paths. Disposing the source also frees the file, which a Bitmap built from a path
            ' keeps open. flImg is not disposed here because it is the result.
            If flGph IsNot Nothing Then flGph.Dispose()
            If flPic IsNot Nothing Then flPic.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Refills the list for the category chosen in cbCategory, matched by its localized text with
    ''' case ignored. An unrecognised text leaves the list as it was.
    ''' </summary>
    Private Sub cbCategory_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbCategory.SelectedValueChanged
        Dim selected As String = Me.cbCategory.SelectedItem.ToString

        If selected.Equals(My.Resources.meltenex.Graphs, StringComparison.OrdinalIgnoreCase) Then
            Me.fillGraphs()
        ElseIf selected.Equals(My.Resources.meltenex.Maps, StringComparison.OrdinalIgnoreCase) Then
            Me.fillMaps()
        ElseIf selected.Equals(My.Resources.meltenex.Paper, StringComparison.OrdinalIgnoreCase) Then
            Me.fillPaper()
        ElseIf selected.Equals(My.Resources.meltenex.Tables, StringComparison.OrdinalIgnoreCase) Then
            Me.fillTables()
        ElseIf selected.Equals(My.Resources.meltenex.Templates, StringComparison.OrdinalIgnoreCase) Then
            Me.fillTemplates()
        End If
    End Sub
    ''' <summary>
    ''' Lists the graph backgrounds with Blank first and selects it, which runs SetCurrentBack. If
    ''' the document holds an apply-to-all GUID, that GUID is matched against this category's GUIDs.
    ''' A match selects that entry and ticks chkAll. The active MDI child must be a frmDocument
    ''' here, since CType converts it without a check.
    ''' </summary>
    Private Sub fillGraphs()
        Me.lbBackgrounds.Items.Clear()
        ' Blank sits at index 0 in every category, so SelectedIndex = 0 below always starts on it.
        Me.lbBackgrounds.Items.Add(My.Resources.meltenex.Blank)
        Me.lbBackgrounds.Items.Add(My.Resources.meltenex.XYGrids4)
        Me.lbBackgrounds.Items.Add(My.Resources.meltenex.GraphPaperL)
        Me.lbBackgrounds.Items.Add(My.Resources.meltenex.GraphPaperM)
        Me.lbBackgrounds.Items.Add(My.Resources.meltenex.GraphPaperS)
        Me.lbBackgrounds.Items.Add(My.Resources.meltenex.XYGridPositive)
        Me.lbBackgrounds.Items.Add(My.Resources.meltenex.XYGridL)
        Me.lbBackgrounds.Items.Add(My.Resources.meltenex.XYGridM)
        Me.lbBackgrounds.Items.Add(My.Resources.meltenex.XYGridS)
        Me.lbBackgrounds.Items.Add(My.Resources.meltenex.TrigCoordinatePlane1)
        Me.lbBackgrounds.Items.Add(My.Resources.meltenex.TrigCoordinatePlane2)
        Me.lbBackgrounds.Items.Add(My.Resources.meltenex.TrigUnitCircle)
        Me.lbBackgrounds.SelectedIndex = 0
        ' BackgroundForAll is Guid.Empty after an OK with chkAll clear, so only an apply-to-all
        ' choice is restored.
        If Not CType(mdiNORDEDOR.Instance.ActiveMdiChild, frmDocument).Inboxes.dScroll.BackgroundForAll.Equals(Guid.Empty) Then
            Dim selected As String = String.Empty
            ' Guids format as lowercase default strings, so comparing string forms with case
            ' ignored matches exactly when the GUIDs are equal.
            Dim temp As String = CType(mdiNORDEDOR.Instance.ActiveMdiChild, frmDocument).Inboxes.dScroll.BackgroundForAll.ToString

            'There is probably a better way of doing this
            If temp.Equals(gBlank.ToString, StringComparison.OrdinalIgnoreCase) Then
                selected = My.Resources.meltenex.Blank
            ElseIf temp.Equals(gG_4XY.ToString, StringComparison.OrdinalIgnoreCase) Then
                selected = My.Resources.meltenex.XYGrids4
            ElseIf temp.Equals(gG_GPL.ToString, StringComparison.OrdinalIgnoreCase) Then
                selected = My.Resources.meltenex.GraphPaperL
            ElseIf temp.Equals(gG_GPM.ToString, StringComparison.OrdinalIgnoreCase) Then
                selected = My.Resources.meltenex.GraphPaperM
            ElseIf temp.Equals(gG_GPS.ToString, StringComparison.OrdinalIgnoreCase) Then
                selected = My.Resources.meltenex.GraphPaperS
            ElseIf temp.Equals(gG_XYL.ToString, StringComparison.OrdinalIgnoreCase) Then
                selected = My.Resources.meltenex.XYGridL
            ElseIf temp.Equals(gG_XYM.ToString, StringComparison.OrdinalIgnoreCase) Then
                selected = My.Resources.meltenex.XYGridM
            ElseIf temp.Equals(gG_XYS.ToString, StringComparison.OrdinalIgnoreCase) Then
                selected = My.Resources.meltenex.XYGridS
            ElseIf temp.Equals(gTr_CordPlane1.ToString, StringComparison.OrdinalIgnoreCase) Then
                selected = My.Resources.meltenex.TrigCoordinatePlane1
            ElseIf temp.Equals(gTr_CordPlane2.ToString, StringComparison.OrdinalIgnoreCase) Then
                selected = My.Resources.meltenex.TrigCoordinatePlane2
            ElseIf temp.Equals(gTR_UnitCircle.ToString, StringComparison.OrdinalIgnoreCase) Then
                selected = My.Resources.meltenex.TrigUnitCircle
            End If
            ' Selecting the matched entry fires SelectedIndexChanged, so Background and the
            ' preview follow the restored choice.
            Me.lbBackgrounds.SelectedItem = selected
            ' An empty result means the stored GUID belongs to another category; chkAll is then
            ' left as it is.
            If selected <> "" Then
                chkAll.Checked = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same steps as fillGraphs for the map backgrounds: Blank first and selected, then a stored
    ''' apply-to-all GUID preselects its entry and ticks chkAll.
    ''' </summary>
    Private Sub fillMaps()
        Me.lbBackgrounds.Items.Clear()
        Me.lbBackgrounds.Items.Add(My.Resources.meltenex.Blank)
        Me.lbBackgrounds.Items.Add(My.Resources.meltenex.USMap)
        Me.lbBackgrounds.Items.Add(My.Resources.meltenex.WorldMap)
        Me.lbBackgrounds.SelectedIndex = 0
        If Not CType(mdiNORDEDOR.Instance.ActiveMdiChild, frmDocument).Inboxes.dScroll.BackgroundForAll.Equals(Guid.Empty) Then
            Dim selected As String = String.Empty
            Dim temp As String = CType(mdiNORDEDOR.Instance.ActiveMdiChild, frmDocument).Inboxes.dScroll.BackgroundForAll.ToString

            'There is probably a better way of doing this
            If temp.Equals(gBlank.ToString, StringComparison.OrdinalIgnoreCase) Then
                selected = My.Resources.meltenex.Blank
            ElseIf temp.Equals(gM_USM.ToString, StringComparison.OrdinalIgnoreCase) Then
                selected = My.Resources.meltenex.USMap
            ElseIf temp.Equals(gM_WM.ToString, StringComparison.OrdinalIgnoreCase) Then
                selected = My.Resources.meltenex.WorldMap
            End If
            ' A stored GUID from another category leaves selected empty, so no map entry is
            ' restored from it.
            Me.lbBackgrounds.SelectedItem = selected
            If selected <> "" Then
                chkAll.Checked = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same steps as fillGraphs for the paper backgrounds, with ten entries and Blank first.
    ''' </summary>
    Private Sub fillPaper()
        Me.lbBackgrounds.Items.Clear()
        Me.lbBackgrounds.Items.Add(My.Resources.meltenex.Blank)
        Me.lbBackgrounds.Items.Add(My.Resources.meltenex.HandwritingPaperL)
        Me.lbBackgrounds.Items.Add(My.Resources.meltenex.HandwritingPaperM)
        Me.lbBackgrounds.Items.Add(My.Resources.meltenex.HandwritingPaperS)
        Me.lbBackgrounds.Items.Add(My.Resources.meltenex.EngineeringPaper)
        Me.lbBackgrounds.Items.Add(My.Resources.meltenex.LinedPaper)
        Me.lbBackgrounds.Items.Add(My.Resources.meltenex.HorizontalLines)
        Me.lbBackgrounds.Items.Add(My.Resources.meltenex.VerticalLines)
        Me.lbBackgrounds.Items.Add(My.Resources.meltenex.MusicPaper)
        Me.lbBackgrounds.Items.Add(My.Resources.meltenex.MusicPaperBlank)
        Me.lbBackgrounds.SelectedIndex = 0
        ' Guid.Empty here means the last OK ran with chkAll clear, so the list stays on Blank.
        If Not CType(mdiNORDEDOR.Instance.ActiveMdiChild, frmDocument).Inboxes.dScroll.BackgroundForAll.Equals(Guid.Empty) Then
            Dim selected As String = String.Empty
            Dim temp As String = CType(mdiNORDEDOR.Instance.ActiveMdiChild, frmDocument).Inboxes.dScroll.BackgroundForAll.ToString

            'There is probably a better way of doing this
            If temp.Equals(gBlank.ToString, StringComparison.OrdinalIgnoreCase) Then
                selected = My.Resources.meltenex.Blank
            ElseIf temp.Equals(gP_HPL.ToString, StringComparison.OrdinalIgnoreCase) Then
                selected = My.Resources.meltenex.HandwritingPaperL
            ElseIf temp.Equals(gP_HPM.ToString, StringComparison.OrdinalIgnoreCase) Then
                selected = My.Resources.meltenex.HandwritingPaperM
            ElseIf temp.Equals(gP_HPS.ToString, StringComparison.OrdinalIgnoreCase) Then
                selected = My.Resources.meltenex.HandwritingPaperS
            ElseIf temp.Equals(gEngineeringPaper.ToString, StringComparison.OrdinalIgnoreCase) Then
                selected = My.Resources.meltenex.EngineeringPaper
            ElseIf temp.Equals(gP_HLP.ToString, StringComparison.OrdinalIgnoreCase) Then
                selected = My.Resources.meltenex.LinedPaper
            ElseIf temp.Equals(gP_HL.ToString, StringComparison.OrdinalIgnoreCase) Then
                selected = My.Resources.meltenex.HorizontalLines
            ElseIf temp.Equals(gP_VL.ToString, StringComparison.OrdinalIgnoreCase) Then
                selected = My.Resources.meltenex.VerticalLines
            ElseIf temp.Equals(gP_MP.ToString, StringComparison.OrdinalIgnoreCase) Then
                selected = My.Resources.meltenex.MusicPaper
            ElseIf temp.Equals(gP_MPB.ToString, StringComparison.OrdinalIgnoreCase) Then
                selected = My.Resources.meltenex.MusicPaperBlank
            End If
            ' The text set here must equal the text added above for the entry to be found, since
            ' both come from the same resource strings.
            Me.lbBackgrounds.SelectedItem = selected
            If selected <> "" Then
                chkAll.Checked = True
            End If
        End If

    End Sub
    ''' <summary>
    ''' Same steps as fillGraphs for the table backgrounds: Blank first and selected, then a stored
    ''' apply-to-all GUID preselects its entry.
    ''' </summary>
    Private Sub fillTables()
        Me.lbBackgrounds.Items.Clear()
        Me.lbBackgrounds.Items.Add(My.Resources.meltenex.Blank)
        Me.lbBackgrounds.Items.Add(My.Resources.meltenex.NumbersTable)
        Me.lbBackgrounds.Items.Add(My.Resources.meltenex.NumbersTableBlank)
        Me.lbBackgrounds.Items.Add(My.Resources.meltenex.MultiplicationTable)
        Me.lbBackgrounds.Items.Add(My.Resources.meltenex.MultiplicationTableBlank)
        Me.lbBackgrounds.Items.Add(My.Resources.meltenex.PeriodicTable)
        Me.lbBackgrounds.SelectedIndex = 0
        If Not CType(mdiNORDEDOR.Instance.ActiveMdiChild, frmDocument).Inboxes.dScroll.BackgroundForAll.Equals(Guid.Empty) Then
            Dim selected As String = String.Empty
            Dim temp As String = CType(mdiNORDEDOR.Instance.ActiveMdiChild, frmDocument).Inboxes.dScroll.BackgroundForAll.ToString

            'There is probably a better way of doing this
            If temp.Equals(gBlank.ToString, StringComparison.OrdinalIgnoreCase) Then
                selected = My.Resources.meltenex.Blank
            ElseIf temp.Equals(gT_NT.ToString, StringComparison.OrdinalIgnoreCase) Then
                selected = My.Resources.meltenex.NumbersTable
            ElseIf temp.Equals(gT_NTB.ToString, StringComparison.OrdinalIgnoreCase) Then
                selected = My.Resources.meltenex.NumbersTableBlank
            ElseIf temp.Equals(gT_MT.ToString, StringComparison.OrdinalIgnoreCase) Then
                selected = My.Resources.meltenex.MultiplicationTable
            ElseIf temp.Equals(gT_MTB.ToString, StringComparison.OrdinalIgnoreCase) Then
                selected = My.Resources.meltenex.MultiplicationTableBlank
            ElseIf temp.Equals(gT_PT.ToString, StringComparison.OrdinalIgnoreCase) Then
                selected = My.Resources.meltenex.PeriodicTable
            End If
            Me.lbBackgrounds.SelectedItem = selected
            ' Ticking chkAll keeps the apply-to-all choice in place if OK is pressed again without
            ' changes.
            If selected <> "" Then
                chkAll.Checked = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same steps as fillGraphs for the template backgrounds, with twelve entries and Blank first.
    ''' </summary>
    Private Sub fillTemplates()
        Me.lbBackgrounds.Items.Clear()
        Me.lbBackgrounds.Items.Add(My.Resources.meltenex.Blank)
        Me.lbBackgrounds.Items.Add(My.Resources.meltenex.AlphabetUandL)
        Me.lbBackgrounds.Items.Add(My.Resources.meltenex.AlphabetChartAML)
        Me.lbBackgrounds.Items.Add(My.Resources.meltenex.AlphabetChartAMU)
        Me.lbBackgrounds.Items.Add(My.Resources.meltenex.AlphabetChartNZL)
        Me.lbBackgrounds.Items.Add(My.Resources.meltenex.AlphabetChartNZU)
        Me.lbBackgrounds.Items.Add(My.Resources.meltenex.BalanceSheet)
        Me.lbBackgrounds.Items.Add(My.Resources.meltenex.CashFlowStatement)
        Me.lbBackgrounds.Items.Add(My.Resources.meltenex.ClockFace)
        Me.lbBackgrounds.Items.Add(My.Resources.meltenex.GeneralJournal)
        Me.lbBackgrounds.Items.Add(My.Resources.meltenex.GeneraLedger)
        Me.lbBackgrounds.Items.Add(My.Resources.meltenex.IncomeStatement)
        Me.lbBackgrounds.SelectedIndex = 0
        If Not CType(mdiNORDEDOR.Instance.ActiveMdiChild, frmDocument).Inboxes.dScroll.BackgroundForAll.Equals(Guid.Empty) Then
            Dim selected As String = String.Empty
            Dim temp As String = CType(mdiNORDEDOR.Instance.ActiveMdiChild, frmDocument).Inboxes.dScroll.BackgroundForAll.ToString

            'There is probably a better way of doing this
            If temp.Equals(gBlank.ToString, StringComparison.OrdinalIgnoreCase) Then
                selected = My.Resources.meltenex.Blank
            ElseIf temp.Equals(gTe_AUL.ToString, StringComparison.OrdinalIgnoreCase) Then
                selected = My.Resources.meltenex.AlphabetUandL
            ElseIf temp.Equals(gTe_AAML.ToString, StringComparison.OrdinalIgnoreCase) Then
                selected = My.Resources.meltenex.AlphabetChartAML
            ElseIf temp.Equals(gTe_AAMU.ToString, StringComparison.OrdinalIgnoreCase) Then
                selected = My.Resources.meltenex.AlphabetChartAMU
            ElseIf temp.Equals(gTe_ANZL.ToString, StringComparison.OrdinalIgnoreCase) Then
                selected = My.Resources.meltenex.AlphabetChartNZL
            ElseIf temp.Equals(gTE_ANZU.ToString, StringComparison.OrdinalIgnoreCase) Then
                selected = My.Resources.meltenex.AlphabetChartNZU
            ElseIf temp.Equals(gTe_BS.ToString, StringComparison.OrdinalIgnoreCase) Then
                selected = My.Resources.meltenex.BalanceSheet
            ElseIf temp.Equals(gTe_CFS.ToString, StringComparison.OrdinalIgnoreCase) Then
                selected = My.Resources.meltenex.CashFlowStatement
            ElseIf temp.Equals(gTe_CF.ToString, StringComparison.OrdinalIgnoreCase) Then
                selected = My.Resources.meltenex.ClockFace
            ElseIf temp.Equals(gTe_GJ.ToString, StringComparison.OrdinalIgnoreCase) Then
                selected = My.Resources.meltenex.GeneralJournal
            ElseIf temp.Equals(gTe_GL.ToString, StringComparison.OrdinalIgnoreCase) Then
                selected = My.Resources.meltenex.GeneraLedger
            ElseIf temp.Equals(gTe_IS.ToString, StringComparison.OrdinalIgnoreCase) Then
                selected = My.Resources.meltenex.IncomeStatement
            End If
            ' An entry restored here runs SetCurrentBack a second time, replacing the Blank
            ' preview loaded by SelectedIndex = 0.
            Me.lbBackgrounds.SelectedItem = selected
            If selected <> "" Then
                chkAll.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens on the category used last time, or on the first one if that text is not in the list.
    ''' Setting the selection fires SelectedValueChanged, which fills lbBackgrounds. With no
    ''' categories nothing is selected and the list stays empty.
    ''' </summary>
    Private Sub frmBackground_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If cbCategory.Items.Count <> 0 Then
            If Me.cbCategory.Items.Contains(LastBackground) Then
                Me.cbCategory.SelectedItem = LastBackground
            Else : Me.cbCategory.SelectedIndex = 0
            End If
        End If
    End Sub
End Class
