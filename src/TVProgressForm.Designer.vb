Partial Class TVProgressForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents myBar As GeneralObject.TVProgressBar
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents clock As System.Windows.Forms.PictureBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(TVProgressForm))
        Me.myBar = New GeneralObject.TVProgressBar()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.clock = New System.Windows.Forms.PictureBox()
        Me.SuspendLayout()
        '
        'myBar
        '
        Me.myBar.ForeColor = System.Drawing.Color.LightSteelBlue
        Me.myBar.IndicatorColor = System.Drawing.Color.Brown
        Me.myBar.Location = New System.Drawing.Point(64, 24)
        Me.myBar.Name = "myBar"
        Me.myBar.NormalImage = CType(resources.GetObject("myBar.NormalImage"), System.Drawing.Image)
        Me.myBar.PointImage = CType(resources.GetObject("myBar.PointImage"), System.Drawing.Image)
        Me.myBar.Position = 0
        Me.myBar.ProgressBoxStyle = GeneralObject.TVProgressBar.OSProgressBoxStyleConstants.pbsBoxImage
        Me.myBar.ProgressStyle = GeneralObject.TVProgressBar.OSProgressStyleConstants.pssPercent
        Me.myBar.Size = New System.Drawing.Size(368, 24)
        Me.myBar.TabIndex = 1974
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(64, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(168, 16)
        Me.Label1.TabIndex = 1975
        Me.Label1.Text = "Vui lòng đợi trong giây lát"
        '
        'clock
        '
        Me.clock.Image = CType(resources.GetObject("clock.Image"), System.Drawing.Image)
        Me.clock.Location = New System.Drawing.Point(0, 0)
        Me.clock.Name = "clock"
        Me.clock.Size = New System.Drawing.Size(56, 48)
        Me.clock.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.clock.TabIndex = 1976
        Me.clock.TabStop = False
        '
        'TVProgressForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(434, 50)
        Me.ControlBox = False
        Me.Controls.Add(Me.clock)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.myBar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "TVProgressForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)

    End Sub

End Class
