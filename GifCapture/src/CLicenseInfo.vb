''' <summary>
''' Fixed license code, 30-day trial length and temp file name.
''' </summary>
Public Class CLicenseInfo
    Public Const C_LICENSE_CODE As String = "LICENSE_CODE_PLACEHOLDER"
    Public Const C_LICENSE_TRIAL_DAY As Integer = 30
    Public Const C_TEMP_FILENAME As String = "432BD82C-1127-4C89-BFE6-5CE24A7B5EBB"

End Class
