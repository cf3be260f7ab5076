''' <summary>
''' The whole game that frmMain exports: both teams, the current batter and pitcher, the game
''' status and the out-of-town games. Every member starts filled, because the parse and export
''' code reads them without a Nothing check.
''' </summary>
<Serializable()> _
Public Class clsGame

    Sub New()
        Me.HomeTeam = New clsTeam
        Me.GuestTeam = New clsTeam
        Me.CurrentBatter = New clsPlayer
        Me.CurrentPitcher = New clsPlayer
        Me.GameStatus = New clsGameStatus
        Me.OutOfTownGames = New List(Of clsGameStatus)
        Me.HomeAtBat = False
    End Sub

    Public Property HomeTeam As clsTeam
    Public Property GuestTeam As clsTeam
    Public Property CurrentBatter As clsPlayer
    Public Property CurrentPitcher As clsPlayer
    Public Property GameStatus As clsGameStatus
    Public Property OutOfTownGames As List(Of clsGameStatus)
    Public Property HomeAtBat As Boolean

End Class
