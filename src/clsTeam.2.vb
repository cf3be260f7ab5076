''' <summary>
''' Serializable data holder for one team: its roster, batting order, the players most recently
''' pitching and batting, naming and identity text, and season record figures, all kept as strings.
''' </summary>
<Serializable()>
Public Class clsTeam

    Public Players() As clsPlayer
    Public BattingOrder() As clsPlayer
    ''' <summary>
    ''' Starts as a new empty player rather than Nothing.
    ''' </summary>
    Public RecentPitcher As New clsPlayer

    Public RecentBatter As New clsPlayer

    Public Property FullName As String
    Public Property ShortName As String
    Public Property AbbreviationName As String

    Public Property API_ID As String
    Public Property LocationName As String
    Public Property FirstYearOfPlay As String

    'End record details, used more for season
    Public Property Record_Wins As String
    Public Property Record_Losses As String
    Public Property Record_winningPercentage As String
    Public Property leagueRecord_Wins As String
    Public Property leagueRecord_Losses As String
    Public Property leagueRecord_PCT As String


End Class
