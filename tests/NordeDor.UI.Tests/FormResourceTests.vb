Imports System.Reflection
Imports System.Runtime.Serialization
Imports NordeDor.UI

''' <summary>
''' Every form and control of the client whose class loads under Mono (no WPF field) runs its
''' InitializeComponent, which reads the class's .resx and My.Resources.
''' </summary>
Public Class FormResourceTests

    Private Const AnyInstance As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public

    ''' <summary>
    ''' A failure that comes from reading resources: a missing .resources, or one thrown while a
    ''' value read from them is applied.
    ''' </summary>
    Private Shared Function FromResources(ByVal ex As Exception) As Boolean
        While ex IsNot Nothing
            If TypeOf ex Is Resources.MissingManifestResourceException OrElse
               (ex.StackTrace IsNot Nothing AndAlso (ex.StackTrace.Contains("System.Resources.") OrElse ex.StackTrace.Contains("ApplyResources"))) Then Return True
            ex = ex.InnerException
        End While
        Return False
    End Function

    <Fact>
    Public Sub EveryLoadableForm_BuildsFromItsResources()
        Dim types As Type()
        Try
            types = GetType(ServerCon).Assembly.GetTypes()
        Catch ex As ReflectionTypeLoadException
            types = ex.Types.Where(Function(t) t IsNot Nothing).ToArray()
        End Try
        Dim built As New List(Of String), failed As New List(Of String)
        For Each t As Type In types
            Dim form As Control
            Dim init As MethodInfo
            Try
                If t.IsAbstract OrElse Not GetType(Control).IsAssignableFrom(t) Then Continue For
                init = t.GetMethod("InitializeComponent", AnyInstance Or BindingFlags.DeclaredOnly, Nothing, Type.EmptyTypes, Nothing)
                If init Is Nothing Then Continue For
                form = DirectCast(FormatterServices.GetUninitializedObject(t), Control)
            Catch ex As TypeLoadException
                Continue For ' a WPF field: the class does not load here
            End Try
            ' The base class is built as the form's own constructor builds it; the rest of that
            ' constructor needs the running client, so only InitializeComponent follows.
            Try
                t.BaseType.GetConstructor(AnyInstance, Nothing, Type.EmptyTypes, Nothing).Invoke(form, Nothing)
                init.Invoke(form, Nothing)
                built.Add(t.Name)
            Catch ex As Exception
                If FromResources(ex) Then failed.Add(t.Name & ": " & If(ex.InnerException, ex).Message)
            Finally
                Try
                    form.Dispose()
                Catch
                End Try
            End Try
        Next
        Assert.Empty(failed)
        Assert.Contains("frmErrorReport", built)
        Assert.Contains("frmMonitor2", built)
        Assert.True(built.Count > 50, String.Join(", ", built))
    End Sub

End Class
