' Connects to a SQL Server through SQL-DMO when the form loads. The update button shows a progress
' dialog modally on a second thread while the UI thread runs the database work. That work seeds a
' payment-method row and calls Thutuc_ChuyenNamLamViec, then the dialog is closed through Invoke
' and the result is reported. The form must load before the button is clicked, since the click
' uses the connected server object.
Imports System.Threading
Public Class frmDataupdate

    <STAThread()> Public Shared Sub Main()
        Application.Run(New frmDataupdate)
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

#Region "Code"

    Private Sub frmDataupdate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call GetSystemInfo()
        objServer = New SQLDMO.SQLServer
        objServer.Connect(sServer, sUID, sPwd)
    End Sub

    Private Sub btnThoat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnThoat.Click
        End
    End Sub

    Private Sub GetStart()
        myProgress.ShowDialog()
    End Sub

    Dim mythreadstart As ThreadStart
    Dim myThread As Thread
    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        mythreadstart = New ThreadStart(AddressOf Me.GetStart)
        myThread = New Thread(mythreadstart)
        myThread.Start()
        ' Yielding gives the new thread a chance to start, but the dialog may still be hidden when
        ' the work begins.
        System.Threading.Thread.Sleep(0)
        ' An error ends the work, and its message shows in place of the completion message.
        Dim sThongBao As String = "Hoàn tất!"
        Try
            Dim objDB As SQLDMO.Database
            objDB = objServer.Databases.Item(sDatabase)
            ' The insert runs only when the table has no rows, so repeated updates add no
            ' duplicate row.
            objDB.ExecuteImmediate(" if not exists(Select * from Sys_Phuongthucthanhtoan) " & _
            " Insert into Sys_PhuongthucThanhToan(LanThanhToan,NoiDungThanhToan,NgayThanhToan) " & _
            " values(N'Kế tiếp',N'Thanh toán hợp đồng','" & Me.MDY(Now) & "')", SQLDMO.SQLDMO_EXEC_TYPE.SQLDMOExec_ContinueOnError)
            Thutuc_ChuyenNamLamViec(objDB)
        Catch ex As Exception
            sThongBao = ex.Message
        End Try
        ' The dialog is closed on its own thread, once it shows.
        Do Until myProgress.Visible Or Not myThread.IsAlive
            Thread.Sleep(10)
        Loop
        ' Invoke runs Close on the thread that created the dialog's handle.
        myProgress.Invoke(New MethodInvoker(AddressOf myProgress.Close))
        MsgBox(sThongBao)
    End Sub

    ''' <summary>
    ''' Builds month/day/year without zero padding, e.g. 5 March 2024 gives "3/5/2024".
    ''' </summary>
    Public Function MDY(ByVal dteNgay As Date) As String
        'Chuyen ngay sang Month/Date/Year
        Dim cKyHieu As Char = "/"
        Dim cNgay As String = dteNgay.Day.ToString
        Dim cThang As String = dteNgay.Month.ToString
        Dim cNam As String = dteNgay.Year.ToString
        Return cThang & cKyHieu & cNgay & cKyHieu & cNam
    End Function

#End Region

End Class
