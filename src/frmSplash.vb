''' <summary>
''' Splash shown by Form1_Load while load2 fetches and draws the day; load2 disposes it.
''' </summary>
Public Class frmSplash
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As System.Windows.Forms.Label

    ''' <summary>
    ''' Builds the form in code. The label fills the 200 by 80 client area and centres its bold
    ''' title, in white on the same dark grey that Form2 uses.
    ''' </summary>
    Public Sub New()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Text = "FBTV"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.BackColor = System.Drawing.Color.FromArgb(40, 40, 40)
        Me.ClientSize = New System.Drawing.Size(200, 80)
        Me.Controls.Add(Me.Label1)
        ' Without a border the caption is never drawn, so only the label shows, centred on the
        ' screen; Text still names the window.
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FBTV"
    End Sub
End Class
