''' <summary>
''' Password form modes. Normal is value 0, so it is the default.
''' </summary>
Public Enum frmChangePasswordTypes
    Normal
    MustChangePassword
End Enum
