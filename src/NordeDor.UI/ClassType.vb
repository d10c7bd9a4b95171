''' <summary>
''' Groups the fields of one class entry: a Guid id, full and short names and descriptions, numeric
''' and blocked fields, and a ClassType that marks it CURRENT or PREVIOUS.
''' </summary>
Friend Structure ClassInfo
    Public dclassid As Guid
    Public fullClassName As String
    Public shortClassName As String
    Public fullDescription As String
    Public shortDescription As String
    Public dclassusertypeid As Integer
    Public insession As Integer
    Public blocked As Boolean
    Public classType As ClassType
End Structure

Friend Enum ClassType
    CURRENT
    PREVIOUS
End Enum
