''' <summary>
''' One plate appearance of a batter: the event text, its scoring symbol and the inning.
''' </summary>
<Serializable()> _
Public Class clsAtBatResult

    Sub New()
        Me.ResultDesc = ""
        Me.ResultSymbol = ""
        Me.Inning = ""
    End Sub

    Public Property ResultDesc As String
    Public Property ResultSymbol As String
    Public Property Inning As String

End Class
