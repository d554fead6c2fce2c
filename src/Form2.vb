''' <summary>
''' Details of the programme that a press held on the grid picks (Form1.Tdetail_Tick).
''' </summary>
Public Class Form2
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As System.Windows.Forms.Label

    Public Sub New()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.BackColor = System.Drawing.Color.FromArgb(40, 40, 40)
        Me.ClientSize = New System.Drawing.Size(240, 100)
        Me.Controls.Add(Me.Label1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Text = "FBTV"
    End Sub

    ''' <summary>
    ''' Shows the channel, the start and end time and the title of one row of table p.
    ''' </summary>
    Public Sub setdata(ByVal row As DataRow)
        Me.Label1.Text = Form1.aZ(row("Z")) & vbCrLf & _
            Format(ltod(row("S")), "HH:mm") & " - " & Format(ltod(row("S") + row("L")), "HH:mm") & vbCrLf & _
            row("T")
    End Sub
End Class
