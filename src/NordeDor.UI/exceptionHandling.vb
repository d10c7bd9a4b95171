' Routes unhandled exceptions from the AppDomain, WinForms threads, the VB application framework
' and the WPF dispatcher into one decision function. Each handler passes the exception to
' handleThisException, which returns True only when the process should end, and then calls
' Environment.Exit(-1) itself. The decision function recognises several known framework faults by
' message text and stack trace, logs them and lets the application continue. Any other exception
' opens the error report dialog, and the user's choice there decides whether to exit.
Imports System
Imports System.Windows.Forms
Imports System.Diagnostics
Imports System.Threading
Imports System.Windows.Threading

Public Class exceptionHandling


    Public Shared Sub OnUnhandledException(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)

        ' ExceptionObject is typed Object, so it is cast before being passed on.
        If handleThisException(CType(e.ExceptionObject, Exception)) = True Then
            Environment.Exit(-1)
        End If

    End Sub


    Public Shared Sub OnThreadException(ByVal sender As Object, ByVal e As ThreadExceptionEventArgs)
        If handleThisException(e.Exception) = True Then
            Environment.Exit(-1)
        End If

    End Sub


    Public Shared Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs)
        ' ExitApplication is set from the same result, but the explicit Exit below ends the
        ' process without waiting for the framework to act on it.
        e.ExitApplication = handleThisException(e.Exception)
        If e.ExitApplication Then Environment.Exit(-1)
    End Sub

    Public Shared Sub OnDispatcherException(sender As Object, e As DispatcherUnhandledExceptionEventArgs)
        ' Handled is the inverse of the exit decision, so an ignored or recovered exception keeps
        ' the dispatcher running.
        e.Handled = Not handleThisException(e.Exception)
        If Not e.Handled Then Environment.Exit(-1)
    End Sub

    ''' <summary>
    ''' Returns False for every recognised case, so the callers keep the application alive. Returns
    ''' True only when the report dialog's closeNordeDor flag is set, or when handling itself
    ''' throws.
    ''' </summary>
    Private Shared Function handleThisException(ByVal ex As Exception) As Boolean
        Dim retval As Boolean = False
        Try
            ' Recognition is by substring of the message text, not by exception type.
            If ex.Message.Contains("BufferedGraphicsContext cannot be disposed of because a buffer operation is currently in progress.") Then
                '0913-2212 Continuing from exception on buffer operations (tray screen save), do not need application to exit in this case.
                Try
                    ' The inner Try swallows any failure in the collection, dialog or logging, so
                    ' retval stays False and the application continues.
                    System.GC.Collect()
                    MessageBox.Show(My.Resources.rallevel.GraphicsErrorRecover, My.Resources.rallevel.NordeDorError, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    NordeDor.Common.Log.WriteException(ex)
                Catch
                End Try
            ElseIf ex.Message.Contains("The RPC server is unavailable") AndAlso ex.Message.Contains("System.Drawing.Printing") Then
                ' Both substrings are required: an RPC failure is only treated as a printer
                ' problem when the message also names System.Drawing.Printing.
                Try
                    System.GC.Collect()
                    MessageBox.Show(My.Resources.rallevel.PrinterUnavailable, My.Resources.rallevel.NordeDorError, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    NordeDor.Common.Log.WriteException(ex)
                Catch
                End Try
            ElseIf ex.Message.Contains("This single-instance application could not connect to the original instance.") Then
                ' The command-line arguments are copied to an array and joined with single spaces,
                ' for example "a b". No dialog is shown, and retval stays False.
                NordeDor.Common.Log.WriteFormatted("SINGLE INSTANCE EXCEPTION", _
                                                 String.Format("A signle-instance application exception has occurred. " & _
                                                                "This instance of the NordeDor Client will silently close. " & _
                                                                "CmdLine Args: {0}", String.Join(" ", New System.Collections.Generic.List(Of String)(My.Application.CommandLineArgs).ToArray())))
                NordeDor.Common.Log.WriteException(ex)
            ElseIf TypeOf ex Is ArgumentException AndAlso ex.Message = "Width must be non-negative." AndAlso _
                   ex.StackTrace.StartsWith("   at System.Windows.Rect.set_Width(Double value)" & Environment.NewLine & "   at MS.Internal.PtsHost.TextParaClient.RectanglesFromDcpRangeOfSimpleLine" & _
                    "(Int32 dcpRangeStart, Int32 cchRange, Double lineTopSpace, Double lineRightSpace, FSLINEDESCRIPTIONSINGLE& lineDesc, Int32 lineIndex, Rect visibleRect)") AndAlso _
                    Not ex.StackTrace.Contains(My.Resources.Resources.NordeDor) Then 'Use this case to account for updated/different .NET versions
                ' Reached only when the stack trace lacks the NordeDor resource text, so a
                ' matching exception that also passes through this application's code still gets
                ' the report dialog.
                NordeDor.Common.Log.WriteException(ex)
                ' Like the two cases below, this logs the exception and then a fixed note, and
                ' returns False without any user-facing message.
                NordeDor.Common.Log.WriteError("Ignoring uncaught exception")
            ElseIf (TypeOf ex Is DivideByZeroException OrElse ex.Message = "Attempted to divide by zero.") _
                        AndAlso ex.StackTrace.Contains("MS.Win32.Penimc.UnsafeNativeMethods.GetPenEventMultiple") AndAlso Not _
                        ex.StackTrace.Contains(My.Resources.Resources.NordeDor) Then
                ' Matches either by exception type or by the exact message, and only when the
                ' stack passes through the pen input native call.
                NordeDor.Common.Log.WriteException(ex)
                NordeDor.Common.Log.WriteError("Ignoring uncaught exception")
            ElseIf TypeOf ex Is NullReferenceException AndAlso ex.StackTrace.Contains("at MS.Internal.Ink.InkCollectionBehavior.StylusInputContinue(StylusPointCollection stylusPoints, " & _
                                                        "Boolean userInitiated)") AndAlso Not ex.StackTrace.Contains(My.Resources.Resources.NordeDor) Then
                NordeDor.Common.Log.WriteException(ex)
                NordeDor.Common.Log.WriteError("Ignoring uncaught exception")
            Else
                ' ShowDialog blocks until the user closes the report, and the flag is read only
                ' after that.
                Dim errorReport As New frmErrorReport(ex)
                errorReport.ShowDialog()
                ' The shared closeNordeDor flag is read after the modal dialog returns, so it
                ' holds the user's choice.
                If frmErrorReport.closeNordeDor Then
                    retval = True
                End If
            End If
        Catch exAlt As Exception
            ' Fallback when handling throws: shows the original exception first, then the
            ' handler's own exception, both owned by the main window instance.
            System.Windows.Forms.MessageBox.Show(mdiNORDEDOR.Instance, ex.ToString & vbCr & ex.StackTrace.ToString, My.Resources.Resources.ErrorMsg)
            System.Windows.Forms.MessageBox.Show(mdiNORDEDOR.Instance, exAlt.ToString & vbCr & exAlt.StackTrace.ToString, My.Resources.Resources.ErrorMsg)
            retval = True
        End Try
        Return retval
    End Function

End Class
