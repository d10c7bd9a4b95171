' Runs the print dialog for the active document: the user picks a printer, all panels or a range,
' a layout of one, two or four panels per sheet, and whether to add margins and chat, then prints
' or previews. Load fills the printer list and range limits, and creates the PrintDocument,
' renderer and fonts. OK and Preview both build the item list with getItemsToPrint, and the print
' system then calls Print_Page once per sheet. Print_Page lays out slots and hands each one to
' DrawItem, which moves the shared ItemsToPrintIndex cursor forward. HasMorePages ends the run and
' resets all run state, so the same document can be printed again.
Imports System.Drawing.Printing
Imports System.Drawing.Rectangle

Imports System.Printing
Imports System.Drawing
Imports NordeDor.ElviLio.Controls
Imports NordeDor.ZalvaTro.NordeDorDoc
Imports NordeDor.Common

Partial Public Class frmPrint
    ''' <summary>
    ''' Renders a panel to an image file for DrawItem; created in Load only when at least one
    ''' printer is installed.
    ''' </summary>
    Private box As PrintBox

    ''' <summary>
    ''' Its PrintPage event is wired to Print_Page in Load; it is disposed when the form closes.
    ''' </summary>
    Private PrintDoc As Printing.PrintDocument

    ''' <summary>
    ''' Active document captured at load; every page, margin and chat entry to print is read from
    ''' it.
    ''' </summary>
    Private NordeDorDoc As frmDocument

    ''' <summary>
    ''' Ordered work list that getItemsToPrint rebuilds; each entry holds a Page, a Margin, the chat
    ''' list box or a string, plus its panel number.
    ''' </summary>
    Private arrItemsToPrint As List(Of ItemToPrint)
    ''' <summary>
    ''' Cursor into the work list. DrawItem moves it forward as each item is used, not Print_Page,
    ''' so a layout loop sees a new item in each slot.
    ''' </summary>
    Private ItemsToPrintIndex As Integer
    ''' <summary>
    ''' One-based sheet number shown in the footer; HasMorePages raises it before each following
    ''' sheet.
    ''' </summary>
    Private printedPageNum As Integer
    ''' <summary>
    ''' Footer total: sheets needed for panels and margins from getItemsToPrint, plus chat pages
    ''' that Print_Page adds on the first sheet of a run.
    ''' </summary>
    Private totalPrintedPages As Integer
    Private Shared p As PrintPreviewDialog


    ''' <summary>
    ''' Chat continuation values are handed to PrintChatList on every chat page; they are zeroed
    ''' together whenever a run starts or ends.
    ''' </summary>
    Private lastChatIndex As Integer
    Private lastChatIsSplit As Boolean
    Private lastChatLineNumber As Integer

    ''' <summary>
    ''' Last result of PrintChatList; while True, the cursor stays on the chat item so the next
    ''' sheet prints more of it.
    ''' </summary>
    Private hasMoreChatpages As Boolean
    ''' <summary>
    ''' Guards the chat page count so it is added to the total once per run; OK, Preview and
    ''' HasMorePages clear it.
    ''' </summary>
    Private chatpagescalc As Boolean

    ''' <summary>
    ''' Set on load and cleared on closing, so instance is Nothing whenever the dialog is not open.
    ''' </summary>
    Private Shared m_Instance As frmPrint = Nothing

    ''' <summary>
    ''' The page number font height is subtracted from the usable page height in layout to keep
    ''' slots clear of the footer.
    ''' </summary>
    Private pageNoFont As Font
    Private uNameFont As Font
    Private footNoteFont As Font
    Private identifierFont As Font

    ''' <summary>
    ''' Slot size and gaps for panel layouts, set by CalcItemSizes; chat pages use their own
    ''' full-page size instead.
    ''' </summary>
    Private itemSize As Size
    Private verticalSpacing As Integer
    Private horizontalSpacing As Integer


    Friend Shared ReadOnly Property instance() As frmPrint
        Get
            Return m_Instance
        End Get
    End Property

    ''' <summary>
    ''' Handler for the main window's WindowsNeedClosing event; it goes through the Cancel button so
    ''' closing takes the same path as a user cancel.
    ''' </summary>
    Private Sub closewindow()
        btnCancel.PerformClick()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Validates the range, points PrintDoc at the chosen printer, builds the work list and prints.
    ''' The inner Try reports printing failures with a printer-check message, and the outer Try
    ''' reports setup failures. Invalid ranges and the no-printer case return early and leave the
    ''' form open; every other path closes it.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If Not isValidRanges() Then Return

        ' Cleared so the first sheet of this run counts the chat pages again.
        chatpagescalc = False
        Try
            If cbPrinters.SelectedItem = "No Printers Found" Then
                Log.WriteError("Error in Print: Clicked OK when no printers are installed")
                MessageBox.Show(My.Resources.jalsavan.NoPrintersFound, My.Resources.NordeDor, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If
            PrintDoc.PrinterSettings.PrinterName = CStr(cbPrinters.SelectedItem)
            ' Two stacked panels print portrait; one panel and the 2x2 grid print landscape.
            PrintDoc.DefaultPageSettings.Landscape = Not twoPanel.Checked

            ' Must run before Print, because it resets the cursor, the page number and the sheet
            ' total that the footer uses.
            getItemsToPrint()
            PrintDoc.PrinterSettings.Copies = Convert.ToInt16(numCopies.Value)
            Try
                ' Print raises PrintPage once per sheet until Print_Page sets HasMorePages to
                ' False.
                PrintDoc.Print()
            Catch ex As Exception
                Log.WriteException(ex)
                MessageBox.Show(Me, My.Resources.jalsavan.MakeSurePrinterIsOnWithPaper & vbCr & My.Resources.jalsavan.IfProblemPersistsContactAdministrator, My.Resources.NordeDor)
            End Try
        Catch ex As Exception
            Log.WriteException(ex)
            MessageBox.Show(Me, My.Resources.jalsavan.ErrorPrintingDocument & vbCr & My.Resources.jalsavan.makeSurePrinterIsInstalledCorrectly & vbCr & My.Resources.jalsavan.IfProblemPersistsContactAdministrator, My.Resources.NordeDor)
        End Try
        Me.Close()
    End Sub

    ''' <summary>
    ''' Applies only when Range is selected; for example From 5 To 3 is rejected, while 3 To 3
    ''' passes and prints one panel.
    ''' </summary>
    Private Function isValidRanges() As Boolean
        If Convert.ToInt32(numFrom.Value) > Convert.ToInt32(numTo.Value) And btnRange.Checked Then
            MessageBox.Show(Me, My.Resources.jalsavan.RangeOfPanelsIsInvalid & vbCr & My.Resources.jalsavan.NumberFromLessEqualToNumberTo, My.Resources.NordeDor)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Same setup as OK, but the document is shown in a maximized preview dialog. The preview can
    ''' run the document more than once, which works because HasMorePages rebuilds the list at the
    ''' end of each run. After the dialog closes, the chat continuation state is cleared so a later
    ''' OK starts from zero.
    ''' </summary>
    Private Sub btnPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreview.Click
        If Not isValidRanges() Then Return

        chatpagescalc = False
        Try
            If cbPrinters.SelectedItem = "No Printers Found" Then
                Log.WriteError("Error in Print: Clicked Preview when no printers are installed")
                MessageBox.Show(My.Resources.jalsavan.NoPrintersFound, My.Resources.NordeDor, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If

            PrintDoc.PrinterSettings.PrinterName = CStr(cbPrinters.SelectedItem)

            PrintDoc.DefaultPageSettings.Landscape = Not twoPanel.Checked
            ' A new preview dialog is made on every click and disposed after it closes.
            p = New PrintPreviewDialog
            getItemsToPrint()
            p.Document = PrintDoc
            p.Icon = mdiNORDEDOR.Instance.Icon
            p.WindowState = FormWindowState.Maximized
            p.ShowDialog()
            p.Dispose()

            'Cleanup window after preview has been closed/cancelled
            hasMoreChatpages = False
            lastChatIndex = 0
            lastChatIsSplit = False
            lastChatLineNumber = 0

        Catch ex As Exception
            MessageBox.Show(My.Resources.jalsavan.OperationCancelledByUser)
            p.DialogResult = Windows.Forms.DialogResult.Cancel
            Log.WriteException(ex)
        End Try
    End Sub

#Region "Update Radio Selection Status"
    ''' <summary>
    ''' From/To fields and labels are usable only when Range is the selected option.
    ''' </summary>
    Private Sub btnRange_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRange.CheckedChanged
        numFrom.Enabled = btnRange.Checked
        numTo.Enabled = btnRange.Checked
        lblFrom.Enabled = btnRange.Checked
        lblTo.Enabled = btnRange.Checked
    End Sub

    ''' <summary>
    ''' Each layout option shows its own sample panel so the user sees the chosen arrangement.
    ''' </summary>
    Private Sub fourPanel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fourPanel.CheckedChanged
        pnl4.Visible = fourPanel.Checked
    End Sub

    Private Sub twoPanel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles twoPanel.CheckedChanged
        pnl2.Visible = twoPanel.Checked
    End Sub

    Private Sub onePanel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles onePanel.CheckedChanged
        pnl1.Visible = onePanel.Checked
    End Sub
#End Region

    ''' <summary>
    ''' Draws one sheet: the header with date, title and user name, the footer with the page count,
    ''' then the items that fit the chosen layout. On the first sheet of a run it also adds the chat
    ''' page count to the total. Chat always gets a whole sheet to itself, and the panel loops stop
    ''' before it so it never shares a sheet with panels.
    ''' </summary>
    Private Sub Print_Page(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        If Not chatpagescalc Then
            ' The chat area is the margin box shifted down by the header gap, less 18 and 35 units
            ' and the page number height, which is the same height used when a chat sheet is
            ' drawn.
            totalPrintedPages += CalculateChatPages(e.Graphics, New Rectangle(e.MarginBounds.X, e.MarginBounds.Y + verticalSpacing, e.MarginBounds.Width, e.MarginBounds.Height - 18 - 35 - pageNoFont.Height))
            chatpagescalc = True
            hasMoreChatpages = False
            lastChatIndex = 0
            lastChatIsSplit = False
            lastChatLineNumber = 0
        End If

        ' Slot sizes depend on the layout and the margins, so they are recomputed for every sheet
        ' that holds panels.
        If Not TypeOf arrItemsToPrint(ItemsToPrintIndex).theItem Is NordeDorResizableChatListBox Then CalcItemSizes(e)

        Dim headerText As String = String.Format(My.Resources.welleto.PrintHeader, DateTime.Now.ToString("d"), NordeDorDoc.Text)
        Dim footer As String = String.Format(My.Resources.welleto.PagesPrintedOfTotal, printedPageNum, totalPrintedPages)

        ' The header box ends 10 units before the right-aligned user name so the two do not
        ' overlap; both sit 18 units below the page top.
        Dim headerRectF As New RectangleF(e.MarginBounds.Left, e.PageBounds.Top + 18, e.MarginBounds.Width - e.Graphics.MeasureString(txtUsername.Text, uNameFont).Width - 10, uNameFont.Height)
        Dim noClipFormat As New StringFormat(StringFormatFlags.NoClip)
        e.Graphics.DrawString(headerText, uNameFont, Brushes.Black, headerRectF, noClipFormat)
        e.Graphics.DrawString(txtUsername.Text, uNameFont, Brushes.Black, e.MarginBounds.Width + e.MarginBounds.X - e.Graphics.MeasureString(txtUsername.Text, uNameFont).Width, e.PageBounds.Top + 18)
        ' The footer is right-aligned to the margin edge, and its baseline box ends 35 units above
        ' the bottom of the page.
        e.Graphics.DrawString(footer, pageNoFont, Brushes.Black, e.MarginBounds.Width + e.MarginBounds.X - e.Graphics.MeasureString(footer, pageNoFont).Width, e.PageBounds.Height - e.Graphics.MeasureString(footer, pageNoFont).Height - 35)


        ' Chat always fills the whole usable area, whatever the layout.
        If ItemsToPrintIndex < arrItemsToPrint.Count Then
            If TypeOf arrItemsToPrint(ItemsToPrintIndex).theItem Is NordeDorResizableChatListBox Then
                Dim itemSize As New Size
                itemSize.Height = e.MarginBounds.Height - 18 - 35 - pageNoFont.Height
                itemSize.Width = e.MarginBounds.Width
                DrawItem(e.Graphics, arrItemsToPrint(ItemsToPrintIndex), NordeDorDoc.Inboxes.dScroll.InSession, e.MarginBounds.X, e.MarginBounds.Y + verticalSpacing, itemSize)
            ElseIf onePanel.Checked Then
                DrawItem(e.Graphics, arrItemsToPrint(ItemsToPrintIndex), NordeDorDoc.Inboxes.dScroll.InSession, e.MarginBounds.X, e.MarginBounds.Y + verticalSpacing, itemSize)
            ElseIf twoPanel.Checked Then
                ' Fills up to two stacked slots. The loop exits early when the list runs out or
                ' the next item is the chat, leaving the chat for the next sheet. The second slot
                ' starts one slot height plus one more gap below the first.
                For q As Integer = 1 To 2
                    If ItemsToPrintIndex >= arrItemsToPrint.Count Then Exit For
                    If Not arrItemsToPrint(ItemsToPrintIndex).theItem Is Nothing AndAlso TypeOf arrItemsToPrint(ItemsToPrintIndex).theItem Is NordeDorResizableChatListBox Then Exit For
                    Select Case q
                        Case 1
                            DrawItem(e.Graphics, arrItemsToPrint(ItemsToPrintIndex), NordeDorDoc.Inboxes.dScroll.InSession, e.MarginBounds.X, e.MarginBounds.Y + verticalSpacing, itemSize)
                        Case 2
                            DrawItem(e.Graphics, arrItemsToPrint(ItemsToPrintIndex), NordeDorDoc.Inboxes.dScroll.InSession, e.MarginBounds.X, e.MarginBounds.Y + 2 * verticalSpacing + itemSize.Height, itemSize)
                    End Select
                Next
            ElseIf fourPanel.Checked Then
                ' 2x2 grid with slots 1 and 2 on the top row and 3 and 4 below; a second column or
                ' row is offset by one slot size plus one gap. With 441x330 slots and 20-unit
                ' gaps, slot 4 sits at margin X+461, margin Y+370.
                For q As Integer = 1 To 4
                    If ItemsToPrintIndex >= arrItemsToPrint.Count Then Exit For
                    If Not arrItemsToPrint(ItemsToPrintIndex).theItem Is Nothing AndAlso TypeOf arrItemsToPrint(ItemsToPrintIndex).theItem Is NordeDorResizableChatListBox Then Exit For
                    Select Case q
                        Case 1
                            DrawItem(e.Graphics, arrItemsToPrint(ItemsToPrintIndex), NordeDorDoc.Inboxes.dScroll.InSession, e.MarginBounds.X, e.MarginBounds.Y + verticalSpacing, itemSize)
                        Case 2
                            DrawItem(e.Graphics, arrItemsToPrint(ItemsToPrintIndex), NordeDorDoc.Inboxes.dScroll.InSession, e.MarginBounds.X + horizontalSpacing + itemSize.Width, e.MarginBounds.Y + verticalSpacing, itemSize)
                        Case 3
                            DrawItem(e.Graphics, arrItemsToPrint(ItemsToPrintIndex), NordeDorDoc.Inboxes.dScroll.InSession, e.MarginBounds.X, e.MarginBounds.Y + 2 * verticalSpacing + itemSize.Height, itemSize)
                        Case 4
                            DrawItem(e.Graphics, arrItemsToPrint(ItemsToPrintIndex), NordeDorDoc.Inboxes.dScroll.InSession, e.MarginBounds.X + horizontalSpacing + itemSize.Width, e.MarginBounds.Y + 2 * verticalSpacing + itemSize.Height, itemSize)
                    End Select
                Next
            End If
        End If

        ' Ends the run and resets state, or moves to the next page number.
        e.HasMorePages = HasMorePages()


    End Sub

    ''' <summary>
    ''' Sizes the panel slots for the chosen layout: one panel, two stacked, or four in a 2x2 grid,
    ''' each keeping a panel's 4:3 shape (1024 x 768) inside the margins, below a 20-unit gap that
    ''' leaves room for the label drawn 15 units above each slot, and above the page number line.
    ''' </summary>
    Private Sub CalcItemSizes(ByVal e As PrintPageEventArgs)
        Dim rows As Integer = If(onePanel.Checked, 1, 2)
        Dim cols As Integer = If(fourPanel.Checked, 2, 1)
        verticalSpacing = 20
        horizontalSpacing = 20
        Dim availWidth As Integer = (e.MarginBounds.Width - (cols - 1) * horizontalSpacing) \ cols
        Dim availHeight As Integer = (e.MarginBounds.Height - 35 - pageNoFont.Height - rows * verticalSpacing) \ rows
        ' Example for four panels with 1000x750 margins and a page number font 13 high: the
        ' available width is (1000-20)\2=490 and the available height is (750-35-13-40)\2=331. The
        ' width is min(490, 331*4\3=441)=441, so the slot is 441x330.
        Dim width As Integer = Math.Min(availWidth, availHeight * 4 \ 3)
        itemSize = New Size(width, width * 3 \ 4)
    End Sub

    ''' <summary>
    ''' Draws the item under the cursor into one slot and moves the cursor forward. The branch is
    ''' chosen by the type of the current list entry, which is the same object the callers pass as
    ''' itp. Pages and margins are rendered to image files and scaled into the slot; strings are
    ''' drawn as text. The chat item advances only once PrintChatList reports nothing left.
    ''' </summary>
    Private Sub DrawItem(ByRef g As Graphics, ByVal itp As ItemToPrint, ByVal inSession As Boolean, ByVal x As Integer, ByVal y As Integer, ByVal itemSize As Size)
        If TypeOf arrItemsToPrint(ItemsToPrintIndex).theItem Is Page Then
            Dim thisPage As Page = CType(arrItemsToPrint(ItemsToPrintIndex).theItem, Page)
            Dim filename As String = box.createImageFromPage(thisPage, itp.pageNumber, Guid.Empty, Guid.Empty, True)

            ' Prep the bitmap and make sure it's disposed
            Dim bmp As Bitmap
            bmp = Bitmap.FromFile(filename)
            ' A 24bpp copy is drawn so the file-backed bitmap can be disposed first; a bitmap
            ' loaded from a file keeps that file open until it is disposed.
            Dim clone As Image = bmp.Clone(New Rectangle(0, 0, bmp.Width, bmp.Height), Drawing.Imaging.PixelFormat.Format24bppRgb)

            bmp.Dispose()
            bmp = Nothing

            g.DrawImage(clone, x, y, itemSize.Width, itemSize.Height)
            ' The label sits 15 units above the slot, inside the vertical gap CalcItemSizes leaves
            ' for it.
            g.DrawString("Panel " & itp.pageNumber, identifierFont, Brushes.Black, x, y - 15)
            ItemsToPrintIndex += 1
            clone.Dispose()
            clone = Nothing
            Using borderPen As New Pen(Color.Black, 0.5)
                ' The border is drawn one unit smaller so its right and bottom edges stay inside
                ' the slot.
                g.DrawRectangle(borderPen, New Rectangle(x, y, itemSize.Width - 1, itemSize.Height - 1))
            End Using
        ElseIf TypeOf arrItemsToPrint(ItemsToPrintIndex).theItem Is Margin Then
            Dim thisMargin As Margin = CType(itp.theItem, Margin)
            ' The margin's contents and background are wrapped in a temporary Page so the same
            ' renderer can produce its image.
            Dim thisPage As New Page(thisMargin.iList, thisMargin.TextModeContentsPart, thisMargin.TextModeContentsMod, thisMargin.TextModeContentsPartXaml, thisMargin.TextModeContentsModXaml, thisMargin.Background)
            Dim filename As String = box.createImageFromPage(thisPage, itp.pageNumber, Guid.Empty, Guid.Empty, True)
            Dim bmp As Bitmap = Bitmap.FromFile(filename)
            g.DrawImage(bmp, x, y, itemSize.Width, itemSize.Height)
            g.DrawString("Private Freehand " & itp.pageNumber, identifierFont, Brushes.Black, x, y - 15)
            ItemsToPrintIndex += 1
            bmp.Dispose()
            Using borderPen As New Pen(Color.Black, 0.5)
                g.DrawRectangle(borderPen, New Rectangle(x, y, itemSize.Width - 1, itemSize.Height - 1))
            End Using
        ElseIf TypeOf arrItemsToPrint(ItemsToPrintIndex).theItem Is NordeDorResizableChatListBox Then
            Dim chatBounds As Rectangle = New Rectangle(x, y, itemSize.Width, itemSize.Height)
            ' The chat uses the full bounds; the continuation values let a long chat spread over
            ' several sheets.
            hasMoreChatpages = DirectCast(arrItemsToPrint(ItemsToPrintIndex).theItem, NordeDorResizableChatListBox).PrintChatList(g, chatBounds,
                                                                                              txtUsername.Text, lastChatIndex, lastChatIsSplit, lastChatLineNumber)
            If Not hasMoreChatpages Then
                ItemsToPrintIndex += 1
            End If
        Else
            ' NoClip lets long text run past the slot instead of being cut at its edges.
            Dim textRect As RectangleF = New RectangleF(x, y, itemSize.Width, itemSize.Height)
            Dim noClipFormat As New StringFormat(StringFormatFlags.NoClip)
            g.DrawString(CType(itp.theItem, String), footNoteFont, Brushes.Black, textRect, noClipFormat)
            g.DrawString("Private Keyboard " & itp.pageNumber, identifierFont, Brushes.Black, x, y - 15)
            ItemsToPrintIndex += 1
        End If
    End Sub

    ''' <summary>
    ''' At the end of the list it restores every run field and rebuilds the work list, then returns
    ''' False. Without this reset, a second run of the same document (for example printing from the
    ''' preview) would start at the end of the list with an old page count. Otherwise it raises the
    ''' page number and returns True.
    ''' </summary>
    Private Function HasMorePages() As Boolean
        If ItemsToPrintIndex >= arrItemsToPrint.Count Then
            ItemsToPrintIndex = 0
            printedPageNum = 1
            chatpagescalc = False
            hasMoreChatpages = False
            lastChatIndex = 0
            lastChatIsSplit = False
            lastChatLineNumber = 0
            getItemsToPrint()
            Return False
        Else
            printedPageNum += 1
            Return True
        End If
    End Function

    ''' <summary>
    ''' Rebuilds the work list from the current options. Each page in the chosen span is added with
    ''' its one-based number, followed by its margin when margins are requested and that margin is
    ''' not empty. The chat is appended last when requested and it has something to print. Then the
    ''' sheet total for the panels is set.
    ''' </summary>
    Private Sub getItemsToPrint()
        arrItemsToPrint = New List(Of ItemToPrint)
        Dim i As Integer
        Dim hasChatBox As Boolean = False

        ItemsToPrintIndex = 0
        i = 0

        If btnAll.Checked Then
            for i = 1 to NordeDorDoc.Inboxes.dScroll.Book.Count()
                arrItemsToPrint.Add(new ItemToPrint(NordeDorDoc.Inboxes.dScroll.Book.GetPages(i), i))
                If cbMargins.Checked AndAlso NordeDorDoc.Inboxes.dScroll.Book.GetPages(i).margin IsNot Nothing AndAlso Not NordeDorDoc.Inboxes.dScroll.Book.GetPages(i).margin.IsEmpty Then
                    arrItemsToPrint.Add(New ItemToPrint(NordeDorDoc.Inboxes.dScroll.Book.GetPages(i).margin, i))
                End If
            Next
        ElseIf btnRange.Checked Then
            For i = Convert.ToInt32(numFrom.Value) To Convert.ToInt32(numTo.Value)
                arrItemsToPrint.Add(New ItemToPrint(NordeDorDoc.Inboxes.dScroll.Book.GetPages(i), i))
                If cbMargins.Checked AndAlso NordeDorDoc.Inboxes.dScroll.Book.GetPages(i).margin IsNot Nothing AndAlso Not NordeDorDoc.Inboxes.dScroll.Book.GetPages(i).margin.IsEmpty Then
                    arrItemsToPrint.Add(New ItemToPrint(NordeDorDoc.Inboxes.dScroll.Book.GetPages(i).margin, i))
                End If
            Next
        End If

        If cbChat.Checked AndAlso NordeDorDoc.ChatControl.ChatListBox.ContainsPrintItems Then
            ' The chat goes last so that all panels print first and the chat pages follow.
            arrItemsToPrint.Add(New ItemToPrint(NordeDorDoc.ChatControl.ChatListBox, i + 1))
            hasChatBox = True
        Else
            hasChatBox = False
        End If

        'Update the number of pages we're going to print
        If fourPanel.Checked Then
            If hasChatBox Then
                If (arrItemsToPrint.Count - 1) Mod 4 <> 0 Then
                    totalPrintedPages = CType(Math.Floor(CType(arrItemsToPrint.Count - 1, Double) / CType(4, Double)) + 1, Integer)
                Else
                    totalPrintedPages = CType(CType(arrItemsToPrint.Count - 1, Double) / CType(4, Double), Integer)
                End If
            Else
                If arrItemsToPrint.Count Mod 4 <> 0 Then
                    totalPrintedPages = CType(Math.Floor(CType(arrItemsToPrint.Count, Double) / CType(4, Double)) + 1, Integer)
                Else
                    totalPrintedPages = CType(CType(arrItemsToPrint.Count, Double) / CType(4, Double), Integer)
                End If
            End If
        ElseIf twoPanel.Checked Then
            If hasChatBox Then
                If (arrItemsToPrint.Count - 1) Mod 2 <> 0 Then
                    totalPrintedPages = CType(Math.Floor(CType(arrItemsToPrint.Count - 1, Double) / CType(2, Double)) + 1, Integer)
                Else
                    totalPrintedPages = CType(CType(arrItemsToPrint.Count - 1, Double) / CType(2, Double), Integer)
                End If
            Else
                If arrItemsToPrint.Count Mod 2 <> 0 Then
                    totalPrintedPages = CType(Math.Floor(CType(arrItemsToPrint.Count, Double) / CType(2, Double)) + 1, Integer)
                Else
                    totalPrintedPages = CType(CType(arrItemsToPrint.Count, Double) / CType(2, Double), Integer)
                End If
            End If
        ElseIf onePanel.Checked Then
            If hasChatBox Then
                totalPrintedPages = arrItemsToPrint.Count - 1
            Else
                totalPrintedPages = arrItemsToPrint.Count
            End If
        End If

        ' Each rebuilt list starts numbering from sheet 1.
        printedPageNum = 1
    End Sub

    ''' <summary>
    ''' Clears the status, type and location labels, then looks through local and connected queues
    ''' for one whose full name matches. A match gets the status text, driver name and location,
    ''' with the port name used when the location is blank. If no queue matches or the lookup
    ''' throws, the labels stay empty and the error is logged.
    ''' </summary>
    Private Sub updatePrinterStatus(ByVal strDefaultPrinter As String)
        'Get real-time information on the printer
        lblStatus.Text = ""
        lblType.Text = ""
        lblWhere.Text = ""

        Try
            Dim localQueueTypeArray As EnumeratedPrintQueueTypes() = {EnumeratedPrintQueueTypes.Local, EnumeratedPrintQueueTypes.Connections}
            Using printServer As New LocalPrintServer(PrintSystemDesiredAccess.EnumerateServer), queueCollection As PrintQueueCollection = printServer.GetPrintQueues(localQueueTypeArray)

            Dim pq As System.Printing.PrintQueue
            For Each pq In queueCollection
                If pq.FullName = strDefaultPrinter Then
                    pq.Refresh()
                    ' QueueStatus is a flags value, so each Case tests one flag in turn and the
                    ' first flag that is set decides the text shown.
                    Select Case True
                        Case pq.QueueStatus = PrintQueueStatus.None
                            lblStatus.Text = My.Resources.welleto.Idle
                        Case (pq.QueueStatus And PrintQueueStatus.Busy) <> PrintQueueStatus.None
                            lblStatus.Text = My.Resources.welleto.Busy
                        Case (pq.QueueStatus And PrintQueueStatus.TonerLow) <> PrintQueueStatus.None
                            lblStatus.Text = My.Resources.welleto.LowInk
                        Case (pq.QueueStatus And PrintQueueStatus.NoToner) <> PrintQueueStatus.None
                            lblStatus.Text = My.Resources.welleto.InkEmpty
                        Case (pq.QueueStatus And PrintQueueStatus.PaperOut) <> PrintQueueStatus.None
                            ' Picks the singular or plural resource by the number of jobs waiting
                            ' in the queue.
                            If pq.NumberOfJobs = 1 Then
                                lblStatus.Text = String.Format(My.Resources.welleto.OutOfPaperOne, Convert.ToString(pq.NumberOfJobs))
                            Else
                                lblStatus.Text = String.Format(My.Resources.welleto.OutOfPaperMany, Convert.ToString(pq.NumberOfJobs))
                            End If
                        Case (pq.QueueStatus And PrintQueueStatus.Offline) <> PrintQueueStatus.None
                            lblStatus.Text = My.Resources.Offline
                        Case (pq.QueueStatus And PrintQueueStatus.Paused) <> PrintQueueStatus.None
                            lblStatus.Text = My.Resources.welleto.Paused
                        Case (pq.QueueStatus And PrintQueueStatus.Error) <> PrintQueueStatus.None
                            lblStatus.Text = My.Resources.welleto.PrinterError
                        Case (pq.QueueStatus And PrintQueueStatus.NotAvailable) <> PrintQueueStatus.None
                            lblStatus.Text = My.Resources.welleto.PrinterNotAvailable
                        Case Else
                            lblStatus.Text = My.Resources.welleto.Idle
                    End Select
                    lblType.Text = pq.QueueDriver.Name
                    lblWhere.Text = pq.Location
                    If lblWhere.Text = String.Empty Then
                        lblWhere.Text = pq.QueuePort.Name
                    End If
                    Return
                End If
            Next
            End Using
        Catch ex As Exception
            Log.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Registers the instance and captures the active document, then reads the default printer name
    ''' from a new PrintDocument's settings. If printers are installed, it selects the default and
    ''' sets the range limits and the initial range. It also creates PrintDoc, the renderer and the
    ''' fonts, and sets the user name. Otherwise it shows a placeholder entry and disables printing.
    ''' </summary>
    Private Sub frmPrint_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim localPrinters As PrinterSettings.StringCollection = Nothing
        m_Instance = Me
        NordeDorDoc = CType(mdiNORDEDOR.Instance.ActiveMdiChild, frmDocument)

        Dim pd As New System.Drawing.Printing.PrintDocument
        Dim defaultPtr As String = pd.PrinterSettings.PrinterName
        pd = Nothing

        'Query user list of available printers
        localPrinters = Nothing
        Try
            localPrinters = PrinterSettings.InstalledPrinters
        Catch ex As Exception
            Log.WriteException(ex)
        End Try

        If localPrinters IsNot Nothing Then
            For Each Printer As String In localPrinters
                cbPrinters.Items.Add(Printer)
            Next
        End If

        If cbPrinters.Items.Count > 0 Then
            ' IndexOf returns -1 when the default printer is not in the list, which leaves the box
            ' with no selection.
            cbPrinters.SelectedIndex = cbPrinters.Items.IndexOf(defaultPtr)
            updatePrinterStatus(defaultPtr)

            numFrom.Maximum = NordeDorDoc.Inboxes.dScroll.LastPageWithData
            numTo.Maximum = NordeDorDoc.Inboxes.dScroll.LastPageWithData


            ' A maximum of 0 means no page holds data, so both print buttons are disabled.
            If numTo.Maximum = 0 Then
                MessageBox.Show(Me, My.Resources.jalsavan.NoPagesContainingDataToPrint, My.Resources.NordeDor)
                btnOK.Enabled = False
                btnPreview.Enabled = False
            Else
                ' The initial range is the active page, pulled back to the last page with data
                ' when the active page is past it.
                If NordeDorDoc.Inboxes.dScroll.activePage > NordeDorDoc.Inboxes.dScroll.LastPageWithData Then
                    numFrom.Value = NordeDorDoc.Inboxes.dScroll.LastPageWithData
                    numTo.Value = NordeDorDoc.Inboxes.dScroll.LastPageWithData
                Else
                    numFrom.Value = NordeDorDoc.Inboxes.dScroll.activePage
                    numTo.Value = NordeDorDoc.Inboxes.dScroll.activePage
                End If
            End If
            PrintDoc = New PrintDocument()
            PrintDoc.PrinterSettings.PrinterName = CStr(cbPrinters.SelectedItem)
            box = New NordeDor.ElviLio.Controls.PrintBox(NordeDorDoc.Inboxes.ShowUserIDs, 100)
            AddHandler PrintDoc.PrintPage, AddressOf Print_Page
            pageNoFont = New Font("Microsoft Sans Serif", 8)
            uNameFont = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
            footNoteFont = New Font("Microsoft Sans Serif", 10)
            identifierFont = New Font("Microsoft Sans Serif", 8)
            ' Uses the signed-on user's ID when connected, and the operating system account name
            ' otherwise.
            If ServerCon.SignedOn Then
                txtUsername.Text = ServerCon.User.strUserID
            Else
                txtUsername.Text = Environment.UserName
            End If
        Else
            ' OK and Preview compare against this exact text to detect that no printers are
            ' installed.
            cbPrinters.Items.Add("No Printers Found")
            cbPrinters.SelectedIndex = 0
            btnOK.Enabled = False
            btnPreview.Enabled = False
        End If

        ' Removed again in Closing, so a closed dialog no longer reacts to the main window's
        ' event.
        AddHandler mdiNORDEDOR.Instance.WindowsNeedClosing, AddressOf closewindow
    End Sub

    ''' <summary>
    ''' Unhooks the close request, disposes PrintDoc when it was created, and clears the instance so
    ''' instance reports no open dialog.
    ''' </summary>
    Private Sub frmPrint_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        RemoveHandler mdiNORDEDOR.Instance.WindowsNeedClosing, AddressOf closewindow

        If PrintDoc IsNot Nothing Then
            PrintDoc.Dispose()
        End If
        arrItemsToPrint = Nothing
        Me.Owner = Nothing
        m_Instance = Nothing
    End Sub

    'Returns the No. of pages required by a particular NordeDorResizableChatListBox
    Private Function CalculateChatPages(ByVal grfx As Graphics, ByVal rect As Rectangle) As Integer
        ' Uses the same conditions as getItemsToPrint, so chat pages are counted only when a chat
        ' entry was actually queued.
        If cbChat.Checked AndAlso NordeDorDoc.ChatControl.ChatListBox IsNot Nothing Then
            If NordeDorDoc.ChatControl.ChatListBox.ContainsPrintItems Then
                Return NordeDorDoc.ChatControl.ChatListBox.calculatePages(grfx, rect)
            Else
                Return 0
            End If
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Refreshes the status labels for the printer picked in the drop-down, using its shown name.
    ''' </summary>
    Private Sub cbPrinters_DropDownClosed(sender As Object, e As EventArgs) Handles cbPrinters.DropDownClosed
        updatePrinterStatus(cbPrinters.Text)
    End Sub
End Class
