' Stand-in for the Windows Mobile device's Microsoft.WindowsCE.Forms assembly: only the member
' that FBTV calls. It holds the orientation that is set; there is no device screen to turn.
Public Class SystemSettings
    Public Shared Property ScreenOrientation As System.Windows.Forms.ScreenOrientation
End Class
