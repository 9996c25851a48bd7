' Stand-in for GeneralObject, the maker's control library, which can't be had here: only the
' members that Dataupdate's forms use.
Namespace GeneralObject

    ''' <summary>A plain button.</summary>
    Public Class TVButton
        Inherits Button
    End Class

    ''' <summary>
    ''' Plain stand-in for the maker's translation dictionary, whose data is not here. The forms
    ''' are written in "VN", so every text stays as it is.
    ''' </summary>
    Public Class TuDien
        Public Sub New(ByVal sDuongDan As String, ByVal sNgonNgu As String)
        End Sub

        Public Sub ChuyenDoiNgonNgu(ByVal frm As Form)
        End Sub
    End Class

    ''' <summary>
    ''' A progress bar drawn up to Position (0 to 100) in IndicatorColor, with the percent as text.
    ''' While AutoProgress is True a timer moves Position on, round and round.
    ''' </summary>
    Public Class TVProgressBar
        Inherits Control

        Public Enum OSProgressBoxStyleConstants
            pbsBoxImage
        End Enum

        Public Enum OSProgressStyleConstants
            pssPercent
        End Enum

        Private WithEvents mTimer As New Timer With {.Interval = 50}
        Private mPosition As Integer

        Public Property IndicatorColor As Color
        Public Property NormalImage As Image
        Public Property PointImage As Image
        Public Property ProgressBoxStyle As OSProgressBoxStyleConstants
        Public Property ProgressStyle As OSProgressStyleConstants

        Public Property Position As Integer
            Get
                Return mPosition
            End Get
            Set(ByVal value As Integer)
                mPosition = value
                Invalidate()
            End Set
        End Property

        Public Property AutoProgress As Boolean
            Get
                Return mTimer.Enabled
            End Get
            Set(ByVal value As Boolean)
                mTimer.Enabled = value
            End Set
        End Property

        Private Sub mTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mTimer.Tick
            Position = (Position + 1) Mod 101
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Using brush As New SolidBrush(IndicatorColor)
                e.Graphics.FillRectangle(brush, 0, 0, Width * Position \ 100, Height)
            End Using
            e.Graphics.DrawRectangle(Pens.Gray, 0, 0, Width - 1, Height - 1)
            If ProgressStyle = OSProgressStyleConstants.pssPercent Then
                TextRenderer.DrawText(e.Graphics, Position & "%", Font, ClientRectangle, ForeColor)
            End If
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then mTimer.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
