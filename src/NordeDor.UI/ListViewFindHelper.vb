''' <summary>
''' Carries a Guid and a shared flag as public fields.
''' </summary>
Public Class ListViewFindHelper
    Public dclassID As Guid = Guid.Empty
    Public isShared As Boolean = False
    ''' <summary>
    ''' Leaves the defaults: Guid.Empty and False.
    ''' </summary>
    Sub New()

    End Sub
    Sub New(ByVal dclassidIn As Guid, ByVal isSharedIn As Boolean)
        dclassID = dclassidIn
        isShared = isSharedIn
    End Sub
End Class
