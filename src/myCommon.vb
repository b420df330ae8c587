Imports Microsoft.Win32
Public Module myCommon

    Friend Const myUC As Integer = &H12BE360
    ''' <summary>
    ''' Module members are shared, so every control reads the same value.
    ''' </summary>
    Public BizCtrlsUC As Integer
    Public BizCtrlsUILang As String

End Module
