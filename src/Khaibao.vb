' Reads the server, login and database settings from Config.ini in the startup folder into shared
' fields, then runs a SQL script file through the osql command-line tool using those settings.
' GetSystemInfo must run before ThucthiSQLFile, because the command line is built from the fields
' it fills, and sOutPutFile must also be set.
Option Strict Off
Option Explicit On 

Module Khaibao
    Public objServer As SQLDMO.SQLServer = New SQLDMO.SQLServer
    Public strBackupDevice As String
    Public strAppPath As String
    Public sNgonNgu As String
    Public sServer, sDatabase, sUID, sPwd As String
    Public iNamLamViec As Integer
    Public blnKetNoi As Boolean = False
    Public mTuDien As New GeneralObject.TuDien("", "VN")
    Public myProgress As New TVProgressForm()
    Public Sub GetSystemInfo()
        FileOpen(1, Application.StartupPath + "\Config.ini", OpenMode.Input)
        Dim iChar As Integer, sName As String, strTemp As String
        While Not EOF(1)
            strTemp = LineInput(1)
            ' Each line is split at its first "=". For example, "SERVER=abc" gives iChar 7, so the
            ' name is "SERVER" and the value is "abc". Lines without "=" are skipped, and a
            ' repeated key keeps its last value.
            iChar = InStr(1, strTemp, "=")
            If iChar > 0 Then
                sName = strTemp.Substring(0, iChar - 1)
                strTemp = strTemp.Substring(iChar)
                Select Case UCase(sName)
                    Case "SERVER" : sServer = strTemp
                    Case "UID" : sUID = strTemp
                    Case "PWD" : sPwd = strTemp
                    Case "DATABASE" : sDatabase = strTemp
                End Select
            End If
        End While
        FileClose(1)
    End Sub
    Public sTempPath As String = "C:\temp\"
    Public sTempFile As String
    Public sOutPutFile As String
    Private Function QuoteArg(ByVal sValue As String) As String
        ' For example, the value a"b becomes "a\"b".
        Return """" & Replace(sValue, """", "\""") & """"
    End Function
    Public Sub ThucthiSQLFile(ByVal sSQLFile As String, ByVal sDatabaseName As String)
        Dim sCommandLine As String
        Try
            sCommandLine = "osql -S " & QuoteArg(sServer) & " -U " & QuoteArg(sUID) & " -P " & QuoteArg(sPwd) & " -d " & QuoteArg(sDatabaseName) & " -i " & QuoteArg(sSQLFile) & " -o" & QuoteArg(sOutPutFile)
            ' Waits until osql exits. A failure to start it is shown in a message box and is not
            ' rethrown.
            Shell(sCommandLine, AppWinStyle.Hide, True)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
End Module
