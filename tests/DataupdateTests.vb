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
        Thutuc_ChuyenNamLamViec(New SQLDMO.SQLServerClass().Databases.Item("Ke]Toan"))
        Dim report As String() = File.ReadAllLines(sOutPutFile)
        Assert.Equal("osql: server ServerName, login sa, database Ke]Toan", report(0))
        Assert.Equal("use [Ke]]Toan]", report(1))
        Assert.Contains("create proc sp_TruyenDuLieuNamDuocChon ", report)
    End Sub
End Class

Public Class frmDataupdateTests
    <Fact>
    Public Sub MDYPutsTheMonthFirst()
        Assert.StartsWith("3/5/", New frmDataupdate().MDY(New Date(2026, 3, 5)))
    End Sub
End Class
