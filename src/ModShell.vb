Option Explicit On

' 代替: Microsoft.VisualBasic.Interaction.Shell の最小限の置き換え (Mono では「\」区切りのパスで起動した
' プログラムが自分のフォルダーを取り違え、SK5009.exe が部品を読めない。区切りをこの環境のものに直して渡す)
Module ModShell

    Public Function Shell(ByVal PathName As String, Optional ByVal Style As AppWinStyle = AppWinStyle.MinimizedFocus, Optional ByVal Wait As Boolean = False, Optional ByVal Timeout As Integer = -1) As Integer
        ' Every backslash is replaced, arguments included. Style, Wait and Timeout pass through
        ' unchanged, and on Windows the string is left as it is.
        Return Interaction.Shell(PathName.Replace("\"c, IO.Path.DirectorySeparatorChar), Style, Wait, Timeout)
    End Function

End Module
