' Stand-in for the phone's soft input panel (Microsoft.WindowsCE.Forms.InputPanel of the
' Compact Framework). A desktop has a keyboard of its own, so Enabled only holds the value.
Namespace Global.Microsoft.WindowsCE.Forms
    Public Class InputPanel
        Public Property Enabled As Boolean
    End Class
End Namespace
