Public Class TVProgressForm
    Inherits System.Windows.Forms.Form
    Private mTuDien As New GeneralObject.TuDien("", "VN")
#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    Private Sub TVProgressForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mTuDien.ChuyenDoiNgonNgu(Me)
    End Sub

    Private Sub TVProgressForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' This is set on every activation rather than at load, so the bar runs whenever the form
        ' is shown or refocused.
        myBar.AutoProgress = True
    End Sub
End Class
