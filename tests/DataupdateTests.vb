' Khaibao's settings and temp files are shared by all tests, so they run one at a time. Mono's
' MONO_IOMAP maps sTempPath to C:/temp under the working folder, but creates no folder, so the
' tests make it there, as the start command does.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class KhaibaoTests
    <Fact>
    Public Sub GetSystemInfoReadsConfigIniBesideTheProgram()
        Dim sConfig As String = Path.Combine(Application.StartupPath, "Config.ini")
        File.WriteAllLines(sConfig, {"server=first", "Server=ServerName", "UID=sa", " UID=spaced",
                                     "DATABASE", "PWD=a=b", "DATABASE=KeToan"})
        Try
            GetSystemInfo()
        Finally
            File.Delete(sConfig)
        End Try
        Assert.Equal("ServerName", sServer)
        Assert.Equal("sa", sUID)
        Assert.Equal("a=b", sPwd)
        Assert.Equal("KeToan", sDatabase)
    End Sub

    <Fact>
    Public Sub ThucthiSQLFileEscapesDoubleQuotes()
        Directory.CreateDirectory("C:/temp")
        sServer = "ServerName" : sUID = "sa" : sPwd = "p"
        sOutPutFile = sTempPath & "quote_report.txt"
        File.Delete(sOutPutFile)
        File.WriteAllText(sTempPath & "quote.sql", "select 1")
        ThucthiSQLFile(sTempPath & "quote.sql", "Ke""Toan")
        Assert.Equal("osql: server ServerName, login sa, database Ke""Toan", File.ReadAllLines(sOutPutFile)(0))
    End Sub
End Class

Public Class ChuyennamLamViecTests
    <Fact>
    Public Sub Thutuc_ChuyenNamLamViecInstallsTheProcedureOnTheDatabase()
        Directory.CreateDirectory("C:/temp")
        sServer = "ServerName" : sUID = "sa" : sPwd = "p"
        File.Delete(sTempPath & "sp_TruyenDuLieunamDuocChon_report.txt")
        Thutuc_ChuyenNamLamViec(New SQLDMO.SQLServer().Databases.Item("Ke]Toan"))
        Dim report As String() = File.ReadAllLines(sOutPutFile)
        Assert.Equal("osql: server ServerName, login sa, database Ke]Toan", report(0))
        Assert.Equal("use [Ke]]Toan]", report(1))
        Assert.Contains("create proc sp_TruyenDuLieuNamDuocChon ", report)
        ' Every backup table's name is set, each live table is emptied before a backup's rows go
        ' in, and each insert is checked for an error at once.
        For i As Integer = 0 To report.Length - 1
            Dim sName As String = Regex.Match(report(i), "^declare (@\w+_DuocChon)").Groups(1).Value
            If sName <> "" Then Assert.Contains(report, Function(l) l.StartsWith("set " & sName & "="))
            Dim sTable As String = Regex.Match(report(i), "^set @Sql='Insert into (\w+) select \* from", RegexOptions.IgnoreCase).Groups(1).Value
            If sTable = "" Then Continue For
            Assert.StartsWith("if @@ERROR!=0", report(i + 2))
            If sTable <> "DM_TaiKhoan" Then Assert.Contains(report.Take(i), Function(l) Regex.IsMatch(l, "^set @Sql='(Delete from|Truncate Table) " & sTable & "'$", RegexOptions.IgnoreCase))
        Next
    End Sub
End Class

Public Class frmDataupdateTests
    <Fact>
    Public Sub MDYPutsTheMonthFirst()
        ' The text is the same whatever separator the culture's dates use.
        Dim oCulture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Assert.Equal("3/5/2026", New frmDataupdate().MDY(New Date(2026, 3, 5)))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = oCulture
        End Try
    End Sub
End Class
